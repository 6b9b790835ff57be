using System;
using System.Drawing;
using System.Windows.Forms;
using LANVARIO.Map.Manager;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Ruler strip along one edge of the grid atlas: a strip wider than high runs along the top
    /// and names the columns (1, 2, 3 ...), a strip higher than wide runs down the left side and
    /// names the rows (A, B, C ...). The dividers are drawn in the grid's line style; GridLineDPI
    /// is the resolution at which a point width is turned into pixels (96 on screen, the printer's
    /// for a printed grid). The label size follows the strip's thickness.
    /// </summary>
    public class GridAltasControl : Control
    {
        public GridAltasControl()
        {
            SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            BackColor = Color.White;
            GridLineDPI = 96;
        }

        public int GridLineDPI { get; set; }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            MapControl mapControl = ThemeManager.Instance.MapControl;
            if (mapControl == null || mapControl.DefaultGridAtlasMapping == null)
            {
                return;
            }
            GridAtlas atlas = mapControl.DefaultGridAtlasMapping;
            int columns = Math.Max(1, mapControl.HorizontalGridSize);
            int rows = Math.Max(1, mapControl.VerticalGridSize);
            bool horizontal = Width >= Height;
            int count = horizontal ? columns : rows;
            float length = horizontal ? Width : Height;
            float thickness = horizontal ? Height : Width;
            float step = length / count;
            Color lineColor = atlas.LineColor.IsEmpty ? Color.Black : atlas.LineColor;

            using (Pen pen = new Pen(lineColor, Grid.LineWidthInPixels(atlas, GridLineDPI)))
            using (Font font = new Font(Font.FontFamily, Math.Max(1f, thickness * 0.5f), FontStyle.Bold, GraphicsUnit.Pixel))
            using (StringFormat format = new StringFormat())
            {
                format.Alignment = StringAlignment.Center;
                format.LineAlignment = StringAlignment.Center;
                for (int index = 0; index < count; index++)
                {
                    string label = horizontal ? Grid.ColumnLabel(atlas, rows, columns, index) : Grid.RowLabel(atlas, rows, columns, index);
                    RectangleF cell = horizontal ? new RectangleF(index * step, 0, step, thickness) : new RectangleF(0, index * step, thickness, step);
                    e.Graphics.DrawString(label, font, Brushes.Black, cell, format);
                    if (horizontal)
                    {
                        e.Graphics.DrawLine(pen, index * step, 0, index * step, thickness);
                    }
                    else
                    {
                        e.Graphics.DrawLine(pen, 0, index * step, thickness, index * step);
                    }
                }
            }
        }
    }
}
