/*
 * Shows a map time slider over the points of the current LAR data set. The user picks a date
 * column, the control asks SQLDBManager which years that column covers, and builds the slider from
 * the result. If there is one year, each position is a month; if there are several, each position
 * is a quarter. For every position it builds, in advance, an in-memory point table holding all
 * records up to that period. Releasing the slider swaps which table backs the single
 * "CustCoordLayer_" layer. LoadTimeScaleBar must run before the mouse-up or Restore methods,
 * because they read the table list and slider rows that it fills.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using MapInfo.Data;
using MapInfo.Mapping;
using MapInfo.Geometry;
using MapInfo.Engine;
using System.IO;
using MapInfo.Styles;
using System.Xml;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using LANVARIO.Windows.MACUI;
using System.Globalization;

namespace LANVARIO.Map.Controls
{
    public partial class PMMTimeScaleMap : UserControl
    {
        #region object declarations
        /// <summary>
        /// Point symbol applied to every feature of the time-scale layer through an override
        /// modifier. LoadDefaultSetting sets it once, to a vector style or a font glyph style
        /// depending on the configured font name. It stays null if that method fails.
        /// </summary>
        private BasePointStyle _currentSymbolStyle;
        /// <summary>
        /// _defaultdoc is loaded from mapconfig.xml in the map application path. _xmlDocFromDB is
        /// the settings copy kept in the database, and it falls back to _defaultdoc when the
        /// database returns none.
        /// </summary>
        private XmlDocument _defaultdoc = null, _xmlDocFromDB = null;

        /// <summary>
        /// Raised when the Print/Export link is clicked. The constructor subscribes the map
        /// control's handler, but only when the first fill of the field list reports true.
        /// </summary>
        public event PrintExportDialogDelegate PrintExportDialogClicked;

        private void lnkPrintExport_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // With no subscriber the click does nothing.
            if (PrintExportDialogClicked != null)
                PrintExportDialogClicked(sender, e);
        }

        /// <summary>
        /// Every LAR row returned for the chosen analysis field, fetched once per LoadTimeScaleBar.
        /// The month and quarter methods filter it in memory on MonthNum and Year. The point
        /// builder also needs the Latitude, Longitude and Applnumb columns.
        /// </summary>
        private DataTable _timeScaleLARData = null;
        /// <summary>
        /// One in-memory point table per period, appended in the order the build loop visits the
        /// slider rows. An entry is added only when that period's filtered rows are non-empty and
        /// the insert runs. Mouse-up reads it by slider position: Value - 1 in single-year mode and
        /// Value in multi-year mode.
        /// </summary>
        private List<Table> _timeScaleTables;

        /// <summary>
        /// The year used when the field spans exactly one year. TimeScaleLARDataByMonth builds
        /// nothing while this is zero.
        /// </summary>
        private int _singleYearValue = 0;
        /// <summary>
        /// Month or quarter intervals for the current field, reset at the start of each load. Its
        /// cloned schema also shapes the slider rows and the print/export table.
        /// </summary>
        private DataTable _timeScaleYearIntervals = null;
        /// <summary>
        /// Set when a year list was found and cleared by ShowNoDataAvailableMessage. While it is
        /// false, releasing the slider shows the no-data message instead of redrawing.
        /// </summary>
        private bool _yearsAvailable = false;

        public string SelectedAnalysisField
        {
            // Returns the FIELDNAME of the bound TimeScaleFieldData item, or an empty string when
            // nothing is selected.
            get
            {
                if (cmbAnalysisField.SelectedIndex >= 0)
                    return ((TimeScaleFieldData)cmbAnalysisField.SelectedItem).FIELDNAME;
                else
                    return "";
            }
            set
            {
                // FindStringExact compares against the displayed text, which is FIELDNAME because
                // of DisplayMember. An unknown name leaves the selection unchanged. A changed
                // selection raises SelectedIndexChanged, which may rebuild the slider.
                int index = cmbAnalysisField.FindStringExact(value);
                if (index >= 0)
                {
                    cmbAnalysisField.SelectedIndex = index;
                }
            }
        }

        public int SelectedTimeScaleValue
        {
            get
            {
                // In single-year mode this is one above the row index; in multi-year mode it
                // equals the row index.
                return macTrackBar2.Value;
            }
            set
            {
                // Negative values are ignored. Setting the value only moves the slider; in this
                // class the map is redrawn by MouseUp or by the Restore methods.
                if (value >= 0)
                {
                    macTrackBar2.Value = value;
                }
            }
        }
        #endregion

        #region PMMMappingTimeScale-Constructor
        public PMMTimeScaleMap()
        {
            // Order matters. Controls must exist before the combo is filled, and the symbol style
            // must be loaded before anything is drawn.
            InitializeComponent();
            LoadDefaultSetting();
            
            // The fill returns false only when the combo already had items, so the handler is
            // wired on a fresh fill, including one that ends in an exception.
            if (FillTimeScaleDateFieldList(false))
            {
                this.PrintExportDialogClicked += new PrintExportDialogDelegate(ThemeManager.Instance.MapControl.pmmTimeScaleMaps_PrintExportDialogClicked);
            }
        }
        #endregion

        #region LoadDefaultSetting

        private void LoadDefaultSetting()
        {

            XmlElement root = null;
            try
            {
                _defaultdoc = new XmlDocument();
                // If this file is missing or invalid, the catch ends the method before the
                // database copy is read, so the symbol style stays unset.
                _defaultdoc.Load(Path.Combine(ThemeManager.Instance.MapControl.MapAppPath, "mapconfig.xml"));

                _xmlDocFromDB = ThemeManager.Instance.MapControl.GetmapConfigSettingFromDB();
                if (_xmlDocFromDB == null)
                {
                    _xmlDocFromDB = _defaultdoc;
                }
                if (_xmlDocFromDB != null)
                {
                    root = _xmlDocFromDB.DocumentElement;
                    // This copies the four style strings into
                    // MapControl.DefaultTimeScaleMappingSymbolStyle, which the lines below read
                    // back.
                    LoadDefaultTimeScaleMappingSymbolStyle(root);
                }

                // Text Marker
                MapInfo.Styles.FontPointStyle tmpFontPointStyle = null;
                // Font style.
                MapInfo.Styles.Font textFont;
                // Color.
                Color fontForeColor;
                fontForeColor = new Color();

                //Default Time Scale Mapping Symbol Style settings
                String[] fontFore = null;
                // The color is stored as "R,G,B"; for example "255,0,0" gives red. Fewer than
                // three parts, or non-numeric parts, throw and end in the catch.
                fontFore = ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontForeColor.Split(',');
                fontForeColor = Color.FromArgb(System.Convert.ToInt32(fontFore[0]), System.Convert.ToInt32(fontFore[1]), System.Convert.ToInt32(fontFore[2]));

                // The compatible-font name selects a vector symbol whose Code indexes that symbol
                // set. Any other font name builds a glyph from that font. Both use the same size
                // and color.
                if (ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontName == "MapInfo 3.0 Compatible")
                {
                    MapInfo.Styles.SimpleVectorPointStyle tmpPointStyle = new SimpleVectorPointStyle();
                    // FontCode must parse as a 16-bit integer or the conversion throws.
                    tmpPointStyle.Code = Convert.ToInt16(ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontCode);
                    tmpPointStyle.Color = fontForeColor;
                    tmpPointStyle.PointSize = Double.Parse(ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontSize);
                    _currentSymbolStyle = tmpPointStyle;
                }
                else
                {
                    // The foreground and background of the glyph font are the same color, with
                    // regular face, medium weight and no effects.
                    textFont = new MapInfo.Styles.Font(ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontName,
                        Convert.ToDouble(ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontSize),
                        fontForeColor, fontForeColor, FontFaceStyle.Regular, FontWeight.Medium, TextEffect.Normal,
                      TextDecoration.NoDecoration, TextCase.Normal, false, false);
                    // The arguments are glyph code, font, rotation 0, color and point size.
                    tmpFontPointStyle = new MapInfo.Styles.FontPointStyle(Convert.ToInt16(ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontCode), textFont, 0, fontForeColor, Double.Parse(ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontSize));
                    _currentSymbolStyle = tmpFontPointStyle;
                }

            }
            catch (Exception ex)
            {
                // The exception goes to the policy named "ExceptionPolicy" and is not rethrown
                // here, so the constructor continues.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Returns null on success, or the section name when any value is empty. The "//" XPath
        /// takes the first such element anywhere in the document. A missing element makes
        /// SelectSingleNode return null, so the following InnerText throws; the caller's try
        /// catches that.
        /// </summary>
        private string LoadDefaultTimeScaleMappingSymbolStyle(XmlElement root)
        {

            string errorFieldName = null;
            XmlNode node = root.SelectSingleNode("//DefaultTimeScaleMappingSymbolStyle");

            string strFontName = node.SelectSingleNode("FontName").InnerText;
            string strFontCode = node.SelectSingleNode("FontCode").InnerText;
            string strFontSize = node.SelectSingleNode("FontSize").InnerText;
            string strFontForeColor = node.SelectSingleNode("FontForeColor").InnerText;

            if (strFontName == null || strFontCode == null || strFontSize == null || strFontForeColor == null)
            {
                errorFieldName = "DefaultTimeScaleMappingSymbolStyle";
                return errorFieldName;
            }
            // An empty value returns before either target is written, so the map control keeps
            // whatever style it had.
            if ((strFontName.Length == 0) || (strFontCode.Length == 0) || (strFontSize.Length == 0)
                || (strFontForeColor.Length == 0))
            {
                errorFieldName = "DefaultTimeScaleMappingSymbolStyle";
                return errorFieldName;
            }
            // The ThemeManager copy is written only once, so the first values loaded persist. The
            // map control copy below is overwritten on every call.
            if (ThemeManager.Instance.DefaultTimeScaleMappingSymbolStyleSettings == null)
            {
                ThemeManager.Instance.DefaultTimeScaleMappingSymbolStyleSettings = new DefaultTimeScaleMappingSymbolStyleSettings
                {
                    FontName = strFontName,
                    FontCode = strFontCode,
                    FontSize = strFontSize,
                    FontForeColor = strFontForeColor,
                };
            }

            ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle = new MapControl.DefaultTimeScaleMappingSymbolStyleInfo
            {
                FontName = strFontName,
                FontCode = strFontCode,
                FontSize = strFontSize,
                FontForeColor = strFontForeColor,
            };

            return errorFieldName;
        }

        public bool FillTimeScaleDateFieldList(bool isRefreshMap)
        {
            try
            {
                // The flag starts false and becomes true only when there are date columns with
                // coordinates, or when the list is already filled.
                ThemeManager.Instance.MapControl.showPMMTimeScale = false;
                if (cmbAnalysisField != null)
                {
                    // A drop-down list stops free typing, so the selection is always one of the
                    // bound fields.
                    cmbAnalysisField.DropDownStyle = ComboBoxStyle.DropDownList;
                }

                // Without a refresh, an already filled list is kept as is and no query runs. With
                // a refresh, the old binding is cleared first so the list can be rebound.
                if (!isRefreshMap)
                {
                    if (cmbAnalysisField.Items.Count > 0)
                    {
                        ThemeManager.Instance.MapControl.showPMMTimeScale = true;
                        return false;
                    }
                }
                else
                    cmbAnalysisField.DataSource = null;

                // With no LAR info loaded, an empty database name is passed to the queries.
                string strLARTable = string.Empty;
                if (LARMapInfo.LARInfo != null)
                    strLARTable = LARMapInfo.LARInfo.Database;

                DataTable tableToDate = SQLDBManager.Instance.TimeScaleDateFieldList(strLARTable);
                List<TimeScaleFieldData> analysisFieldList = new List<TimeScaleFieldData>();
                TimeScaleFieldData fieldData = null;

                if (tableToDate != null)
                {
                    foreach (DataRow row in tableToDate.Rows)
                    {
                        fieldData = new TimeScaleFieldData();
                        fieldData.FIELDNAME = row["ColumnName"].ToString();
                        // ActionDate is compared without regard to case and moved to the front, so
                        // it becomes index 0, the entry selected by default. For example,
                        // ReceivedDate, ActionDate, ClosedDate becomes ActionDate, ReceivedDate,
                        // ClosedDate.
                        if (row["ColumnName"].ToString().ToUpper() == ("ActionDate").ToUpper())
                        {
                            analysisFieldList.Insert(0, fieldData);
                        }
                        else
                        {
                            analysisFieldList.Add(fieldData);
                        }
                    }
                }

                // Checking for coordinate data is available in the selected LAR file
                if (tableToDate != null && tableToDate.Rows.Count > 0)
                {
                    // The first cell must be exactly the string "TRUE". Any other value leaves the
                    // combo unbound and showPMMTimeScale false.
                    if (SQLDBManager.Instance.CheckCoordinateLARFileInDB(strLARTable, "latitude").Rows[0][0].ToString() == "TRUE")
                    {
                        ThemeManager.Instance.MapControl.showPMMTimeScale = true;
                        cmbAnalysisField.DisplayMember = "FIELDNAME";
                        // Binding followed by SelectedIndex = 0 can raise SelectedIndexChanged.
                        // That handler loads the slider only if the custom layer is already on the
                        // map.
                        cmbAnalysisField.DataSource = analysisFieldList;
                        cmbAnalysisField.SelectedIndex = 0;
                    }
                }
                else
                {
                    // With no date columns, the slider collapses to the single position 0.
                    macTrackBar2.Minimum = 0;
                    macTrackBar2.Maximum = 0;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            // True is returned on every path after the early return, including after a handled
            // exception.
            return true;
        }

        private int TotalRecordsInTable(string tableAlias)
        {
            // A search-all query over the catalog table with this alias; its count is the number
            // of point features the table holds.
            SearchInfo SearchInfo = SearchInfoFactory.SearchAll();
            IDynamicFeatureCollection features = ((IDynamicFeatureCollection)(Session.Current.Catalog.Search(tableAlias, SearchInfo)));
            return features.Count;
        }

        public void SelectDefaultTimeScaleDateField()
        {
            try
            {
                // An empty list makes this a no-op.
                if (cmbAnalysisField.Items.Count > 0)
                {
                    cmbAnalysisField.SelectedIndex = 0;
                    cmbAnalysisField.Select(0, cmbAnalysisField.Items[0].ToString().Length - 1);
                    // The load is called directly because the selection event loads only when the
                    // layer already exists. The panel flag is set afterwards, so this first load
                    // still recenters the view in MapTimeScaleData, and later loads do not.
                    LoadTimeScaleBar();
                    ThemeManager.Instance.MapControl.isPMMTimeScalePanelOpened = true;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        #endregion
        #region cmbAnalysisField_SelectedIndexChanged

        private void cmbAnalysisField_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The layer name is "CustCoordLayer_" plus the current LAR file name with special
            // characters removed. Every method here builds it the same way so that they address
            // the same layer.
            string LARFileName = AddCustomCoordinateFile.RemoveSpecialCharacters(MapControl.GetCurrentLARFileName().TrimEnd());
            string customCALayerName = "CustCoordLayer_" + LARFileName;

            // Changing the field reloads the slider only when the custom layer is present. Until
            // then, SelectDefaultTimeScaleDateField does the first load.
            if (ThemeManager.Instance.MapControl.Map.Map.Layers[customCALayerName] as FeatureLayer != null)
            {
                LoadTimeScaleBar();
            }
        }
        #endregion
        internal void LoadTimeScaleBar()
        {
            string LARTable = string.Empty;
            try
            {
                // The wait cursor and disabled controls are undone in finally, including after the
                // early return below.
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor; 
                if (LARMapInfo.LARInfo != null)
                    LARTable = LARMapInfo.LARInfo.Database;
                DataTable timeScaleYears = null;
                // Cleared so that intervals from the previously selected field are never reused.
                _timeScaleYearIntervals = null;
                string analysisField = string.Empty;
                if (cmbAnalysisField.SelectedIndex >= 0)
                    analysisField = ((TimeScaleFieldData)cmbAnalysisField.SelectedItem).FIELDNAME;

                // Lets pending paint messages run before the slow database work.
                Application.DoEvents();  // Update Screen (e.g. clear previous selections while getting new data)
                DisableEnableControls(false);

                if (analysisField != string.Empty)
                {
                    timeScaleYears = SQLDBManager.Instance.TimeScaleYearsList(LARTable, analysisField);
                }
                // The print/export data is reset before the blank-field return, so a blank field
                // leaves nothing to export.
                ThemeManager.Instance.MapControl.TimeScaleDataForPrintExport = new DataTable();
                
                // This return skips LoadLegend but still runs finally.
                if (analysisField == string.Empty)
                    return;

                // The full record set is fetched once; each period is then filtered from it in
                // memory.
                _timeScaleLARData = SQLDBManager.Instance.TimeScaleLARData(LARTable, analysisField);
                _timeScaleTables = new List<Table>();
                // Exactly one year row means a month slider for that year. More than one means a
                // quarter slider across years. A null or empty result builds nothing.
                if (timeScaleYears != null && timeScaleYears.Rows.Count == 1)//Single year
                {
                    _yearsAvailable = true;
                    int singleYear = 0;

                    // An empty year cell leaves singleYear at 0. The stale layer is removed and
                    // the message shown. No interval query runs, so the interval table stays null
                    // and the later check takes its no-data branch.
                    if (timeScaleYears.Rows[0][0] == null || string.IsNullOrEmpty(timeScaleYears.Rows[0][0].ToString()))
                    {
                        singleYear = 0;
                        string LARFileName = AddCustomCoordinateFile.RemoveSpecialCharacters(MapControl.GetCurrentLARFileName().TrimEnd());
                        string customCALayerName = "CustCoordLayer_" + LARFileName;
                        var IsAvailableLayer = ThemeManager.Instance.MapControl.Map.Map.Layers[customCALayerName] as FeatureLayer;
                        if (IsAvailableLayer != null)
                        { ThemeManager.Instance.MapControl.Map.Map.Layers.Remove(IsAvailableLayer); }
                        ShowNoDataAvailableMessage();
                    }
                    else
                    {
                        singleYear = Convert.ToInt16(timeScaleYears.Rows[0][0]);
                    }

                    if (singleYear != 0)
                    {
                        _singleYearValue = singleYear;

                        // Called with the year and 1. The multi-year branch passes 0 and 0
                        // instead.
                        _timeScaleYearIntervals = SQLDBManager.Instance.TimeScaleYearInterval(LARTable, analysisField, singleYear, 1);
                    }
                    if (_timeScaleYearIntervals != null && _timeScaleYearIntervals.Rows.Count > 0)
                    {
                        macTrackBar2.SlidebarStyle = SlidebarStyle.SingleYear;
                        ThemeManager.Instance.MapControl.SlidebarStyle = SlidebarStyle.SingleYear;
                        macTrackBar2.TrackLineValue = new DataTable();
                        // Clone copies only the schema, so the slider and print/export tables
                        // start empty with the interval columns. The rows are added below.
                        macTrackBar2.TrackLineValue = _timeScaleYearIntervals.Clone();
                        ThemeManager.Instance.MapControl.TimeScaleDataForPrintExport = _timeScaleYearIntervals.Clone();
                        // Fills every month from the first row's month through the last row's
                        // month, including months that have no rows. This relies on the rows being
                        // ordered by month. For example, rows for 3 and 7 give March through July,
                        // five positions.
                        for (int i = 1; i <= 12; i++)
                        {
                            if (Convert.ToInt32((_timeScaleYearIntervals).Rows[0][0].ToString()) <= i && Convert.ToInt32((_timeScaleYearIntervals).Rows[((_timeScaleYearIntervals).Rows.Count) - 1][0].ToString()) >= i)
                            {
                                // NewRow is only a buffer for ItemArray; the row is never added to
                                // the interval table.
                                DataRow r = _timeScaleYearIntervals.NewRow();
                                r[0] = i.ToString();
                                // Uses invariant month names, so 3 becomes "March" whatever the
                                // culture.
                                r[1] = DateTimeFormatInfo.InvariantInfo.GetMonthName(i);
                                r[2] = ((_timeScaleYearIntervals).Rows[0]["ActionYear"].ToString());
                                ThemeManager.Instance.MapControl.TimeScaleDataForPrintExport.Rows.Add(r.ItemArray);

                                macTrackBar2.TrackLineValue.LoadDataRow(r.ItemArray, true);
                                macTrackBar2.TrackLineValue.AcceptChanges();
                            }
                        }
                        // Positions 1 to Count map to rows 0 to Count - 1. Positions 0 and Maximum
                        // are padding that MouseUp snaps back into range. For five months, Maximum
                        // is 6 and the usable values are 1 to 5.
                        macTrackBar2.Maximum = macTrackBar2.TrackLineValue.Rows.Count + 1;
                        macTrackBar2.Value = 1;

                        ThemeManager.Instance.MapControl.ShowProgressBar();

                        // Integer division gives the step per row. Five rows step by 20; seven
                        // rows step by 14 and reach 98 before the explicit 100. A single row uses
                        // 50.
                        int barValueIncreament = (macTrackBar2.TrackLineValue.Rows.Count > 1) ? 100 / macTrackBar2.TrackLineValue.Rows.Count : 50;
                        for (int k = 0; k < macTrackBar2.TrackLineValue.Rows.Count; k++)
                        {
                            ThemeManager.Instance.MapControl.SetProgressBarValue(barValueIncreament * (k + 1));

                            // In non-export mode each call builds a cumulative table for that
                            // month and appends it to _timeScaleTables. Nothing is displayed yet.
                            TimeScaleLARDataByMonth(Convert.ToInt16(macTrackBar2.TrackLineValue.Rows[k]["ActionMonth"]), false);
                        }

                        bool isNoDataAvailableMessage = false;
                        // Only the first month's table is shown. If it has no features, the
                        // message waits until the progress bar is hidden.
                        if (_timeScaleTables.Count > 0)
                        {
                            if (TotalRecordsInTable(_timeScaleTables[0].Alias) > 0)
                            {
                               MapTimeScaleData(_timeScaleTables[0], false);
                            }
                            else
                            { isNoDataAvailableMessage = true; }
                        }
                        ThemeManager.Instance.MapControl.SetProgressBarValue(100);
                        ThemeManager.Instance.MapControl.HideProgressBar();

                        // At this point Value is 1, so this records row 0, the first month, as the
                        // selected period.
                        ThemeManager.Instance.MapControl.selectedTimeScale = TagValueForSelectedTimeScaleMap(Convert.ToInt16(macTrackBar2.TrackLineValue.Rows[macTrackBar2.Value - 1]["ActionMonth"]), DateTimeFormatInfo.InvariantInfo.GetMonthName(Convert.ToInt16(macTrackBar2.TrackLineValue.Rows[macTrackBar2.Value - 1]["ActionMonth"])), 0, string.Empty, singleYear, true);

                        if (isNoDataAvailableMessage)
                        {
                            ShowNoDataAvailableMessage();
                        }
                    }
                    else
                    {
                        if (_timeScaleYearIntervals == null || _timeScaleYearIntervals.Rows.Count == 0)
                        { ShowNoDataAvailableMessage(); }
                    }
                }
                else if (timeScaleYears != null && timeScaleYears.Rows.Count > 1)//Mulitple Years
                {
                    // Unlike the single-year branch, processing continues after the message.
                    if (timeScaleYears.Rows[0][0] == null || string.IsNullOrEmpty(timeScaleYears.Rows[0][0].ToString()))
                    {
                        ShowNoDataAvailableMessage();
                    }
                    _yearsAvailable = true;
                    // The intervals returned here carry ActionYear, ActionQuarter and
                    // ActionQuarterNum columns, which are read by name below.
                    _timeScaleYearIntervals = SQLDBManager.Instance.TimeScaleYearInterval(LARTable, analysisField,0,0);
                    macTrackBar2.TrackLineValue = new DataTable();
                    macTrackBar2.TrackLineValue = _timeScaleYearIntervals.Clone();
                    // The distinct years give one pass each. The Select on the next line matches
                    // them as strings after trimming trailing spaces.
                    DataView view = new DataView(_timeScaleYearIntervals);
                    //Get the distinct values in view obj
                    DataTable distinctYearTable = view.ToTable(true, "ActionYear");
                    ThemeManager.Instance.MapControl.TimeScaleDataForPrintExport = _timeScaleYearIntervals.Clone();
                    for (int i = 0; i < distinctYearTable.Rows.Count; i++)
                    {
                        //Gets all matched rows in the data table
                        DataRow[] ActionQuarterNumRows = _timeScaleYearIntervals.Select("ActionYear='" + distinctYearTable.Rows[i][0].ToString().TrimEnd() + "'");
                        // Fills every quarter from the first through the last ActionQuarterNum in
                        // that year's rows, inclusive, relying on Select returning them in order.
                        // For example, rows for Q2 and Q4 of one year give Q2, Q3 and Q4.
                        for (int j = 1; j <= 4; j++)
                        {
                            if (Convert.ToInt32((ActionQuarterNumRows[0]["ActionQuarterNum"]).ToString()) <= j && Convert.ToInt32((ActionQuarterNumRows[ActionQuarterNumRows.Length - 1]["ActionQuarterNum"]).ToString()) >= j)
                            {
                                DataRow r = _timeScaleYearIntervals.NewRow();
                                string strActionQuarter;
                                // Maps the quarter number to the label stored in column 0;
                                // anything outside 2 to 4 falls to "Q1".
                                switch (j)
                                {
                                    case 4:
                                        strActionQuarter = "Q4";
                                        break;
                                    case 3:
                                        strActionQuarter = "Q3";
                                        break;
                                    case 2:
                                        strActionQuarter = "Q2";
                                        break;
                                    case 1:
                                    default:
                                        strActionQuarter = "Q1";
                                        break;
                                }
                                // The column order here is label, number, year. MouseUp reads the
                                // label back through the ActionQuarter column.
                                r[1] = j.ToString();
                                r[0] = strActionQuarter;
                                r[2] = ((ActionQuarterNumRows[0]["ActionYear"]).ToString());
                                ThemeManager.Instance.MapControl.TimeScaleDataForPrintExport.Rows.Add(r.ItemArray);
                                macTrackBar2.TrackLineValue.LoadDataRow(r.ItemArray, true);
                                macTrackBar2.TrackLineValue.AcceptChanges();
                            }
                        }
                    }
                    macTrackBar2.SlidebarStyle = SlidebarStyle.MultiYear;

                    ThemeManager.Instance.MapControl.SlidebarStyle = SlidebarStyle.MultiYear;

                    // The year label starts at the first row's year; MouseUp updates it from the
                    // selected row.
                    macTrackBar2.SlideYear = Convert.ToInt32(macTrackBar2.TrackLineValue.Rows[0]["ActionYear"].ToString());

                    macTrackBar2.AutoSize = false;

                    // Positions are zero-based, so position v is row v and _timeScaleTables[v].
                    // For six quarters the range is 0 to 5.
                    macTrackBar2.Maximum = macTrackBar2.TrackLineValue.Rows.Count - 1;
                    macTrackBar2.Value = 0;

                    ThemeManager.Instance.MapControl.ShowProgressBar();

                    int barValueIncreament = (macTrackBar2.TrackLineValue.Rows.Count > 1) ? 100 / macTrackBar2.TrackLineValue.Rows.Count : 50;

                    for (int k = 0; k < macTrackBar2.TrackLineValue.Rows.Count; k++)
                    {
                        ThemeManager.Instance.MapControl.SetProgressBarValue(barValueIncreament * (k + 1));

                        // The method returns the full _timeScaleLARData, not the filtered rows.
                        // This test therefore checks only that the full data set is loaded, not
                        // whether this quarter had rows.
                        if (TimeScaleLARDataByQuater(Convert.ToInt16(macTrackBar2.TrackLineValue.Rows[k]["ActionQuarterNum"]), Convert.ToInt16(macTrackBar2.TrackLineValue.Rows[k]["ActionYear"]), false) != null)
                        {

                            int actionQuarterNum = Convert.ToInt16(macTrackBar2.TrackLineValue.Rows[k]["ActionQuarterNum"]);
                            // Only the first position records the selected period, using the first
                            // row's year held in SlideYear.
                            if (k == 0)
                            {
                                ThemeManager.Instance.MapControl.selectedTimeScale = TagValueForSelectedTimeScaleMap(0, string.Empty, actionQuarterNum, actionQuarterNum == 4 ? "Q4" : actionQuarterNum == 3 ? "Q3" : actionQuarterNum == 2 ? "Q2" : "Q1", macTrackBar2.SlideYear, false);
                            }
                        }
                        else
                        {
                            string LARFileName = AddCustomCoordinateFile.RemoveSpecialCharacters(MapControl.GetCurrentLARFileName().TrimEnd());
                            string customCALayerName = "CustCoordLayer_" + LARFileName;
                            var IsAvailableLayer = ThemeManager.Instance.MapControl.Map.Map.Layers[customCALayerName] as FeatureLayer;
                            if (IsAvailableLayer != null)
                            { ThemeManager.Instance.MapControl.Map.Map.Layers.Remove(IsAvailableLayer); }
                            ShowNoDataAvailableMessage();
                        }
                    }
                    bool isNoDataAvailableMessage = false;
                    // Only the first quarter's table is shown. If it has no features, the message
                    // is shown after the progress bar closes.
                    if (_timeScaleTables.Count > 0)
                    {
                        if (TotalRecordsInTable(_timeScaleTables[0].Alias) > 0)
                        {
                            MapTimeScaleData(_timeScaleTables[0], false);
                        }
                        else
                        { isNoDataAvailableMessage = true; }
                    }

                    ThemeManager.Instance.MapControl.SetProgressBarValue(100);

                    ThemeManager.Instance.MapControl.HideProgressBar();
                    if (isNoDataAvailableMessage)
                    {
                        ShowNoDataAvailableMessage();
                    }
                }
                // The legend is rebuilt after either branch and after the no-year case.
                ThemeManager.Instance.MapControl.LoadLegend();
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // Runs after returns and handled exceptions too, so the control is never left
                // disabled.
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                DisableEnableControls(true);
            }
        }
        private void ShowNoDataAvailableMessage()
        {
            // Collapses the slider to the single position 0 before showing the modal message.
            // Clearing the flag makes the next release show the message again instead of drawing.
            macTrackBar2.Minimum = 0;
            macTrackBar2.Maximum = 0;
            MessageBox.Show("No Data available for Selected Analysis Field");
            _yearsAvailable = false;
        }

        public void RestoreTimeScaleDataByMonth(int month)
        {
            // Finds the table named in the month build, for example "TimeScale_3" for March, and
            // displays the first match. If nothing matches, nothing changes.
            if (_timeScaleTables != null && _timeScaleTables.Count > 0)
            {
                foreach (Table table in _timeScaleTables)
                {
                    if (table.Alias == "TimeScale_" + month.ToString())
                    {
                        MapTimeScaleData(table, false);
                        return;
                    }
                }
            }
        }

        public void RestoreTimeScaleDataByQuarter(int quarter, int year)
        {
            // Quarter names have no separator before the quarter number, for example
            // "TimeScale2_2019" for Q2 2019.
            if (_timeScaleTables != null && _timeScaleTables.Count > 0)
            {
                foreach (Table table in _timeScaleTables)
                {
                    if (table.Alias == "TimeScale" + quarter.ToString() + "_" + year.ToString())
                    {
                        MapTimeScaleData(table, false);
                        return;
                    }
                }
            }
        }

        public DataTable TimeScaleLARDataByMonth(int month, bool export)
        {
            try
            {
                // In export mode the slider first moves to that month's row. Value = index + 1
                // keeps the single-year offset. A month not on the slider leaves it where it is.
                if (export)
                {
                    DataRow[] drSelectActionMonthRow = macTrackBar2.TrackLineValue.Select("ActionMonth" + "=" + month.ToString());
                    if (drSelectActionMonthRow.Length > 0)
                    {
                        int index = macTrackBar2.TrackLineValue.Rows.IndexOf(drSelectActionMonthRow[0]);

                        if (index >= 0)
                            this.macTrackBar2.Value = index + 1;
                    }
                }
                string LARTable = string.Empty;
                if (LARMapInfo.LARInfo != null)
                    LARTable = LARMapInfo.LARInfo.Database;
                string filedvalue = string.Empty;
                Application.DoEvents(); // Update Screen (e.g. clear previous selections while getting new data)
                {
                    // The month passed in is used as the guard value instead of the slider
                    // position.
                    int activeyear = Convert.ToInt32(month);  // Value is passed in by caller.  Don't rely on UI.

                    if (cmbAnalysisField.SelectedIndex >= 0)
                        filedvalue = ((TimeScaleFieldData)cmbAnalysisField.SelectedItem).FIELDNAME;

                    // No table is built unless a field is selected and the single-year value is
                    // set.
                    if (filedvalue != string.Empty && _singleYearValue != 0 && activeyear > 0)
                    {
                        // Rows for the given month and earlier
                        DataRow[] timeScaleLarDataByMonthrows = (this._timeScaleLARData).Select("MonthNum" + "<= " + month.ToString());
                        // Clone followed by ImportRow copies the matching rows into a table with
                        // the same columns. This keeps the full data set intact for later months.
                        DataTable timeScaleLarData = new DataTable();
                        timeScaleLarData = this._timeScaleLARData.Clone();
                        foreach (DataRow dr in timeScaleLarDataByMonthrows)
                        {
                            timeScaleLarData.ImportRow(dr);
                        }

                        if (timeScaleLarData != null)
                        {
                            if (timeScaleLarData.Rows.Count > 0)
                            {
                                // Export reuses the table built during loading, found by name.
                                // Otherwise a new cumulative table is built and appended to the
                                // list.
                                if (export)
                                {
                                    foreach (Table table in _timeScaleTables)
                                    {
                                        if (table.Alias == "TimeScale_" + month.ToString())
                                        {
                                            MapTimeScaleData(table, export);
                                            break;
                                        }
                                    }
                                }
                                else
                                    MapTimeScaleData(timeScaleLarData, "TimeScale_" + month.ToString(), export);
                            }
                            else
                            {
                                timeScaleLarData = null;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            // Always returns the full data set, never the filtered rows.
            return _timeScaleLARData;
        }

        public DataTable TimeScaleLARDataByQuater(int quarter, int year, bool export)
        {
            try
            {
                if (export)
                {
                    // Moves the slider to the row for this quarter and year. Value = index keeps
                    // the zero-based multi-year offset. No match leaves it where it is.
                    DataRow[] drSelectQuarterRow = macTrackBar2.TrackLineValue.Select("ActionQuarterNum" + "=" + quarter.ToString() + " AND " + "ActionYear" + "=" + year.ToString());
                    if (drSelectQuarterRow != null && drSelectQuarterRow.Length > 0)
                    {
                        int index = macTrackBar2.TrackLineValue.Rows.IndexOf(drSelectQuarterRow[0]);
                        if (index >= 0)
                            this.macTrackBar2.Value = index;
                    }
                }

                string LARTable = string.Empty;
                if (LARMapInfo.LARInfo != null)
                    LARTable = LARMapInfo.LARInfo.Database;

                string filedvalue = string.Empty;

                Application.DoEvents(); // Update Screen (e.g. clear previous selections while getting new data)
                
                {
                    if (cmbAnalysisField.SelectedIndex >= 0)
                        filedvalue = ((TimeScaleFieldData)cmbAnalysisField.SelectedItem).FIELDNAME;

                    // No table is built without a selected field, a non-zero year and a positive
                    // quarter.
                    if (filedvalue != string.Empty && year != 0 && quarter > 0)
                    {
                        // AND binds tighter than OR, so this reads Year < y OR (MonthNum <= 3q AND
                        // Year = y). For Q2 2019 that is every earlier year plus January to June
                        // 2019, a running total up to the quarter end.
                        DataRow[] timeScaleLarDataByQuaterrows = (this._timeScaleLARData).Select("Year" + "<" + year.ToString() + " OR " + " " + "MonthNum" + "<= " + (quarter * 3).ToString() + " " + " AND " + "Year" + "= " + year.ToString() + "");

                        //Instantiate the data table and add the selected rows
                        DataTable timeScaleLarData = new DataTable();
                        timeScaleLarData = this._timeScaleLARData.Clone();
                        foreach (DataRow dr in timeScaleLarDataByQuaterrows)
                        {
                            timeScaleLarData.ImportRow(dr);
                        }
                        if (timeScaleLarData != null)
                        {
                            if (timeScaleLarData.Rows.Count > 0)
                            {
                                // Export reuses the prebuilt table with the same name. Otherwise a
                                // new table is built and appended to the list.
                                if (export)
                                {
                                    foreach (Table table in _timeScaleTables)
                                    {
                                        if (table.Alias == "TimeScale" + quarter.ToString() + "_" + year.ToString())
                                        {
                                            MapTimeScaleData(table, export);
                                            break;
                                        }
                                    }
                                }
                                else
                                   MapTimeScaleData(timeScaleLarData, "TimeScale" + quarter.ToString() + "_" + year.ToString(), export);
                                    
                            }
                            else
                            {
                                timeScaleLarData = null;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return _timeScaleLARData;
        }
        #region Time Scale Maps
        // Mapping Time Scale Data as a Layer
        internal void MapTimeScaleData(Table featureLayer, bool PrintExport)
        {
            MIConnection connection = null;
            MICommand command = null;
            try
            {
                // Displays a prebuilt table as the single custom layer. A missing layer is created
                // with the symbol override. An existing layer is removed and recreated over the
                // new table with the same name, keeping its override modifier. In both cases the
                // layer goes to the top and its label source is replaced.
                Table customMemTabel = null;
                string selectedLARFile = MapControl.GetCurrentLARFileName();
                string LARFileName = AddCustomCoordinateFile.RemoveSpecialCharacters(selectedLARFile.TrimEnd());
                string customCALayerName = "CustCoordLayer_" + LARFileName;
                var existingloc = ThemeManager.Instance.MapControl.Map.Map.Layers[customCALayerName] as FeatureLayer;
                if (existingloc == null)
                {
                    // When no layer exists yet, the label source uses a fresh memory table named
                    // after the layer. Otherwise the labels read the given table.
                    customMemTabel = CustomLabelHelper.Instance.MapInfoTableInfoMemTable(customCALayerName, selectedLARFile, false);
                }
                else
                {
                    customMemTabel = featureLayer;
                }

                CompositeStyle compStyle = null;
                FeatureOverrideStyleModifier featureLayerStyleModifier = null;
                if (existingloc == null)
                {
                    existingloc = new FeatureLayer(featureLayer, selectedLARFile, customCALayerName);
                    // Index 0 draws this layer above all the others.
                    ThemeManager.Instance.MapControl.Map.Map.Layers.Insert(0, existingloc);
                    // Only the point part of the composite style is set, so only the point symbol
                    // is overridden.
                    compStyle = new CompositeStyle(null, null, null, _currentSymbolStyle);
                    featureLayerStyleModifier = new MapInfo.Mapping.FeatureOverrideStyleModifier(existingloc.Alias, compStyle);
                    existingloc.VolatilityHint = MapInfo.Mapping.LayerVolatilityHint.Low;
                    existingloc.Modifiers.Clear();
                    if (featureLayerStyleModifier != null)
                    {
                        existingloc.Modifiers.Append(featureLayerStyleModifier);
                    }
                }
                else
                {
                    if (existingloc.Modifiers.Count > 0)
                    {
                        // The modifier is kept only if it is a FeatureOverrideStyleModifier, so
                        // the recreated layer keeps the same symbol.
                        var modifier = existingloc.Modifiers[0] as FeatureStyleModifier;
                        if (modifier != null)
                        {
                            featureLayerStyleModifier = modifier as FeatureOverrideStyleModifier;
                        }
                    }
                    // The layer is rebuilt rather than retargeted: the old layer is removed and a
                    // new one with the same name is inserted over the new table.
                    ThemeManager.Instance.MapControl.Map.Map.Layers.Remove(existingloc as FeatureLayer);
                    existingloc = new FeatureLayer(featureLayer, selectedLARFile, customCALayerName);
                    ThemeManager.Instance.MapControl.Map.Map.Layers.Insert(0, existingloc);
                }
                Application.DoEvents();
                existingloc.VolatilityHint = MapInfo.Mapping.LayerVolatilityHint.Low;
                // The modifiers are cleared and the captured modifier is appended, so the layer
                // carries at most that one style override.
                existingloc.Modifiers.Clear();
                if (featureLayerStyleModifier != null)
                {
                    existingloc.Modifiers.Append(featureLayerStyleModifier);
                }

                if (existingloc != null)
                {
                    // The view is reset only while the panel is not yet marked open. It fits to
                    // the "cbank2" layer if present, otherwise to the licensed area's center and
                    // zoom.
                    if (ThemeManager.Instance.MapControl.isPMMTimeScalePanelOpened == false)
                    {
                        if (ThemeManager.Instance.MapControl.Map.Map.Layers["cbank2"] == null)
                        {
                            ThemeManager.Instance.MapControl.Map.Map.SetView(ThemeManager.Instance.MapControl.licensedMapAreaCenter, ThemeManager.Instance.MapControl.Map.Map.GetDisplayCoordSys(), ThemeManager.Instance.MapControl.licensedMapAreaZoom);
                        }
                        else
                        {
                            ThemeManager.Instance.MapControl.Map.Map.SetView((FeatureLayer)ThemeManager.Instance.MapControl.Map.Map.Layers["cbank2"]);
                        }
                    }

                    existingloc.Enabled = true;
                    // Low volatility is set during setup and Medium once the layer is enabled.
                    existingloc.VolatilityHint = MapInfo.Mapping.LayerVolatilityHint.Medium;
                }
                // In each label layer named "Labels", any earlier source with the same alias is
                // removed. The new source is placed first with its default visibility constraint
                // disabled.
                var labels = ThemeManager.Instance.MapControl.Map.Map.Layers.GetMapLayerEnumerator(new MapInfo.Mapping.FilterByLayerType(MapInfo.Mapping.LayerType.LabelLayer));
                foreach (LabelLayer activeLayer in labels)
                {
                    if (activeLayer != null && activeLayer.Name == "Labels")
                    {
                        MapInfo.Mapping.LabelSource l = new MapInfo.Mapping.LabelSource(customMemTabel, customCALayerName, customCALayerName);

                        foreach (MapInfo.Mapping.LabelSource ld in activeLayer.Sources)
                        {
                            if (ld.Alias == l.Alias)
                            {
                                activeLayer.Sources.Remove(ld);
                                // Breaking right after Remove avoids continuing to enumerate a
                                // collection that has just changed.
                                break;
                            }
                        }

                        ((MapInfo.Mapping.IVisibilityConstraint)l.DefaultLabelProperties.Visibility).Enabled = false;
                        activeLayer.Sources.Insert(0, l);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                if (connection != null)
                    if (command != null)
                        if (connection.State == ConnectionState.Open)
                        {
                            connection.Close();
                            command.Dispose();
                        }
            }
        }
        internal void MapTimeScaleData(DataTable timeScaleLARData, string newLayerName, bool printExport)
        {
            MIConnection connection = null;
            MICommand command = null;
            Table customMemTabel = null;
            try
            {
                // Remove Rows having 0 as Lat/Long
                DataRow[] rows = timeScaleLARData.Select("Latitude<>0.0 AND longitude<>0.0");
                DataTable t = new DataTable();
                t = timeScaleLARData.Clone();
                foreach (DataRow dr in rows)
                {
                    t.ImportRow(dr);
                }
                timeScaleLARData = t;

                connection = new MIConnection();
                command = connection.CreateCommand();
                // Creates the memory table named newLayerName that receives the points. It is
                // added to the list only after the insert succeeds.
                customMemTabel = CustomLabelHelper.Instance.MapInfoTableInfoMemTable(newLayerName, newLayerName, false);
                // The ADO.NET wrapper always uses the alias "adoDataTable". Any earlier table with
                // that alias is closed before reopening, so only one is open at a time.
                Session.Current.Catalog.CloseTable("adoDataTable");
                var tabInfo = new TableInfoAdoNet("adoDataTable");
                tabInfo.ReadOnly = false;
                tabInfo.DataTable = timeScaleLARData;
                Session.Current.Catalog.OpenTable(tabInfo);

                if (connection.State != ConnectionState.Open)
                {
                    connection.Open();
                }
                Application.DoEvents();
                // Builds one point per row with Name taken from Applnumb. MI_Point takes longitude
                // as x and latitude as y, in the map's display coordinate system as text, or an
                // empty string if that is null.
                command.CommandText = "insert into  " + newLayerName + "(Name,Obj)   SELECT " + tabInfo.Alias + ".Applnumb Name,MI_Point (" + tabInfo.Alias + ".LONGITUDE," + tabInfo.Alias
                    + ".LATITUDE,'" + (ThemeManager.Instance.MapControl.Map.Map.GetDisplayCoordSys())?.ToString() + "') Obj "
                    + "FROM " + tabInfo.Alias;
                {
                    command.ExecuteNonQuery();
                    // If the insert throws, the catch skips this Add, so that period gets no
                    // table.
                    _timeScaleTables.Add(customMemTabel);

                    Session.Current.Catalog.CloseTable(tabInfo.Alias);
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // The connection is closed and the command disposed only when both exist and the
                // connection is still open.
                if (connection != null)
                    if (command != null)
                        if (connection.State == ConnectionState.Open)
                        {
                            connection.Close();
                            command.Dispose();
                        }
            }
        }
        private void macTrackBar2_MouseUp(object sender, MouseEventArgs e)
        {
            try
            {
                bool isNoDataAvailableMessage = false;
                // Without years, the message is shown and no redraw happens, but the legend is
                // still reloaded.
                if (_yearsAvailable == false)
                {
                    ShowNoDataAvailableMessage();
                    isNoDataAvailableMessage = true;
                }

                if (macTrackBar2.SlidebarStyle == SlidebarStyle.SingleYear)  //Smaller bar - Months 
                {
                    // Keeps a month slider inside 1 to Maximum - 1. For example, with Maximum 6, a
                    // release at 0 becomes 1 and a release at 6 becomes 5.
                    if (macTrackBar2.Value == 0)
                    {
                        macTrackBar2.Value = 1;
                    }

                    if (macTrackBar2.Value == macTrackBar2.Maximum)
                    {
                        macTrackBar2.Value = macTrackBar2.Maximum - 1;
                    }
                }

                if (macTrackBar2.Value >= 0 && !isNoDataAvailableMessage)
                {
                    DisableEnableControls(false);
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor; 
                    if (macTrackBar2.SlidebarStyle == SlidebarStyle.SingleYear)  //Smaller bar - Months 
                    {
                        ThemeManager.Instance.MapControl.ShowProgressBar();
                        ThemeManager.Instance.MapControl.SetProgressBarValue(10);

                        bool isNoDataAvailable = false;
                        // Month tables are read at Value - 1 to match the one-based month
                        // positions.
                        if (TotalRecordsInTable(_timeScaleTables[macTrackBar2.Value - 1].Alias) > 0)

                        {
                        MapTimeScaleData(_timeScaleTables[macTrackBar2.Value - 1], false);
                        }
                        else
                        { isNoDataAvailable = true; }

                        ThemeManager.Instance.MapControl.SetProgressBarValue(70);

                        // Records the month at row Value - 1 together with the single year for the
                        // map control.
                        ThemeManager.Instance.MapControl.selectedTimeScale = TagValueForSelectedTimeScaleMap(Convert.ToInt16(macTrackBar2.TrackLineValue.Rows[macTrackBar2.Value - 1]["ActionMonth"]), DateTimeFormatInfo.InvariantInfo.GetMonthName(Convert.ToInt16(macTrackBar2.TrackLineValue.Rows[macTrackBar2.Value - 1]["ActionMonth"])), 0, string.Empty, _singleYearValue, true);

                        ThemeManager.Instance.MapControl.SetProgressBarValue(100);
                        ThemeManager.Instance.MapControl.HideProgressBar();
                        if (isNoDataAvailable)
                        {
                            ShowNoDataAvailableMessage();
                        }
                    }
                    else if (macTrackBar2.SlidebarStyle == SlidebarStyle.MultiYear) //Bigger bar - Qtr over Mu;tiple Years 
                    {
                        // Row Value gives the year shown on the slider and the quarter label. The
                        // label is converted back to 1 to 4, with unknown labels treated as Q1.
                        macTrackBar2.SlideYear = Convert.ToInt32(macTrackBar2.TrackLineValue.Rows[macTrackBar2.Value]["ActionYear"].ToString());
                        string quarter = macTrackBar2.TrackLineValue.Rows[macTrackBar2.Value]["ActionQuarter"].ToString();
                        int quarterId = 0;
                        if (quarter == "Q1")
                            quarterId = 1;
                        else if (quarter == "Q2")
                            quarterId = 2;
                        else if (quarter == "Q3")
                            quarterId = 3;
                        else if (quarter == "Q4")
                            quarterId = 4;
                        else
                            quarterId = 1;
                        
                        ThemeManager.Instance.MapControl.ShowProgressBar();
                        ThemeManager.Instance.MapControl.SetProgressBarValue(10);

                        bool isNoDataAvailable = false;
                        // A null table removes the custom layer and shows the message.
                        if (_timeScaleTables[macTrackBar2.Value] != null)
                        {

                        ThemeManager.Instance.MapControl.SetProgressBarValue(70);

                        if (TotalRecordsInTable(_timeScaleTables[macTrackBar2.Value].Alias) > 0)

                        {
                        MapTimeScaleData(_timeScaleTables[macTrackBar2.Value], false);
                        }
                        else
                        { isNoDataAvailable = true; }

                        ThemeManager.Instance.MapControl.SetProgressBarValue(80);

                        ThemeManager.Instance.MapControl.selectedTimeScale = TagValueForSelectedTimeScaleMap(0, string.Empty, quarterId, quarterId == 4 ? "Q4" : quarterId == 3 ? "Q3" : quarterId == 2 ? "Q2" : "Q1", macTrackBar2.SlideYear, false);
                        }
                        else
                        {
                            string LARFileName = AddCustomCoordinateFile.RemoveSpecialCharacters(MapControl.GetCurrentLARFileName().TrimEnd());
                            string customCALayerName = "CustCoordLayer_" + LARFileName;
                            var IsAvailableLayer = ThemeManager.Instance.MapControl.Map.Map.Layers[customCALayerName] as FeatureLayer;
                            if (IsAvailableLayer != null)
                            { ThemeManager.Instance.MapControl.Map.Map.Layers.Remove(IsAvailableLayer); }
                            ShowNoDataAvailableMessage();
                        }
                        ThemeManager.Instance.MapControl.SetProgressBarValue(100);
                        ThemeManager.Instance.MapControl.HideProgressBar();
                        if (isNoDataAvailable)
                        {
                            ShowNoDataAvailableMessage();
                        }
                    }
                }

                // The legend is reloaded after every release, whether or not the map was redrawn.
                ThemeManager.Instance.MapControl.LoadLegend();
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // Re-enables the controls and restores the cursor even after a handled exception.
                DisableEnableControls(true);
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            }
        }

        #endregion

        public MapInfo.Data.TableInfoNative CreateInfoNativeTable(String tableAlias, String tableName, MapInfo.Data.Columns columns)
        {
            // Returns a description only; the caller must open it to create the table. Temporary
            // marks it as not saved to disk. Each column is cloned so the new table does not share
            // Column objects with the source collection.
            MapInfo.Data.TableInfoNative tabInfo = new TableInfoNative(tableAlias);
            tabInfo.Temporary = true;
            tabInfo.Description = tableName;
            foreach (MapInfo.Data.Column c in columns)
            {
                tabInfo.Columns.Add(c.Clone());
            }
            return tabInfo;
        }

        //Creates Custom Map Clicked Data
        public TimeScaleSelectedMaps TagValueForSelectedTimeScaleMap(int month, string monthName, int quarter, string quarterName, int year, bool isSingleYear)
        {
            // Single-year callers fill month, month name and year, with quarter 0 and an empty
            // quarter name. Multi-year callers do the reverse, with month 0.
            TimeScaleSelectedMaps objTimeScale = new TimeScaleSelectedMaps()
            {
                Month = month,
                MonthName = monthName,
                QuarterName = quarterName,
                Quarter = quarter,
                Year = year,
                IsSingleYear = isSingleYear
            };

            return objTimeScale;
        }

        /// <summary>
        /// Disabling the user control also disables its child controls. The track bar is set
        /// explicitly as well.
        /// </summary>
        public void DisableEnableControls(bool enable)
        {
            this.Enabled = enable;
            macTrackBar2.Enabled = enable;
        }
        
    }
}
