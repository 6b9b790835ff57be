using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// The print layout window. It lays a picture of the map, a title and the map's legends out
    /// on a page; each of them can be dragged and resized, sent to the back or brought to the
    /// front. Print prints the page, Save Layout stores the layout as a print layout (its items'
    /// places under PrintLayoutKeys, with the printer and page settings), and the layout
    /// properties put a stored layout back. Positions are in screen pixels from the page's top
    /// left corner.
    /// </summary>
    public partial class MapPrintLayout : Form
    {
        #region Layout values

        /// <summary>
        /// The place of one item on the page, as it is stored.
        /// </summary>
        public class LayoutValue
        {
            public int Left { get; set; }
            public int Top { get; set; }
            public int Width { get; set; }
            public int Height { get; set; }
        }

        /// <summary>
        /// The place of the title, with its text, its font (in the invariant text form of a
        /// System.Drawing.Font) and its colour.
        /// </summary>
        public class TitleLayoutValue : LayoutValue
        {
            public string Text { get; set; }
            public string MapTitleFont { get; set; }

            [XmlIgnore]
            public Color MapTitleColor { get; set; }

            [XmlElement("MapTitleColor")]
            public string MapTitleColorHtml
            {
                get { return ColorTranslator.ToHtml(MapTitleColor); }
                set { MapTitleColor = ColorTranslator.FromHtml(value); }
            }
        }

        #endregion

        /// <summary>
        /// The side legends of the map control that go on the page, by the name the map control
        /// gives them, with the layout key of each.
        /// </summary>
        private static readonly KeyValuePair<PrintLayoutKeys, string>[] LegendSources = new KeyValuePair<PrintLayoutKeys, string>[]
        {
            new KeyValuePair<PrintLayoutKeys, string>(PrintLayoutKeys.RangeThemeLegendLayout, "lanvarioLegendRangeTheme"),
            new KeyValuePair<PrintLayoutKeys, string>(PrintLayoutKeys.OverlayThemeLegendLayout, "lanvarioOverlayLegendControl"),
            new KeyValuePair<PrintLayoutKeys, string>(PrintLayoutKeys.PieThemeLegendLayout, "lanvarioLegendPieChart"),
            new KeyValuePair<PrintLayoutKeys, string>(PrintLayoutKeys.DotDensityThemeLegendLayout, "lanvarioLegendDotDenstiy"),
            new KeyValuePair<PrintLayoutKeys, string>(PrintLayoutKeys.CartographicLegendLayout, "lanvarioLegendControl")
        };

        private readonly Dictionary<PrintLayoutKeys, LayoutValue> _layouts = new Dictionary<PrintLayoutKeys, LayoutValue>();
        private readonly bool _showLegends;
        private Image _mapImage;
        private MapControl _mapControl;
        private PageItem _contextItem;

        public MapPrintLayout()
            : this(false, string.Empty, true, null)
        {
        }

        /// <param name="isBatchPrint">whether the window prints one map of a batch</param>
        /// <param name="title">the title the page starts with</param>
        /// <param name="showLegends">whether the map's legends go on the page</param>
        /// <param name="mapImage">the picture of the map; null takes it from the map control</param>
        public MapPrintLayout(bool isBatchPrint, string title, bool showLegends, Image mapImage)
        {
            InitializeComponent();
            this.ShowIcon = false;
            IsBatchPrint = isBatchPrint;
            _showLegends = showLegends;
            _mapImage = mapImage;
            this.txtTitle.Text = title;
        }

        #region Properties

        public bool IsBatchPrint { get; set; }

        /// <summary>
        /// The name of the assessment area (or time interval) the map shows; it is put on the page
        /// under the title.
        /// </summary>
        public string CurrentAssessmentFileName
        {
            get { return _currentAssessmentFileName; }
            set
            {
                _currentAssessmentFileName = value;
                PageItem item = Item(PrintLayoutKeys.AssessmentMapLegendLayout);
                if (item != null)
                {
                    item.Text = value;
                }
            }
        }
        private string _currentAssessmentFileName;

        public PrinterSettings PrinterSetting { get; set; }

        public PageSettings PageSetting { get; set; }

        /// <summary>
        /// The map control printed. Setting it puts the map's picture, the title and the map's
        /// legends on the page in their default places.
        /// </summary>
        [Browsable(false)]
        public MapControl MapControl
        {
            get { return _mapControl; }
            set
            {
                _mapControl = value;
                BuildPage();
            }
        }

        public LayoutValue MapLayout
        {
            get { return LayoutOf(PrintLayoutKeys.MapLayout); }
            set { _layouts[PrintLayoutKeys.MapLayout] = value; }
        }

        public TitleLayoutValue TitleLegendLayout
        {
            get { return LayoutOf(PrintLayoutKeys.TitleLegendLayout) as TitleLayoutValue; }
            set { _layouts[PrintLayoutKeys.TitleLegendLayout] = value; }
        }

        public LayoutValue RangeThemeLegendLayout
        {
            get { return LayoutOf(PrintLayoutKeys.RangeThemeLegendLayout); }
            set { _layouts[PrintLayoutKeys.RangeThemeLegendLayout] = value; }
        }

        public LayoutValue PieThemeLegendLayout
        {
            get { return LayoutOf(PrintLayoutKeys.PieThemeLegendLayout); }
            set { _layouts[PrintLayoutKeys.PieThemeLegendLayout] = value; }
        }

        public LayoutValue DotDensityThemeLegendLayout
        {
            get { return LayoutOf(PrintLayoutKeys.DotDensityThemeLegendLayout); }
            set { _layouts[PrintLayoutKeys.DotDensityThemeLegendLayout] = value; }
        }

        public LayoutValue OverlayThemeLegendLayout
        {
            get { return LayoutOf(PrintLayoutKeys.OverlayThemeLegendLayout); }
            set { _layouts[PrintLayoutKeys.OverlayThemeLegendLayout] = value; }
        }

        public LayoutValue CartographicLegendLayout
        {
            get { return LayoutOf(PrintLayoutKeys.CartographicLegendLayout); }
            set { _layouts[PrintLayoutKeys.CartographicLegendLayout] = value; }
        }

        public LayoutValue AssessmentMapLayout
        {
            get { return LayoutOf(PrintLayoutKeys.AssessmentMapLegendLayout); }
            set { _layouts[PrintLayoutKeys.AssessmentMapLegendLayout] = value; }
        }

        private LayoutValue LayoutOf(PrintLayoutKeys key)
        {
            LayoutValue value;
            return _layouts.TryGetValue(key, out value) ? value : null;
        }

        private PageItem Item(PrintLayoutKeys key)
        {
            return this.panelPage.Controls[key.ToString()] as PageItem;
        }

        #endregion

        #region Building the page

        /// <summary>
        /// The page size in screen pixels: the page settings' paper when there are page settings,
        /// otherwise Letter in the orientation of the map configuration's print defaults.
        /// </summary>
        private Size PageSizeInPixels()
        {
            SizeF inches;
            if (PageSetting != null)
            {
                inches = new SizeF(PageSetting.PaperSize.Width / 100f, PageSetting.PaperSize.Height / 100f);
                if (PageSetting.Landscape)
                {
                    inches = new SizeF(inches.Height, inches.Width);
                }
            }
            else
            {
                bool portrait = _mapControl != null && _mapControl.DefaultPrintLayoutSettings != null
                    && string.Equals(_mapControl.DefaultPrintLayoutSettings.PrintSetupOrientation, "Portrait", StringComparison.OrdinalIgnoreCase);
                inches = portrait ? new SizeF(8.5f, 11f) : new SizeF(11f, 8.5f);
            }
            using (Graphics g = this.panelPage.CreateGraphics())
            {
                return new Size((int)(inches.Width * g.DpiX), (int)(inches.Height * g.DpiY));
            }
        }

        /// <summary>
        /// The title font and colour of the map configuration's print defaults, e.g. "Arial",
        /// "Bold", "14" and "0,0,0".
        /// </summary>
        private void DefaultTitleFont(PageItem title)
        {
            title.Font = new Font("Arial", 14, FontStyle.Bold);
            title.ForeColor = Color.Black;
            MapControl.DefaultPrintLayoutSettingsInfo defaults = _mapControl.DefaultPrintLayoutSettings;
            if (defaults != null)
            {
                FontStyle style;
                if (!Enum.TryParse(defaults.FontStyle, true, out style))
                {
                    style = FontStyle.Regular;
                }
                title.Font = new Font(defaults.FontName, Convert.ToSingle(defaults.FontSize), style);
                string[] rgb = defaults.FontForeColor.Split(',');
                title.ForeColor = Color.FromArgb(Convert.ToInt32(rgb[0]), Convert.ToInt32(rgb[1]), Convert.ToInt32(rgb[2]));
            }
        }

        private void BuildPage()
        {
            this.panelPage.Controls.Clear();
            this.panelPage.Size = PageSizeInPixels();
            int margin = 20;
            int width = this.panelPage.Width - 2 * margin;

            PageItem title = AddItem(PrintLayoutKeys.TitleLegendLayout, null, new Rectangle(margin, margin, width, 40));
            title.Text = this.txtTitle.Text;
            DefaultTitleFont(title);

            PageItem area = AddItem(PrintLayoutKeys.AssessmentMapLegendLayout, null, new Rectangle(margin, margin + 40, width, 24));
            area.Text = _currentAssessmentFileName;
            area.Font = new Font("Arial", 10);

            Control map = _mapControl.Map;
            if (_mapImage == null)
            {
                _mapImage = PictureOf(map);
            }
            int mapTop = margin + 70;
            int mapHeight = this.panelPage.Height - mapTop - margin;
            int mapWidth = Math.Min(width * 3 / 4, map.Height > 0 ? mapHeight * map.Width / map.Height : width);
            AddItem(PrintLayoutKeys.MapLayout, _mapImage, new Rectangle(margin, mapTop, mapWidth, mapHeight));

            if (_showLegends)
            {
                // The legends are stacked to the right of the map, each at its own size.
                int legendLeft = margin + mapWidth + 10;
                int legendTop = mapTop;
                foreach (KeyValuePair<PrintLayoutKeys, string> source in LegendSources)
                {
                    Control[] found = _mapControl.Controls.Find(source.Value, true);
                    if (found.Length > 0 && found[0].Visible && found[0].Width > 0 && found[0].Height > 0)
                    {
                        Image legend = PictureOf(found[0]);
                        AddItem(source.Key, legend, new Rectangle(legendLeft, legendTop, found[0].Width, found[0].Height));
                        legendTop += found[0].Height + 10;
                    }
                }
            }
        }

        private static Image PictureOf(Control control)
        {
            Bitmap picture = new Bitmap(Math.Max(1, control.Width), Math.Max(1, control.Height));
            control.DrawToBitmap(picture, new Rectangle(Point.Empty, picture.Size));
            return picture;
        }

        private PageItem AddItem(PrintLayoutKeys key, Image image, Rectangle bounds)
        {
            PageItem item = new PageItem();
            item.Name = key.ToString();
            item.Image = image;
            item.Bounds = bounds;
            item.ContextMenuStrip = this.contextMenuItem;
            item.MouseUp += new MouseEventHandler(Item_MouseUp);
            this.panelPage.Controls.Add(item);
            return item;
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Puts the layout values set on the window onto the page: the page settings' paper, each
        /// item's place, and the title's text, font and colour. With applyPrinterSettings false
        /// the printer settings given are not used for printing and the default printer prints.
        /// </summary>
        public void ApplySettings(bool applyPrinterSettings)
        {
            if (!applyPrinterSettings)
            {
                PrinterSetting = null;
            }
            this.panelPage.Size = PageSizeInPixels();
            foreach (KeyValuePair<PrintLayoutKeys, LayoutValue> layout in _layouts)
            {
                PageItem item = Item(layout.Key);
                if (item == null || layout.Value == null)
                {
                    continue;
                }
                item.Bounds = new Rectangle(layout.Value.Left, layout.Value.Top, layout.Value.Width, layout.Value.Height);
                TitleLayoutValue title = layout.Value as TitleLayoutValue;
                if (title != null)
                {
                    this.txtTitle.Text = title.Text;
                    item.Text = title.Text;
                    if (!string.IsNullOrEmpty(title.MapTitleFont))
                    {
                        item.Font = (Font)TypeDescriptor.GetConverter(typeof(Font)).ConvertFromInvariantString(title.MapTitleFont);
                    }
                    item.ForeColor = title.MapTitleColor;
                }
            }
        }

        /// <summary>
        /// Takes every item's place on the page into the layout values, as the end of a drag
        /// does for the item dragged.
        /// </summary>
        public void ApplyMouseUp()
        {
            foreach (PageItem item in this.panelPage.Controls.OfType<PageItem>())
            {
                TakeLayout(item);
            }
            this.panelPage.Invalidate(true);
        }

        /// <summary>
        /// Sends to the back the items the send-to-back list of ThemeManager marks.
        /// </summary>
        public void SendToBackLegend()
        {
            foreach (KeyValuePair<string, bool> entry in ThemeManager.Instance.SendToBackCTL)
            {
                Control item = this.panelPage.Controls[entry.Key];
                if (item != null && entry.Value)
                {
                    item.SendToBack();
                }
            }
        }

        /// <summary>
        /// Takes the legends off the page.
        /// </summary>
        public void RemovePanel()
        {
            foreach (KeyValuePair<PrintLayoutKeys, string> source in LegendSources)
            {
                Control item = this.panelPage.Controls[source.Key.ToString()];
                if (item != null)
                {
                    this.panelPage.Controls.Remove(item);
                    item.Dispose();
                }
            }
        }

        /// <summary>
        /// Prints the page, after the print dialog when showPrintDialog is set. Returns false when
        /// the print dialog was cancelled.
        /// </summary>
        public bool PrintDocuments(bool showPrintDialog)
        {
            using (PrintDocument document = new PrintDocument())
            {
                if (PrinterSetting != null)
                {
                    document.PrinterSettings = PrinterSetting;
                }
                if (PageSetting != null)
                {
                    document.DefaultPageSettings = PageSetting;
                }
                document.DocumentName = string.IsNullOrEmpty(this.txtTitle.Text) ? "Map" : this.txtTitle.Text;
                document.PrintPage += new PrintPageEventHandler(Document_PrintPage);
                if (showPrintDialog)
                {
                    using (PrintDialog printDialog = new PrintDialog())
                    {
                        printDialog.Document = document;
                        printDialog.UseEXDialog = true;
                        if (printDialog.ShowDialog(this) != DialogResult.OK)
                        {
                            return false;
                        }
                    }
                    PrinterSetting = document.PrinterSettings;
                }
                document.Print();
            }
            return true;
        }

        /// <summary>
        /// Stores the layout as a print layout of that name and returns its saved map id, or 0
        /// when nothing was saved. A batch print stores it without asking, as the temporary layout
        /// its later maps are printed with; otherwise the map control asks where to save it.
        /// </summary>
        public int SaveMapOrPrintLayout(string mapName)
        {
            ApplyMouseUp();
            int savedMapId;
            if (IsBatchPrint)
            {
                savedMapId = _mapControl.SavePrintLayout(mapName, SavedMapType.PrintLayout);
                if (savedMapId > 0)
                {
                    _mapControl.SavePrintLayoutSendToBackList(savedMapId);
                }
            }
            else
            {
                savedMapId = _mapControl.SaveMapOrPrintLayout(mapName, SavedMapType.PrintLayout);
            }

            if (savedMapId > 0)
            {
                foreach (KeyValuePair<PrintLayoutKeys, LayoutValue> layout in _layouts)
                {
                    SaveSetting(savedMapId, layout.Key, layout.Value.GetType(), layout.Value);
                }
                if (PrinterSetting != null)
                {
                    SaveSetting(savedMapId, PrintLayoutKeys.PrinterSetting, typeof(PrinterSettings), PrinterSetting);
                }
                if (PageSetting != null)
                {
                    SaveSetting(savedMapId, PrintLayoutKeys.PageSetting, typeof(PageSettings), PageSetting);
                }
            }
            return savedMapId;
        }

        private void SaveSetting(int savedMapId, PrintLayoutKeys key, Type type, object value)
        {
            try
            {
                using (MemoryStream stream = new MemoryStream())
                {
                    new XmlSerializer(type).Serialize(stream, value);
                    SQLDBManager.Instance.InsertPrintLayoutSettingsIntoDB(MapState.UTF8ByteArrayToString(stream.ToArray()), savedMapId, key);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        #endregion

        #region Page items

        /// <summary>
        /// Keeps an item's place as its layout value; the title's value keeps its text, font and
        /// colour too.
        /// </summary>
        private void TakeLayout(PageItem item)
        {
            PrintLayoutKeys key = (PrintLayoutKeys)Enum.Parse(typeof(PrintLayoutKeys), item.Name);
            LayoutValue value;
            if (key == PrintLayoutKeys.TitleLegendLayout)
            {
                TitleLayoutValue title = new TitleLayoutValue();
                title.Text = item.Text;
                title.MapTitleFont = TypeDescriptor.GetConverter(typeof(Font)).ConvertToInvariantString(item.Font);
                title.MapTitleColor = item.ForeColor;
                value = title;
            }
            else
            {
                value = new LayoutValue();
            }
            value.Left = item.Left;
            value.Top = item.Top;
            value.Width = item.Width;
            value.Height = item.Height;
            _layouts[key] = value;
        }

        private void Item_MouseUp(object sender, MouseEventArgs e)
        {
            TakeLayout((PageItem)sender);
        }

        /// <summary>
        /// Draws the page on the printed sheet, each item at its place scaled from the page on
        /// screen to the sheet, the items at the back first.
        /// </summary>
        private void Document_PrintPage(object sender, PrintPageEventArgs e)
        {
            float scaleX = e.PageBounds.Width / (float)this.panelPage.Width;
            float scaleY = e.PageBounds.Height / (float)this.panelPage.Height;
            List<PageItem> items = this.panelPage.Controls.OfType<PageItem>().ToList();
            items.Reverse();
            foreach (PageItem item in items)
            {
                RectangleF bounds = new RectangleF(item.Left * scaleX, item.Top * scaleY, item.Width * scaleX, item.Height * scaleY);
                item.Draw(e.Graphics, bounds, scaleY);
            }
            e.HasMorePages = false;
        }

        /// <summary>
        /// One item of the page: a picture drawn to the item's size, or a line of text. It moves
        /// and resizes as DragResizerControl does.
        /// </summary>
        private class PageItem : DragResizerControl
        {
            public PageItem()
            {
                this.BackColor = Color.White;
                this.SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            }

            public Image Image { get; set; }

            /// <summary>
            /// Draws the item into bounds; fontScale turns the item's screen font into the target's
            /// units.
            /// </summary>
            public void Draw(Graphics g, RectangleF bounds, float fontScale)
            {
                if (Image != null)
                {
                    g.DrawImage(Image, bounds);
                }
                else if (!string.IsNullOrEmpty(Text))
                {
                    using (Font font = new Font(Font.FontFamily, Font.Size * fontScale, Font.Style, Font.Unit))
                    using (SolidBrush brush = new SolidBrush(ForeColor))
                    using (StringFormat format = new StringFormat())
                    {
                        format.Alignment = StringAlignment.Center;
                        format.LineAlignment = StringAlignment.Center;
                        g.DrawString(Text, font, brush, bounds, format);
                    }
                }
            }

            protected override void OnTextChanged(EventArgs e)
            {
                Invalidate();
                base.OnTextChanged(e);
            }

            protected override void OnPaint(PaintEventArgs e)
            {
                base.OnPaint(e);
                Draw(e.Graphics, new RectangleF(0, 0, Width, Height), 1f);
                ControlPaint.DrawBorder(e.Graphics, ClientRectangle, Color.LightGray, ButtonBorderStyle.Dotted);
            }
        }

        #endregion

        #region Events

        private void txtTitle_TextChanged(object sender, EventArgs e)
        {
            PageItem title = Item(PrintLayoutKeys.TitleLegendLayout);
            if (title != null)
            {
                title.Text = this.txtTitle.Text;
            }
        }

        private void btnTitleFont_Click(object sender, EventArgs e)
        {
            PageItem title = Item(PrintLayoutKeys.TitleLegendLayout);
            if (title == null)
            {
                return;
            }
            using (FontDialog fontDialog = new FontDialog())
            {
                fontDialog.ShowColor = true;
                fontDialog.Font = title.Font;
                fontDialog.Color = title.ForeColor;
                if (fontDialog.ShowDialog(this) == DialogResult.OK)
                {
                    title.Font = fontDialog.Font;
                    title.ForeColor = fontDialog.Color;
                    TakeLayout(title);
                }
            }
        }

        private void btnPageSetup_Click(object sender, EventArgs e)
        {
            using (PageSetupDialog pageSetupDialog = new PageSetupDialog())
            {
                pageSetupDialog.PageSettings = PageSetting ?? new PageSettings();
                if (PrinterSetting != null)
                {
                    pageSetupDialog.PrinterSettings = PrinterSetting;
                }
                if (pageSetupDialog.ShowDialog(this) == DialogResult.OK)
                {
                    PageSetting = pageSetupDialog.PageSettings;
                    PrinterSetting = pageSetupDialog.PrinterSettings;
                    this.panelPage.Size = PageSizeInPixels();
                }
            }
        }

        private void btnPrint_Click(object sender, EventArgs e)
        {
            try
            {
                if (PrintDocuments(true))
                {
                    this.DialogResult = DialogResult.OK;
                    this.Close();
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        private void btnSaveLayout_Click(object sender, EventArgs e)
        {
            SaveMapOrPrintLayout(this.txtTitle.Text);
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        private void contextMenuItem_Opening(object sender, CancelEventArgs e)
        {
            _contextItem = this.contextMenuItem.SourceControl as PageItem;
            e.Cancel = _contextItem == null;
        }

        /// <summary>
        /// Send to Back and Bring to Front are kept in ThemeManager's send-to-back list, which a
        /// saved print layout stores.
        /// </summary>
        private void sendToBackToolStripMenuItem_Click(object sender, EventArgs e)
        {
            _contextItem.SendToBack();
            ThemeManager.Instance.SendToBackCTL[_contextItem.Name] = true;
        }

        private void bringToFrontToolStripMenuItem_Click(object sender, EventArgs e)
        {
            _contextItem.BringToFront();
            ThemeManager.Instance.SendToBackCTL[_contextItem.Name] = false;
        }

        #endregion
    }
}
