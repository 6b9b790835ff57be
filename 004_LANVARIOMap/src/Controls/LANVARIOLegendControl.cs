/*
 * A draggable, resizable legend panel that stacks side-legend items as rows of a single-column
 * table. Add puts each item in a new fixed-height row, strips the item's Click handlers, forwards
 * its double-click and mouse-press events to this control's own events, and grows the control by
 * the item's height. Clear empties the table and falls back to a height saved by Add. On every
 * resize the inner table is kept 12 pixels smaller than the control in each direction.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using LANVARIO.Map;
using System.Collections.Generic;

using MapInfo.Mapping.Legends;
namespace LANVARIO.Map.Controls
{
  public class LANVARIOLegendControl : DragResizerControl
  {

    public string Title { get; set; }

    private int _itemCount;
    public int Count
    {
      get { return _itemCount; }
    }

    /// <summary>
    /// Margin taken off the control's size to size the inner table, which sits at (6,6), so 6
    /// pixels are left on each side; for example, the designer's 206x56 control holds a 194x44
    /// table.
    /// </summary>
    private const int _widthPanel = 12;
    private const int _heightPanel = 12;

    /// <summary>
    /// Running total of the added items' heights; Add sets the control height to this plus 12.
    /// </summary>
    private int _height = 20;
    private int _orgHeight;
    public MapInfo.Styles.Font rowFont;

    public event OnDblClick ItemDblClick;
    public event MouseEventHandler MousePressEvent;

    public List<LegendFrame> legendframe = new List<LegendFrame>();

    public void SetLabelsOnPanel()
    {
      // A zero-size control would give the table a negative size, so nothing is done.
      if (this.Height < 1 || this.Width < 1)
        return;
      tableLayoutPanel1.Width = this.Width - _widthPanel;
      tableLayoutPanel1.Height = this.Height - _heightPanel;
    }

    public LANVARIOLegendControl()
    {
      InitializeComponent();
      this.Resize += (sender, e) =>
      {
        // When the table's handle belongs to another thread, the resize is run on that thread
        // through Invoke.
        if (tableLayoutPanel1.InvokeRequired)
        {
          SetTextCallback d = new SetTextCallback(SetLabelsOnPanel);

          this.Invoke(d);
        }
        else
        {
          this.SetLabelsOnPanel();
        }


      }
      ;
      rowFont = new MapInfo.Styles.Font("Arial", 8);
    }

    private delegate void SetTextCallback();

    public int Add(LanvarioSideLegendItem item)
    {
      // The new row's index becomes Count and the latest caption becomes Title. The designer
      // starts RowCount at 1, so the first Add after construction returns 1, not 0.
      _itemCount = this.AddRow(item, item.Caption.Text);
      Title = item.Caption.Text;
      // Index 0 only occurs after Clear has set RowCount to 0. The height then restarts at this
      // item's height, which is also saved for Clear to restore.
      if (_itemCount == 0)
      {
        _height = item.ItemHeight;
        _orgHeight = item.ItemHeight;
      }
      else
        _height += item.ItemHeight;

      this.RemoveClickEvent(item);

      item.ItemDblClick += (sender, e) =>
      {
        if (ItemDblClick != null)
        {
          ItemDblClick(sender, e);
        }
      };

      item.MousePressEvent += (sender, e) =>
      {
        if (MousePressEvent != null)
        {
          MousePressEvent(sender, e);
        }
      };

      // For example, items 20 and 30 high added after a Clear give _height values of 20 and then
      // 50, and a control height of 62.
      this.Height = _height + _heightPanel;
      return _itemCount;
    }

    private void RemoveClickEvent(LanvarioSideLegendItem lanvarioLegendItem)
    {
      // Uses reflection to remove every Click handler stored on the item under Control's private
      // EventClick key (ClickEvent in Mono's Windows Forms). This depends on the Windows Forms
      // private members EventClick or ClickEvent and Events keeping these names.
      System.Reflection.BindingFlags privateStatic = System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static;
      object eventClick = (typeof(Control).GetField("EventClick", privateStatic) ?? typeof(Control).GetField("ClickEvent", privateStatic)).GetValue(lanvarioLegendItem);
      System.ComponentModel.EventHandlerList eventHandlerList = (EventHandlerList)lanvarioLegendItem.GetType().GetProperty("Events", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(lanvarioLegendItem, null);
      eventHandlerList.RemoveHandler(eventClick, eventHandlerList[eventClick]);
    }

    private int AddRow(LanvarioSideLegendItem imageLegend, string text)
    {
      var row = AddTableRow(imageLegend.ItemHeight, imageLegend.Width);
      imageLegend.Dock = DockStyle.Fill;

      tableLayoutPanel1.Controls.Add(imageLegend, 0, row);

      return row;
    }

    private int AddTableRow(int height, int width)
    {
      // The post-increment returns the old count, which is the index of the row being added.
      int result = tableLayoutPanel1.RowCount++;

      RowStyle rowstyle = new RowStyle(SizeType.Absolute);
      rowstyle.Height = Convert.ToSingle(height);

      ColumnStyle columnstyle = new ColumnStyle(SizeType.Absolute);
      columnstyle.Width = Convert.ToSingle(width);

      this.tableLayoutPanel1.RowStyles.Add(rowstyle);
      // A column style sized to the item's width is added for every row, even though items only go
      // into column 0.
      this.tableLayoutPanel1.ColumnStyles.Add(columnstyle);

      return result;
    }

    public void Clear()
    {
      this.tableLayoutPanel1.ColumnStyles.Clear();
      this.tableLayoutPanel1.RowStyles.Clear();
      this.tableLayoutPanel1.Controls.Clear();
      this.tableLayoutPanel1.RowCount = 0;
      // Both the tracked height and the control height return to the saved value, which stays 0
      // until some Add has used row 0.
      _height = this.Height = _orgHeight;

    }

    private System.ComponentModel.IContainer components;

    private TableLayoutPanel tableLayoutPanel1;

    /// <summary> 
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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
      this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this.tableLayoutPanel1.ForeColor = System.Drawing.Color.Black;
      this.tableLayoutPanel1.Location = new System.Drawing.Point(6, 6);
      this.tableLayoutPanel1.Margin = new System.Windows.Forms.Padding(0);
      this.tableLayoutPanel1.Name = "tableLayoutPanelSideLegend";
      this.tableLayoutPanel1.RowCount = 1;
      this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this.tableLayoutPanel1.Size = new System.Drawing.Size(194, 44);
      this.tableLayoutPanel1.TabIndex = 0;
      // 
      // LANVARIOLegendControl
      // 
      this.AllowDrop = true;
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
      this.BackColor = System.Drawing.Color.White;
      this.Controls.Add(this.tableLayoutPanel1);
      this.Margin = new System.Windows.Forms.Padding(0);
      this.Name = "LANVARIOLegendControl";
      this.Size = new System.Drawing.Size(206, 56);
      this.ResumeLayout(false);

    }
    #endregion


  }
}
