/*
 * Builds a five-row legend of style sample buttons, four range bins plus an Other row, for either
 * a range shading theme or an overlay theme, and keeps the chosen colours and fill patterns in
 * memory. The constructor calls LoadThemeSettings, which reads the lists from the database
 * document or from mapconfig.xml into the map control's list objects, parses them into this
 * control's arrays and adds one labelled button per row. A button click opens a colour or
 * area-style dialog, and UpdateBinStyleSampleButton writes the result into the same arrays the
 * buttons were built from. SaveThemeSettingsInMapConfigXML later copies those arrays back onto the
 * map control's lists as "R,G,B" strings and pattern numbers.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using MapInfo.Windows.Dialogs;
using MapInfo.Styles;
using MapInfo.Mapping.Thematics;
using MapInfo.Mapping;
using MapInfo.Engine;
using MapInfo.Data;
using System.Collections.Generic;
using System.Reflection;
using MapInfo.Windows.Controls;
using System.ComponentModel;
using LANVARIO.Map.Manager;
using System.Linq;
using System.Xml;
using System.IO;
using System.Linq.Expressions;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using System.Globalization;
using Label = System.Windows.Forms.Label;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Represents LANVARIOThematic Shading User control
    /// </summary>
    public partial class LANVARIOThematicShading : UserControl
    {
        #region Variables
        /// <summary>
        /// Holds the row index returned by the latest Add, not a row total: after the five rows of
        /// LoadThemeSettings it is 4.
        /// </summary>
        private int itemCount = 0;
        private const int widthPanel = 20;
        private const int heightPanel = 20;
        /// <summary>
        /// Overlay mode only: one interior per bin row, pairing a fill pattern with its foreground
        /// colour; button i shows element i and an edit of row i replaces element i.
        /// </summary>
        private SimpleInterior[] _overlayInteriorStyle;
        /// <summary>
        /// Set from ThemeManager only when that manager holds a theme and its matching apply flag
        /// is set; otherwise it keeps its previous value.
        /// </summary>
        private MapInfo.Mapping.Thematics.IModifierTheme _theme;
        /// <summary>
        /// Range mode only: one fill colour per bin row; button i is built from element i and an
        /// edit of row i overwrites element i.
        /// </summary>
        private Color[] _defaultThemeColor;
        /// <summary>
        /// Overlay foreground colours parsed from the config, used only to build
        /// _overlayInteriorStyle; edits never change this array.
        /// </summary>
        private Color[] _overlayThemeForegroundColor;
        /// <summary>
        /// Document the lists are read from: the database document, or _defaultDoc when the
        /// database returns null or the apply preference is Default.
        /// </summary>
        private XmlDocument _doc;
        /// <summary>
        /// Always loaded from mapconfig.xml under MapAppPath, on every LoadThemeSettings call.
        /// </summary>
        private XmlDocument _defaultDoc;
        /// <summary>
        /// Colour the overlay Other button is drawn with at load; edits to that row go to
        /// _otherThemeColor instead, which is what the save reads.
        /// </summary>
        private Color _overlayOtherThemeForegroundColor;
        /// <summary>
        /// OTHER: means other data than bin data.
        /// </summary>
        private Color _otherThemeColor;
        /// <summary>
        /// Pattern of the overlay Other row; 1 until LoadThemeSettings copies FillStyleOther from
        /// the map control.
        /// </summary>
        private int _otherOverlayPattern = 1;
        /// <summary>
        /// When Default, range settings come from the file document even if the database returned
        /// one, and the load-time reversal always runs.
        /// </summary>
        private RangeApplyPrefrence _rangeApplyPrefrence;
        /// <summary>
        /// Same role as _rangeApplyPrefrence for the overlay branch.
        /// </summary>
        private OverlayApplyPrefrence _overlayApplyPrefrence;

        /// <summary>
        /// Replaced by a new label on every Add call, so it refers only to the label of the most
        /// recent row.
        /// </summary>
        Label _themeTextLabel;
        #endregion

        #region Property

        /// <summary>
        /// Gives the row index of the last added control item
        /// </summary>
        public int Count
        {
            get { return this.itemCount; }
        }

        /// <summary>
        /// Gets or sets the <see cref="MapControl"/> object.
        /// </summary>
        private MapControl _mapControl { get; set; }

        /// <summary>
        /// Gets or sets the <see cref="ThemeType"/> object.
        /// </summary>
        private ThemeType _themeType { get; set; }


        #endregion

        #region Constructor

        /// <summary>
        ///  <see cref="LANVARIOThematicShading"/> a user control instance.
        /// </summary>
        /// <param name="themetype"><see cref="ThemeType">ThemeType</see> an instance of this ENUM.</param>
        /// <param name="mapcontrol"><see cref="MapControl">MapControl</see>.</param>
        /// <param name="rangeApplyPrefrence"><see cref="RangeApplyPrefrence">RangeApplyPrefrence</see>.</param>
        /// <param name="overlayApplyPrefrence"><see cref="OverlayApplyPrefrence">OverlayApplyPrefrence</see>.</param>
        public LANVARIOThematicShading(ThemeType themetype, MapControl mapcontrol, RangeApplyPrefrence rangeApplyPrefrence, OverlayApplyPrefrence overlayApplyPrefrence)
        {
            // Must run first: LoadThemeSettings fills tableLayoutPanel1 and groupBox1, which
            // InitializeComponent creates.
            InitializeComponent();
            // The map control must be stored before LoadThemeSettings, which reads MapAppPath and
            // the list objects from it.
            _mapControl = mapcontrol;
            _themeType = themetype;
            _rangeApplyPrefrence = rangeApplyPrefrence;
            _overlayApplyPrefrence = overlayApplyPrefrence;
            LoadThemeSettings(themetype);
        }
        #endregion
        #region Events

        /// <summary>
        /// Shared Click handler for all five buttons; Add detaches any earlier handler before
        /// attaching this one.
        /// </summary>
        private void item_Click(object sender, EventArgs e)
        {
            // Every button's Name is its row index, "0" to "4", set in LoadThemeSettings, so
            // Convert.ToInt32 below yields the index used by UpdateBinStyleSampleButton.
            StyleSampleBitmapButton item = (StyleSampleBitmapButton)sender;
            
            // The two checks are independent, but _themeType holds only one value, so at most one
            // dialog opens per click.
            if (_themeType == ThemeType.Range)
            {
                ShowThemeStyleArea(item, Convert.ToInt32(item.Name));
            }
            if (_themeType == ThemeType.Overlay)
            {
                ShowThemeOverlayStyleArea(item, Convert.ToInt32(item.Name));
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Convert Overlay ThemeShading default setting saved in DB or file to  MapControl properties.
        /// </summary>
        /// <param name="themetype">Respresent theme Type.</param>
        public void LoadThemeSettings(ThemeType themetype)
        {
            // Empties the panel and resets RowCount, so reloading replaces the rows instead of
            // appending five more.
            Clear();

            _defaultDoc = new XmlDocument();
            // XmlDocument.Load throws when mapconfig.xml is missing or malformed, and nothing here
            // catches it, so the constructor fails too.
            _defaultDoc.Load(Path.Combine(_mapControl.MapAppPath, "mapconfig.xml"));

            // A null result means no stored settings, and the file document is used instead.
            _doc = this._mapControl.GetmapConfigSettingFromDB();
            if (_doc == null)
            {
                _doc = _defaultDoc;
            }
            XmlElement root = null;
            switch (themetype)
            {
                case ThemeType.Range:
                    groupBox1.Text = "Thematic Shading";
                    // Default discards the database document even when one was found.
                    if (_rangeApplyPrefrence == RangeApplyPrefrence.Default)
                    {
                        _doc = _defaultDoc;
                    }
                    if (_doc != null)
                    {
                        root = _doc.DocumentElement;
                    }
                    // Updates the map control's list only when all five values are present and
                    // non-empty; otherwise the list it already held is parsed below.
                    LoadDefaultRangeThemeColourList(root);
                    _defaultThemeColor = new Color[4];
                    // Each value is "R,G,B"; "255,128,0" splits into three parts and gives an
                    // opaque Color with R 255, G 128, B 0. Fewer than three parts throws
                    // IndexOutOfRangeException here.
                    string[] rcolor1 = _mapControl.DefaultRangeThemeColourList.FillColor1.Split(',');
                    _defaultThemeColor[0] = Color.FromArgb(Convert.ToInt32(rcolor1[0]), Convert.ToInt32(rcolor1[1]), Convert.ToInt32(rcolor1[2]));
                    string[] rcolor2 = _mapControl.DefaultRangeThemeColourList.FillColor2.Split(',');
                    _defaultThemeColor[1] = Color.FromArgb(Convert.ToInt32(rcolor2[0]), Convert.ToInt32(rcolor2[1]), Convert.ToInt32(rcolor2[2]));
                    string[] rcolor3 = _mapControl.DefaultRangeThemeColourList.FillColor3.Split(',');
                    _defaultThemeColor[2] = Color.FromArgb(Convert.ToInt32(rcolor3[0]), Convert.ToInt32(rcolor3[1]), Convert.ToInt32(rcolor3[2]));
                    string[] rcolor4 = _mapControl.DefaultRangeThemeColourList.FillColor4.Split(',');
                    _defaultThemeColor[3] = Color.FromArgb(Convert.ToInt32(rcolor4[0]), Convert.ToInt32(rcolor4[1]), Convert.ToInt32(rcolor4[2]));
                    string[] rcolorother = _mapControl.DefaultRangeThemeColourList.FillColorOther.Split(',');
                    _otherThemeColor = Color.FromArgb(Convert.ToInt32(rcolorother[0]), Convert.ToInt32(rcolorother[1]), Convert.ToInt32(rcolorother[2]));

                    // Reversal puts FillColor4 at index 0, the High Range row: FillColor1..4 =
                    // A,B,C,D gives D,C,B,A, so High shows D and Low shows A. The order is left as
                    // read only when a map refresh is flagged and the preference is not Default.
                    if (ThemeManager.Instance.IsRefeshMap == false || _rangeApplyPrefrence == RangeApplyPrefrence.Default)
                        Array.Reverse(_defaultThemeColor);
                    // Needs both a stored theme and the apply flag; either missing keeps any
                    // earlier _theme.
                    if (ThemeManager.Instance.GetTheme != null && ThemeManager.Instance.ApplyTheme)
                    {
                        _theme = ThemeManager.Instance.GetTheme;
                    }
                    break;
                case ThemeType.Overlay:
                    groupBox1.Text = "Thematic Overlay";
                    if (_overlayApplyPrefrence == OverlayApplyPrefrence.Default)
                    {
                        _doc = _defaultDoc;
                    }
                    if (_doc != null)
                    {
                        root = _doc.DocumentElement;
                    }

                    // The fill-style loader catches its own errors, but the colour loader after it
                    // does not, so a missing colour node throws out of this method; its returned
                    // error text is not read here.
                    LoadDefaultOverlayThemeFillStyleList(root);
                    LoadDefaultOverlayThemeForegroundColourList(root);

                    // Parsed the same way as the range colours: each "R,G,B" value becomes an
                    // opaque Color, with the same three-part requirement.
                    _overlayThemeForegroundColor = new Color[4];
                    string[] fillColor1 = _mapControl.DefaultOverlayThemeForegroundColourList.FillColor1.Split(',');
                    _overlayThemeForegroundColor[0] = Color.FromArgb(Convert.ToInt32(fillColor1[0]), Convert.ToInt32(fillColor1[1]), Convert.ToInt32(fillColor1[2]));
                    string[] fillColor2 = _mapControl.DefaultOverlayThemeForegroundColourList.FillColor2.Split(',');
                    _overlayThemeForegroundColor[1] = Color.FromArgb(Convert.ToInt32(fillColor2[0]), Convert.ToInt32(fillColor2[1]), Convert.ToInt32(fillColor2[2]));
                    string[] fillColor3 = _mapControl.DefaultOverlayThemeForegroundColourList.FillColor3.Split(',');
                    _overlayThemeForegroundColor[2] = Color.FromArgb(Convert.ToInt32(fillColor3[0]), Convert.ToInt32(fillColor3[1]), Convert.ToInt32(fillColor3[2]));
                    string[] fillColor4 = _mapControl.DefaultOverlayThemeForegroundColourList.FillColor4.Split(',');
                    _overlayThemeForegroundColor[3] = Color.FromArgb(Convert.ToInt32(fillColor4[0]), Convert.ToInt32(fillColor4[1]), Convert.ToInt32(fillColor4[2]));
                    string[] fillColorOther = _mapControl.DefaultOverlayThemeForegroundColourList.FillColorOther.Split(',');
                    this._overlayOtherThemeForegroundColor = Color.FromArgb(Convert.ToInt32(fillColorOther[0]), Convert.ToInt32(fillColorOther[1]), Convert.ToInt32(fillColorOther[2]));
                    // Each interior pairs FillStyleN with FillColorN over a transparent
                    // background, so the pattern and colour of a row stay together when the array
                    // is reversed.
                    _overlayInteriorStyle = new SimpleInterior[4];

                    _overlayInteriorStyle[0] = new SimpleInterior(_mapControl.DefaultOverlayThemeFillStyleList.FillStyle1, _overlayThemeForegroundColor[0], Color.Transparent, true);
                    _overlayInteriorStyle[1] = new SimpleInterior(_mapControl.DefaultOverlayThemeFillStyleList.FillStyle2, _overlayThemeForegroundColor[1], Color.Transparent, true);
                    _overlayInteriorStyle[2] = new SimpleInterior(_mapControl.DefaultOverlayThemeFillStyleList.FillStyle3, _overlayThemeForegroundColor[2], Color.Transparent, true);
                    _overlayInteriorStyle[3] = new SimpleInterior(_mapControl.DefaultOverlayThemeFillStyleList.FillStyle4, _overlayThemeForegroundColor[3], Color.Transparent, true);
                    _otherOverlayPattern = _mapControl.DefaultOverlayThemeFillStyleList.FillStyleOther;
                    // Copied so the Other colour lives in _otherThemeColor in both modes, which is
                    // the field UpdateBinStyleSampleButton and the save use for row 4.
                    _otherThemeColor = _overlayOtherThemeForegroundColor;
                    // Only the interiors are reversed, so the High Range row (index 0) gets
                    // FillStyle4 with FillColor4; the same refresh and preference rule as the
                    // range branch applies.
                    if (ThemeManager.Instance.IsRefeshMap == false || _overlayApplyPrefrence == OverlayApplyPrefrence.Default)
                        Array.Reverse(_overlayInteriorStyle);

                    // Uses the overlay theme and overlay apply flag, not the range ones read in
                    // the other branch.
                    if (ThemeManager.Instance.GetThemeOverlayTheme != null && ThemeManager.Instance.ApplyThematicOverlay)
                    {
                        _theme = ThemeManager.Instance.GetThemeOverlayTheme;
                    }
                    break;
            }

            if (themetype == ThemeType.Range)
            {
                StyleSampleBitmapButton myButton = null;
                // Builds rows 0 to 3 for the bins and row 4 for Other, in that order, so row
                // index, button Name and array index all agree.
                for (int i = 0; i < 5; i++)
                {
                    myButton = new StyleSampleBitmapButton();

                    AreaStyle style = new AreaStyle();
                    SimpleInterior brush = new SimpleInterior();
                    SimpleLineStyle line = new SimpleLineStyle();

                    // Pattern 2 is also what UpdateBinStyleSampleButton sets for range buttons, so
                    // edited and freshly built buttons are drawn alike.
                    if (i < 4)
                    {
                        brush.Pattern = 2;
                        brush.ForeColor = _defaultThemeColor[i];
                        style = new AreaStyle(line, brush);
                        myButton.AreaStyle = style;
                        myButton.Height = 60;
                        myButton.Name = i.ToString();
                    }
                    // Labels follow the array order: index 0 is labelled High Range and index 3
                    // Low Range, whatever order the colours were loaded in.
                    if (i == 0)
                    {
                        Add(myButton, "High Range:", false);
                    }
                    if (i == 1)
                    {
                        Add(myButton, "Middle Range:", false);
                    }
                    if (i == 2)
                    {
                        Add(myButton, "Moderate Range:", false);
                    }
                    if (i == 3)
                    {
                        Add(myButton, "Low Range:", false);
                    }
                    if (i == 4)
                    {
                        // The Other button takes its colour from _otherThemeColor rather than the
                        // four-element array.
                        brush.ForeColor = _otherThemeColor;
                        brush.Pattern = 2;
                        style = new AreaStyle(line, brush);
                        myButton.AreaStyle = style;
                        myButton.Height = 60;
                        myButton.Name = i.ToString();
                        Add(myButton, "Other:", true);
                    }
                }
            }

            if (themetype == ThemeType.Overlay)
            {
                Clear();
                StyleSampleBitmapButton myButton = null;
                for (int i = 0; i < 5; i++)
                {
                    myButton = new StyleSampleBitmapButton();

                    AreaStyle style = new AreaStyle();
                    SimpleInterior brush = new SimpleInterior();
                    SimpleLineStyle line = new SimpleLineStyle();

                    // Pattern and colour are copied into a fresh interior with transparency forced
                    // on, matching what UpdateBinStyleSampleButton builds after an edit.
                    if (i < 4)
                    {
                        brush.Pattern = _overlayInteriorStyle[i].Pattern;
                        brush.ForeColor = _overlayInteriorStyle[i].ForeColor;
                        brush.Transparent = true;
                        style = new AreaStyle(line, brush);

                        myButton.AreaStyle = style;
                        myButton.Height = 60;
                        myButton.Name = i.ToString();
                    }
                    if (i == 0)
                    {
                        Add(myButton, "High Range:", false);
                    }
                    if (i == 1)
                    {
                        Add(myButton, "Middle Range:", false);
                    }
                    if (i == 2)
                    {
                        Add(myButton, "Moderate Range:", false);
                    }
                    if (i == 3)
                    {
                        Add(myButton, "Low Range:", false);
                    }
                    if (i == 4)
                    {
                        // The Other row uses the separate pattern and colour fields, since the
                        // interiors array holds only the four bins.
                        brush.Pattern = _otherOverlayPattern;
                        brush.ForeColor = _overlayOtherThemeForegroundColor;
                        brush.Transparent = true;
                        style = new AreaStyle(line, brush);
                        myButton.AreaStyle = style;
                        myButton.Height = 60;
                        myButton.Name = i.ToString();
                        Add(myButton, "Other:", true);
                    }
                }
            }
        }
        /// <summary>
        /// Reads DefaultRangeThemeColourList xml values and assigns to mapcontrol object instance.
        /// </summary>
        /// <param name="root">Represents <see cref="XmlElement"/>. contain xml data</param>
        private void LoadDefaultRangeThemeColourList(XmlElement root)
        {
            // Any failure, such as a null root or a missing node making SelectSingleNode return
            // null, is passed to the "ExceptionPolicy" handler, and the map control keeps its
            // earlier list.
            try
            {
                string error = string.Empty;

                // The "//" path searches the whole document and takes the first matching element,
                // wherever it sits.
                XmlNode DefaultRangeThemeColourList = root.SelectSingleNode("//DefaultRangeThemeColourList");
                string FillColor1 = DefaultRangeThemeColourList.SelectSingleNode("FillColor1").InnerText;
                string FillColor2 = DefaultRangeThemeColourList.SelectSingleNode("FillColor2").InnerText;
                string FillColor3 = DefaultRangeThemeColourList.SelectSingleNode("FillColor3").InnerText;
                string FillColor4 = DefaultRangeThemeColourList.SelectSingleNode("FillColor4").InnerText;
                string FillColorOther = DefaultRangeThemeColourList.SelectSingleNode("FillColorOther").InnerText;

                if (FillColor1 != null && FillColor2 != null && FillColor3 != null && FillColor4 != null && FillColorOther != null)
                {
                    // A single empty value rejects the whole set; the five colours are replaced
                    // together or not at all.
                    if (FillColor1.Length != 0 && FillColor2.Length != 0 && FillColor3.Length != 0 && FillColor4.Length != 0 && FillColorOther.Length != 0)
                    {

                        this._mapControl.DefaultRangeThemeColourList = new MapControl.DefaultRangeThemeColourListInfo()
                        {
                            FillColor1 = FillColor1,
                            FillColor2 = FillColor2,
                            FillColor3 = FillColor3,
                            FillColor4 = FillColor4,
                            FillColorOther = FillColorOther
                        };
                    }
                }
            }
            catch (Exception ex)
            {

                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Reads DefaultOverlayThemeForegroundColourList xml values and assigns to mapcontrol object instance.
        /// </summary>
        /// <param name="root">Represents <see cref="XmlElement"/>. contain xml data</param>
        private string LoadDefaultOverlayThemeForegroundColourList(XmlElement root)
        {
            // Returns the list name when any value is null or empty and null on success; unlike
            // the other two loaders it has no catch, so a missing node throws a
            // NullReferenceException to the caller.
            string error = null;

            XmlNode DefaultOverlayThemeForegroundColourList = root.SelectSingleNode("//DefaultOverlayThemeForegroundColourList");
            string FillColor1 = DefaultOverlayThemeForegroundColourList.SelectSingleNode("FillColor1").InnerText;
            string FillColor2 = DefaultOverlayThemeForegroundColourList.SelectSingleNode("FillColor2").InnerText;
            string FillColor3 = DefaultOverlayThemeForegroundColourList.SelectSingleNode("FillColor3").InnerText;
            string FillColor4 = DefaultOverlayThemeForegroundColourList.SelectSingleNode("FillColor4").InnerText;
            string FillColorOther = DefaultOverlayThemeForegroundColourList.SelectSingleNode("FillColorOther").InnerText;

            if (FillColor1 == null || FillColor2 == null || FillColor3 == null || FillColor4 == null || FillColorOther == null)
            {
                error = "DefaultOverlayThemeForegroundColourList";
            }
            else if (FillColor1.Length == 0 || FillColor2.Length == 0 || FillColor3.Length == 0 || FillColor4.Length == 0 || FillColorOther.Length == 0)
            {
                error = "DefaultOverlayThemeForegroundColourList";
            }
            else
            {
                // As in the range loader, the five colours are stored only as a complete set.
                this._mapControl.DefaultOverlayThemeForegroundColourList = new MapControl.DefaultOverlayThemeForegroundColourListInfo()
                {
                    FillColor1 = FillColor1,
                    FillColor2 = FillColor2,
                    FillColor3 = FillColor3,
                    FillColor4 = FillColor4,
                    FillColorOther = FillColorOther
                };
            }
            return error;

        }
        /// <summary>
        /// Reads DefaultOverlayThemeFillStyleList xml values and assigns to mapcontrol object instance.
        /// </summary>
        /// <param name="root">Represents <see cref="XmlElement"/>. contain xml data</param>
        private void LoadDefaultOverlayThemeFillStyleList(XmlElement root)
        {
            // Errors go to the "ExceptionPolicy" handler and leave the map control's fill-style
            // list unchanged.
            try
            {
                string error = string.Empty;

                XmlNode DefaultOverlayThemeFillStyleList = root.SelectSingleNode("//DefaultOverlayThemeFillStyleList");
                string FillStyle1 = DefaultOverlayThemeFillStyleList.SelectSingleNode("FillStyle1").InnerText;
                string FillStyle2 = DefaultOverlayThemeFillStyleList.SelectSingleNode("FillStyle2").InnerText;
                string FillStyle3 = DefaultOverlayThemeFillStyleList.SelectSingleNode("FillStyle3").InnerText;
                string FillStyle4 = DefaultOverlayThemeFillStyleList.SelectSingleNode("FillStyle4").InnerText;
                string FillStyleOther = DefaultOverlayThemeFillStyleList.SelectSingleNode("FillStyleOther").InnerText;

                if (FillStyle1 != null && FillStyle2 != null && FillStyle3 != null && FillStyle4 != null && FillStyleOther != null)
                {
                    if (FillStyle1.Length != 0 && FillStyle2.Length != 0 && FillStyle3.Length != 0 && FillStyle4.Length != 0 && FillStyleOther.Length != 0)
                    {
                        // The check passes when any one of the five is an integer; then a
                        // non-integer among the rest, such as "abc", makes Convert.ToInt32 throw a
                        // FormatException, which the catch handles, keeping the earlier list.
                        if (isNumeric(FillStyle1, System.Globalization.NumberStyles.Integer) || isNumeric(FillStyle2, System.Globalization.NumberStyles.Integer) ||
                            isNumeric(FillStyle3, System.Globalization.NumberStyles.Integer) || isNumeric(FillStyle4, System.Globalization.NumberStyles.Integer) ||
                            isNumeric(FillStyleOther, System.Globalization.NumberStyles.Integer))
                        {
                            // A value that parses as a double but not as an Int32, such as
                            // "99999999999", throws an OverflowException here, which is also
                            // caught.
                            this._mapControl.DefaultOverlayThemeFillStyleList = new MapControl.DefaultOverlayThemeFillStyleListInfo()
                            {
                                FillStyle1 = Convert.ToInt32(FillStyle1),
                                FillStyle2 = Convert.ToInt32(FillStyle2),
                                FillStyle3 = Convert.ToInt32(FillStyle3),
                                FillStyle4 = Convert.ToInt32(FillStyle4),
                                FillStyleOther = Convert.ToInt32(FillStyleOther)
                            };
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Parses as a double with the given styles and the current culture; with
        /// NumberStyles.Integer, "12" and " -3 " pass while "2.5" and "" fail.
        /// </summary>
        public bool isNumeric(string val, NumberStyles NumberStyle)
        {
            try
            {
                Double result;
                // TryParse reports bad text through its result; the catch only covers an exception
                // such as an invalid style combination.
                return Double.TryParse(val, NumberStyle, System.Globalization.CultureInfo.CurrentCulture, out result);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return false;
        }
        /// <summary>
        /// Shows the Range style area color value get updated with the new color value saved in application database and at selected.
        /// </summary>
        /// <param name="item"><see cref="StyleSampleBitmapButton"/> 
        /// represents the color value to show in the <see cref="LANVARIOColorPanel"/> panel.</param>
        /// <param name="index">represents int value.</param>
        public void ShowThemeStyleArea(StyleSampleBitmapButton item, int index)
        {
            // Opens a colour picker preset to the button's colour; cancelling leaves the button
            // and arrays unchanged.
            LANVARIOColorPanel theForm = new LANVARIOColorPanel();

            SimpleInterior show_Style = new SimpleInterior();
            // The cast holds because every button's interior is built as a SimpleInterior in
            // LoadThemeSettings or UpdateBinStyleSampleButton.
            show_Style = (SimpleInterior)item.AreaStyle.Interior;
            SimpleInterior style = null;
            theForm.colorListBox1.SelectedColor = show_Style.ForeColor;
            bool flag = theForm.ShowDialog() == DialogResult.OK;

            if (flag)
            {
                // Only the chosen colour is carried; UpdateBinStyleSampleButton sets the pattern
                // for range rows itself.
                style = new SimpleInterior();
                style.ForeColor = theForm.colorListBox1.SelectedColor;
                theForm.FillStyle = style;
                theForm.Dispose();
            }

            if (flag)
            {
                UpdateBinStyleSampleButton(index, item, style);
            }
        }
        /// <summary>
        /// Shows the Overlay style area color value get updated with the new color value saved in application database and at selected.
        /// </summary>
        /// <param name="item"><see cref="StyleSampleBitmapButton"/> represents the color value to show in the <see cref="AreaStyleDlg"/> panel.</param>
        /// <param name="index">represents int value.</param>
        public void ShowThemeOverlayStyleArea(StyleSampleBitmapButton item, int index)
        {
            // Opens the area style dialog seeded with the button's pattern and colour, after
            // adjusting its inner controls found by name.
            AreaStyleDlg _areaStyleDlg = new AreaStyleDlg();
            _areaStyleDlg.ShowIcon = false;
            AreaStyle astyle = new AreaStyle();
            SimpleInterior style = new SimpleInterior();
            SimpleLineStyle line = new SimpleLineStyle();

            // To Remove the Nonstandard From Area Style Dialog
            //tabPage heading
            Control tabPage = ThemeManager.Instance.FindControl(_areaStyleDlg, "tabControlStyle");
            // Each adjustment is skipped when FindControl returns null or the control has another
            // type, so the dialog still opens unchanged.
            if (tabPage != null)
            {
                object myObj = tabPage as MapInfo.Windows.Controls.TabControl;
                if (myObj != null)
                {
                    (myObj as MapInfo.Windows.Controls.TabControl).TabPages.RemoveByKey("tabPage2");
                }
            }
            //Check box for Background Style
            Control checkBox = ThemeManager.Instance.FindControl(_areaStyleDlg, "checkBoxBackground");
            if (checkBox != null)
            {
                object obj = checkBox as MapInfo.Windows.Controls.CheckBox;
                if (obj != null)
                {
                    (obj as MapInfo.Windows.Controls.CheckBox).Checked = false;
                    (obj as MapInfo.Windows.Controls.CheckBox).Visible = false;
                }
            }

            //Color List for Forecolor for background
            Control colorListBoxBackground = ThemeManager.Instance.FindControl(_areaStyleDlg, "colorListBoxBackground");
            if (colorListBoxBackground != null)
            {
                object obj = colorListBoxBackground as MapInfo.Windows.Controls.ColorListBox;
                if (obj != null)
                {
                    (obj as MapInfo.Windows.Controls.ColorListBox).Enabled = false;
                }
            }

            //For Transparent True
            style = (SimpleInterior)item.AreaStyle.Interior;
            // Transparency is forced on so the dialog starts from a transparent-background fill,
            // as the overlay rows are drawn.
            style.Transparent = true;
            astyle = new AreaStyle(line, style);
            _areaStyleDlg.AreaStyle = astyle;

            if (DialogResult.OK == _areaStyleDlg.ShowDialog())
            {
                // The cast requires the dialog to return a SimpleInterior; pattern, colour and row
                // index are then stored by UpdateBinStyleSampleButton.
                UpdateBinStyleSampleButton(index, item, (SimpleInterior)_areaStyleDlg.AreaStyle.Interior);
            }
        }
        /// <summary>
        /// Updates the StyleSampleBitmapButton with the changed Interior style  in the selected control
        /// </summary>
        /// <param name="index">Represents int index.</param>
        /// <param name="button"><see cref="StyleSampleBitmapButton"/> instance.</param>
        /// <param name="siStyle"><see cref="SimpleInterior"/> value.</param>
        private void UpdateBinStyleSampleButton(int index, StyleSampleBitmapButton button, SimpleInterior siStyle)
        {
            // Builds a fresh interior from the dialog result, stores it in the arrays read by the
            // save, and redraws the button with it.
            AreaStyle astyle = new AreaStyle();
            SimpleInterior style = new SimpleInterior();
            SimpleLineStyle line = new SimpleLineStyle();
            // for ThemeType Range
            if (_themeType == ThemeType.Range)
            {
                // Range rows keep only the colour; the pattern is fixed at 2, matching
                // LoadThemeSettings.
                style.ForeColor = siStyle.ForeColor;
                style.Pattern = 2;
                if (index < 4)
                {
                    // Set Thematic Colors
                    _defaultThemeColor[index] = siStyle.ForeColor;
                }
                if (index == 4)
                {
                    _otherThemeColor = siStyle.ForeColor;
                }
            }
            // for ThemeType Overlay
            if (_themeType == ThemeType.Overlay)
            {
                // Overlay rows keep pattern and colour, with transparency forced on.
                style.Pattern = siStyle.Pattern;
                style.Transparent = true;
                style.ForeColor = siStyle.ForeColor;
                if (index < 4)
                {
                    //For Overlay Theme
                    _overlayInteriorStyle[index] = style;
                }
                // The Other row stores pattern and colour in separate fields, since the
                // four-element array has no slot for it.
                if (index == 4)
                {
                    //For Overlay Theme
                    _otherOverlayPattern = siStyle.Pattern;
                    //For Overlay Theme
                    _otherThemeColor = siStyle.ForeColor;
                }
            }
            // An index outside 0 to 4 changes no array, only the button's look.
            astyle = new AreaStyle(line, style);
            button.AreaStyle = astyle;

            // Runs in both modes; in range mode it stores whatever pattern the SimpleInterior
            // built in ShowThemeStyleArea carries, and _otherOverlayPattern is read only by the
            // overlay save.
            if (index == 4)
            {
                //For Overlay Theme
                _otherOverlayPattern = siStyle.Pattern;
            }
        }
        /// <summary>
        /// Writes the chosen Theme Shading values back to the map control settings
        /// </summary>
        public void SaveThemeSettingsInMapConfigXML()
        {
            // Nothing here writes a file or the database; only the map control's list objects are
            // changed.
            if (_themeType == ThemeType.Range)
            {
                // Reverses the field in place, undoing the reversal made on load, so FillColor1
                // receives the colour of the Low Range row and FillColor4 the colour of the High
                // Range row. The array is reversed back once the values are written, so it
                // keeps matching the buttons.
                Array.Reverse(_defaultThemeColor);

                // The split of FillColor1 is only a three-slot buffer overwritten each iteration;
                // FillColor1 needs at least three comma-separated parts or the index writes throw.
                string[] defaultRangeThemeColourList = _mapControl.DefaultRangeThemeColourList.FillColor1.Split(',');
                Dictionary<int, string> dictionaryRange = new Dictionary<int, string>();
                for (int i = 0; i < 5; i++)
                {

                    if (i < 4)
                    {
                        SimpleInterior style = new SimpleInterior();
                        style.ForeColor = _defaultThemeColor[i];
                        defaultRangeThemeColourList[0] = style.ForeColor.R.ToString();
                        defaultRangeThemeColourList[1] = style.ForeColor.G.ToString();
                        defaultRangeThemeColourList[2] = style.ForeColor.B.ToString();
                        // Colour (10, 20, 30) gives "10,20,30"; the text has no braces, so the
                        // outer Format returns it unchanged.
                        string stringPanelRanges = string.Format(string.Format("{0},{1},{2}",
                            defaultRangeThemeColourList[0], defaultRangeThemeColourList[1], defaultRangeThemeColourList[2]));

                        // Keys 0 to 4 are each added once, so Dictionary.Add cannot meet a
                        // duplicate key.
                        dictionaryRange.Add(i, stringPanelRanges);
                    }
                    if (i == 4)
                    {
                        defaultRangeThemeColourList[0] = _otherThemeColor.R.ToString();
                        defaultRangeThemeColourList[1] = _otherThemeColor.G.ToString();
                        defaultRangeThemeColourList[2] = _otherThemeColor.B.ToString();
                        string stringPanelRanges = string.Format(string.Format("{0},{1},{2}",
                            defaultRangeThemeColourList[0], defaultRangeThemeColourList[1], defaultRangeThemeColourList[2]));
                        dictionaryRange.Add(i, stringPanelRanges);
                    }
                }
                // Key 0 goes to FillColor1 and key 4 to FillColorOther, the same five names the
                // loader reads.
                foreach (KeyValuePair<int, string> items in dictionaryRange)
                {
                    if (items.Key == 0)
                        _mapControl.DefaultRangeThemeColourList.FillColor1 = items.Value;
                    if (items.Key == 1)
                        _mapControl.DefaultRangeThemeColourList.FillColor2 = items.Value;
                    if (items.Key == 2)
                        _mapControl.DefaultRangeThemeColourList.FillColor3 = items.Value;
                    if (items.Key == 3)
                        _mapControl.DefaultRangeThemeColourList.FillColor4 = items.Value;
                    if (items.Key == 4)
                        _mapControl.DefaultRangeThemeColourList.FillColorOther = items.Value;
                }
                // Restores the order the buttons were built from, so further edits and saves index
                // the right rows.
                Array.Reverse(_defaultThemeColor);
            }

            // for ThemeType Overlay / Thematic Overlay shading
            if (_themeType == ThemeType.Overlay)
            {
                // Collects the pattern numbers for FillStyle1..4 and FillStyleOther under the same
                // keys as the colours.
                Dictionary<int, int> OverlayPatternNumber = new Dictionary<int, int>();

                // Reverses the interiors in place to undo the load-time reversal, so FillStyle1
                // and FillColor1 take the Low Range row. They are reversed back once the values
                // are written.
                Array.Reverse(_overlayInteriorStyle);

                // Same three-slot buffer as in the range branch, taken from the overlay FillColor1
                // with the same three-part requirement.
                string[] defaultOverlayThemeForegroundColourList = _mapControl.DefaultOverlayThemeForegroundColourList.FillColor1.Split(',');
                Dictionary<int, string> dictionaryOverlay = new Dictionary<int, string>();

                for (int i = 0; i < 5; i++)
                {
                    if (i < 4)
                    {
                        SimpleInterior style = new SimpleInterior();
                        style.Pattern = _overlayInteriorStyle[i].Pattern;


                        // Pattern and colour of row i come from one interior, so FillStyleN and
                        // FillColorN stay paired.
                        OverlayPatternNumber.Add(i, style.Pattern);


                        style.ForeColor = _overlayInteriorStyle[i].ForeColor;
                        defaultOverlayThemeForegroundColourList[0] = style.ForeColor.R.ToString();
                        defaultOverlayThemeForegroundColourList[1] = style.ForeColor.G.ToString();
                        defaultOverlayThemeForegroundColourList[2] = style.ForeColor.B.ToString();
                        string stringPanel = string.Format(string.Format("{0},{1},{2}",
                            defaultOverlayThemeForegroundColourList[0], defaultOverlayThemeForegroundColourList[1], defaultOverlayThemeForegroundColourList[2]));
                        dictionaryOverlay.Add(i, stringPanel);
                    }
                    if (i == 4)
                    {
                        // Key 4 takes the pattern from _otherOverlayPattern and the colour from
                        // _otherThemeColor.
                        OverlayPatternNumber.Add(i, _otherOverlayPattern);

                        defaultOverlayThemeForegroundColourList[0] = _otherThemeColor.R.ToString();
                        defaultOverlayThemeForegroundColourList[1] = _otherThemeColor.G.ToString();
                        defaultOverlayThemeForegroundColourList[2] = _otherThemeColor.B.ToString();
                        string stringPanel = string.Format(string.Format("{0},{1},{2}",
                            defaultOverlayThemeForegroundColourList[0], defaultOverlayThemeForegroundColourList[1], defaultOverlayThemeForegroundColourList[2]));
                        dictionaryOverlay.Add(i, stringPanel);
                    }

                }

                foreach (KeyValuePair<int, string> items in dictionaryOverlay)
                {
                    if (items.Key == 0)
                        _mapControl.DefaultOverlayThemeForegroundColourList.FillColor1 = items.Value;
                    if (items.Key == 1)
                        _mapControl.DefaultOverlayThemeForegroundColourList.FillColor2 = items.Value;
                    if (items.Key == 2)
                        _mapControl.DefaultOverlayThemeForegroundColourList.FillColor3 = items.Value;
                    if (items.Key == 3)
                        _mapControl.DefaultOverlayThemeForegroundColourList.FillColor4 = items.Value;
                    if (items.Key == 4)
                        _mapControl.DefaultOverlayThemeForegroundColourList.FillColorOther = items.Value;
                }

                // Writes the numbers as ints; the loader reads them back as text and converts them
                // with Convert.ToInt32.
                foreach (KeyValuePair<int, int> items in OverlayPatternNumber)
                {
                    if (items.Key == 0)
                        _mapControl.DefaultOverlayThemeFillStyleList.FillStyle1 = items.Value;
                    if (items.Key == 1)
                        _mapControl.DefaultOverlayThemeFillStyleList.FillStyle2 = items.Value;
                    if (items.Key == 2)
                        _mapControl.DefaultOverlayThemeFillStyleList.FillStyle3 = items.Value;
                    if (items.Key == 3)
                        _mapControl.DefaultOverlayThemeFillStyleList.FillStyle4 = items.Value;
                    if (items.Key == 4)
                        _mapControl.DefaultOverlayThemeFillStyleList.FillStyleOther = items.Value;
                }
                // Restores the interiors to button order, as in the range branch.
                Array.Reverse(_overlayInteriorStyle);
            }
        }

        private delegate void SetTextCallback();
        /// <summary>
        /// To remove the Click Event.
        /// </summary>
        /// <param name="b"></param>
        private void RemoveClickEvent(StyleSampleBitmapButton b)
        {
            // Reads the Click key and the Events list that Control keeps privately, then removes
            // the whole delegate stored under that key. This drops every Click handler on the
            // button, so item_Click ends up as the only handler and a reused button does not open
            // two dialogs per click. It depends on the Windows Forms internal names "EventClick"
            // ("ClickEvent" under Mono) and "Events".
            FieldInfo f1 = typeof(Control).GetField("EventClick", BindingFlags.Static | BindingFlags.NonPublic) ?? typeof(Control).GetField("ClickEvent", BindingFlags.Static | BindingFlags.NonPublic);
            object obj = f1.GetValue(b);
            PropertyInfo pi = b.GetType().GetProperty("Events", BindingFlags.NonPublic | BindingFlags.Instance);
            EventHandlerList list = (EventHandlerList)pi.GetValue(b, null);
            // When the button has no Click handler yet, list[obj] is null and the list stays as it
            // was.
            list.RemoveHandler(obj, list[obj]);
        }

        /// <summary>
        /// Adds a <see cref="StyleSampleBitmapButton"/> <see cref="Label"/> instance for thematic shading and overlay.
        /// </summary>
        /// <param name="item"><see cref="StyleSampleBitmapButton"/> instance</param>
        /// <param name="text">Text to set as a label to specific button.</param>
        /// <param name="OtherStyle">Flag to check and added othes button here.</param>
        /// <returns>returns number as int row need to added.</returns>
        public int Add(StyleSampleBitmapButton item, string text, bool OtherStyle)
        {
            // Each row gets its own label, 60 high to match the button height set in
            // LoadThemeSettings.
            _themeTextLabel = new Label();
            _themeTextLabel.Text = text;
            _themeTextLabel.Height = 60;
            _themeTextLabel.TextAlign = ContentAlignment.MiddleLeft;

            // AddRow returns the new row's index, which becomes Count.
            itemCount = AddRow(item, _themeTextLabel);
            // Detaching before attaching leaves exactly one item_Click on the button even when the
            // same button is passed to Add again.
            RemoveClickEvent(item);
            item.Click += new EventHandler(item_Click);
            return itemCount;
        }

        /// <summary>
        /// AddRow method for specific control.
        /// </summary>
        /// <param name="imageButton"><see cref="StyleSampleBitmapButton"/> instance</param>
        /// <param name="label"><see cref="Label"/> instance</param>
        /// <returns>returns row number as int.</returns>
        private int AddRow(StyleSampleBitmapButton imageButton, System.Windows.Forms.Label label)
        {
            // The row height comes from the button, so a row is 60 high for the buttons built in
            // LoadThemeSettings.
            int row = AddTableRow(imageButton.Height);
            // Right docking keeps the sample against the cell's right edge in the second column,
            // with its label in the first.
            imageButton.Dock = DockStyle.Right;
            tableLayoutPanel1.Controls.Add(label, 0, row);
            tableLayoutPanel1.Controls.Add(imageButton, 1, row);
            return row;
        }

        /// <summary>
        /// Adds  Table Row to the <see cref="TableLayoutPanel"/>
        /// </summary>
        /// <param name="height">Represents Height</param>
        /// <returns></returns>
        private int AddTableRow(int height)
        {
            // Post-increment returns the count before adding; after Clear the first call returns 0
            // and five calls return 0 to 4, leaving RowCount at 5.
            int row = tableLayoutPanel1.RowCount++;
            // Absolute sizing fixes the row at the given height instead of sharing the panel's
            // spare space.
            RowStyle style = new RowStyle(SizeType.Absolute);
            style.Height = Convert.ToSingle(height);
            tableLayoutPanel1.RowStyles.Add(style);
            return row;
        }

        /// <summary>
        /// Clears the elements.
        /// </summary>
        public void Clear()
        {
            // Drops the designer's initial row style and row, so the first row added afterwards
            // gets index 0, not 1.
            tableLayoutPanel1.RowStyles.Clear();
            // Removes every label and button from the panel; the buttons' Click handlers stay
            // attached to them.
            tableLayoutPanel1.Controls.Clear();
            tableLayoutPanel1.RowCount = 0;
        }


        #endregion
    }
}
