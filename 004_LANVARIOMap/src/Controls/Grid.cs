using System;
using System.Drawing;
using System.Windows.Forms;
using LANVARIO.Map.Manager;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Grid atlas overlay drawn over the map: MapControl.HorizontalGridSize columns by
    /// VerticalGridSize rows in the line colour and width of DefaultGridAtlasMapping, with the
    /// cell names (A1, A2, ... B1 ...) when ShowGridLabels is set. Mouse input passes through to
    /// the map underneath.
    /// </summary>
    public class Grid : Control
    {
        private const int WM_NCHITTEST = 0x84;
        private const int HTTRANSPARENT = -1;

        public Grid()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
            BackColor = Color.Transparent;
        }

        /// <summary>
        /// Row letter of a cell: row 0 is "A". A single cell keeps the letter of the cell chosen
        /// in the grid list (GridAtlas.HorizontalGridValue).
        /// </summary>
        internal static string RowLabel(GridAtlas atlas, int rows, int columns, int row)
        {
            if (rows == 1 && columns == 1 && !string.IsNullOrEmpty(atlas.HorizontalGridValue))
            {
                return atlas.HorizontalGridValue;
            }
            return ((char)('A' + row)).ToString();
        }

        /// <summary>
        /// Column number of a cell: column 0 is "1". A single cell keeps the number of the cell
        /// chosen in the grid list (GridAtlas.VerticalGridValue).
        /// </summary>
        internal static string ColumnLabel(GridAtlas atlas, int rows, int columns, int column)
        {
            if (rows == 1 && columns == 1 && !string.IsNullOrEmpty(atlas.VerticalGridValue))
            {
                return atlas.VerticalGridValue;
            }
            return (column + 1).ToString();
        }

        /// <summary>
        /// Line width in pixels at the given resolution: LineType 0 is a pixel width, any other a
        /// point width.
        /// </summary>
        internal static float LineWidthInPixels(GridAtlas atlas, int dpi)
        {
            float width = atlas.LineType == 0 ? atlas.LineWidth : atlas.LineWidth * dpi / 72f;
            return Math.Max(1f, width);
        }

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
            float cellWidth = (float)Width / columns;
            float cellHeight = (float)Height / rows;
            Color lineColor = atlas.LineColor.IsEmpty ? Color.Black : atlas.LineColor;

            using (Pen pen = new Pen(lineColor, LineWidthInPixels(atlas, 96)))
            using (Brush labelBrush = new SolidBrush(lineColor))
            {
                for (int column = 0; column <= columns; column++)
                {
                    float x = Math.Min(column * cellWidth, Width - 1);
                    e.Graphics.DrawLine(pen, x, 0, x, Height);
                }
                for (int row = 0; row <= rows; row++)
                {
                    float y = Math.Min(row * cellHeight, Height - 1);
                    e.Graphics.DrawLine(pen, 0, y, Width, y);
                }
                if (atlas.ShowGridLabels)
                {
                    for (int row = 0; row < rows; row++)
                    {
                        for (int column = 0; column < columns; column++)
                        {
                            string label = RowLabel(atlas, rows, columns, row) + ColumnLabel(atlas, rows, columns, column);
                            e.Graphics.DrawString(label, Font, labelBrush, column * cellWidth + 3, row * cellHeight + 3);
                        }
                    }
                }
            }
        }

        protected override void WndProc(ref Message m)
        {
            // The overlay lets clicks fall through to the map, so the map tools keep working while
            // the grid is shown.
            if (m.Msg == WM_NCHITTEST)
            {
                m.Result = (IntPtr)HTTRANSPARENT;
                return;
            }
            base.WndProc(ref m);
        }
    }
}
