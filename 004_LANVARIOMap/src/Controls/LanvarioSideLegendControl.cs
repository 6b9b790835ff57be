using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using System.Reflection;
using MapInfo.Mapping.Legends;

namespace LANVARIO.Map.Controls
{
    /// <summary>  
    /// Control for 'Side' legend  
    /// </summary>  
    public class LanvarioSideLegendControl : UserControl
    {
        #region private variables
        /// <summary>
        /// _itemCount holds the row index returned by the last Add. The designer starts RowCount at
        /// 1, so index 0 is returned only after Clear has reset RowCount.
        /// </summary>
        private int _itemCount;
        private int _height = 20;
        private int _actualHeight;
        #endregion
        /// <summary>  
        /// Legend Title  
        /// </summary>  
        public string LegendTitle { get; set; }

        /// <summary>  
        /// Returns count of legend items  
        /// </summary>  
        public int Count => tableLayoutPanel1.Controls.Count;
        public List<LegendFrame> legendframe = new List<LegendFrame>();

        /// <summary>  
        /// Initialize instance  
        /// </summary>  
        public LanvarioSideLegendControl()
        {
            InitializeComponent();
        }

        /// <summary>  
        /// Add item into side legend  
        /// </summary>  
        /// <param name="item"></param>  
        /// <returns>item index</returns>  
        public int Add(LanvarioSideLegendItem item)
        {
            // Width only ever grows to fit the widest item; neither Add nor Clear shrinks it.
            if (Width < item.Width)
            {
                Width = item.Width;
                tableLayoutPanel1.Width = item.Width;
            }
            _itemCount = AddRow(item, item.Caption.Text);
            LegendTitle = item.Caption.Text;
            // Row 0 occurs only after Clear, so the height restarts from this item and is stored
            // as the height Clear returns to. Before any Clear the 20-pixel start is kept, so a
            // 40-pixel first item gives 60.
            if (_itemCount == 0)
            {
                _height = item.ItemHeight;
                _actualHeight = item.ItemHeight;
            }
            else
            {
                _height += item.ItemHeight;
            }
            // Only the double-click is forwarded; plain Click handlers on the item are dropped.
            RemoveClickEvent(item);

            // Each call attaches a new forwarder, so adding the same item twice raises
            // ItemDblClick twice per double-click.
            item.ItemDblClick += (sender, e) =>
            {
                ItemDblClick?.Invoke(sender, e);
            };

            Height = _height;
            return _itemCount;
        }

        /// <summary>  
        /// Remove default click event for each legend item  
        /// </summary>  
        /// <param name="imageLegend"></param>  
        private void RemoveClickEvent(LanvarioSideLegendItem imageLegend)
        {
            // This reaches WinForms internals: the private EventClick key (ClickEvent under Mono) and Events list. If
            // either name is not found, reflection returns null and this line throws.
            object eventClick = (typeof(Control).GetField("EventClick", BindingFlags.Static | BindingFlags.NonPublic)
                ?? typeof(Control).GetField("ClickEvent", BindingFlags.Static | BindingFlags.NonPublic))
                .GetValue(imageLegend);
            EventHandlerList events = (EventHandlerList)imageLegend.GetType().GetProperty("Events",
                BindingFlags.NonPublic | BindingFlags.Instance).GetValue(imageLegend, null);
            // The indexer returns the combined delegate, so all Click handlers go in one call.
            // With none it is null and nothing changes.
            events.RemoveHandler(eventClick, events[eventClick]);
        }

        /// <summary>  
        /// Create row in table layout  
        /// </summary>  
        /// <param name="imageLegend"></param>  
        /// <param name="text"></param>  
        /// <returns></returns>  
        private int AddRow(LanvarioSideLegendItem imageLegend, string text)
        {
            int row = AddTableRow(imageLegend.ItemHeight);
            tableLayoutPanel1.Controls.Add(imageLegend, 0, row);
            return row;
        }

        /// <summary>  
        /// Add row in table layout  
        /// </summary>  
        /// <param name="height"></param>  
        /// <returns></returns>  
        private int AddTableRow(int height)
        {
            int rowIndex = tableLayoutPanel1.RowCount++;
            // AutoSize rows follow their control's height; the stored Height matters only if
            // SizeType becomes Absolute.
            var rowStyle = new RowStyle(SizeType.AutoSize);
            rowStyle.Height = Convert.ToSingle(height);
            tableLayoutPanel1.RowStyles.Add(rowStyle);
            return rowIndex;
        }

        /// <summary>  
        /// Clear all items in legend  
        /// </summary>  
        public void Clear()
        {
            // This also drops the designer's Percent row, so rows added after Clear are numbered
            // from 0.
            tableLayoutPanel1.RowStyles.Clear();
            tableLayoutPanel1.Controls.Clear();
            tableLayoutPanel1.RowCount = 0;
            _height = Height = _actualHeight;
        }

        public event OnDblClick ItemDblClick;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>  
        /// Required designer variable.  
        /// </summary>  
        private System.ComponentModel.IContainer components = null;
        private TableLayoutPanel tableLayoutPanel1;

        /// <summary>  
        /// Required method for Designer support - do not modify  
        /// the contents of this method with the code editor.  
        /// </summary>  
        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.BackColor = System.Drawing.Color.White;
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 202F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanel1.Name = "tableLayoutPanelSideLegend";
            this.tableLayoutPanel1.RowCount = 1;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(200, 50);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // LanvarioSideLegendControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.Transparent;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Margin = new System.Windows.Forms.Padding(0);
            this.Name = "LanvarioSideLegendControl";
            this.Size = new System.Drawing.Size(200, 50);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
