/*
 * Draws a circle of the typed radius around each branch point in the selected custom coordinate
 * layers, labels each circle with figures about nearby LMI census tracts, and feeds a branch
 * location report. DrawCircle buffers every enabled branch layer into the in-memory
 * "BranchLocationMapRadius" table and copies the same branch rows into a "CoordinateTemp" staging
 * table, so row i of each result set describes the same branch. GetLMITract then walks those rows
 * in step, searching the census layer within the radius and joining the hits to tract data from
 * the database. The selected files live in the static
 * Custom_coordinate_Branch.SelectedbranchFileList, which the constructor sets and
 * SetSelectedBranchFile turns into the "Current:" label. Results land in the map control's
 * BranchLocations, FileNameList and Radius, which the report link later sends out in an event.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;

using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Mapping;
using MapInfo.Styles;
using MapInfo.Geometry;

using LANVARIO.Map.Entities;
using LANVARIO.Map.Events;
using LANVARIO.Map.Manager;

using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;

namespace LANVARIO.Map.Controls
{
    public partial class PMMBranchLocationMap : UserControl
    {
        /// <summary>
        /// Single tooltip shared for the whole control; SetCurrentBranchFile points it at the
        /// current-file label so the full, untruncated file list can be read there.
        /// </summary>
        private ToolTip toolTip = new ToolTip();

        /// <summary>
        /// Dialog instance shared by file selection, clear, restore and the label code. Several
        /// methods replace it with a fresh instance, and SetCurrentBranchFile reads whichever
        /// instance is current, so its CurrentbranchFileName is the text the label shows.
        /// </summary>
        Custom_coordinate_Branch _customCoordinateBranch;

        /// <summary>
        /// Recreated from the map on every DrawCircle run.
        /// </summary>
        LANVARIO.Map.Manager.LayerManager _layerManager;
        /// <summary>
        /// Built once in the constructor; btnClearAll_Click uses it to read a branch layer's style
        /// and label source before that layer is removed from the map.
        /// </summary>
        LANVARIO.Map.Manager.LayerManager _lyrManager;

        TabFileManager _tabFileManager;

        /// <summary>
        /// The dictionary passed in becomes the static selection shared with every
        /// Custom_coordinate_Branch instance, so it has to be set before SetSelectedBranchFile
        /// reads it at the end of the constructor. The subscription to the map control's branch
        /// location refresh keeps the "Current:" label in step later on, and the theme manager's
        /// custom coordinate helper is created only when none exists yet.
        /// </summary>
        public PMMBranchLocationMap(Dictionary<string, LayerVisiblePrefrence> BranchFile)
        {
            InitializeComponent();

            _tabFileManager = new TabFileManager(ThemeManager.Instance.MapControl);
            _lyrManager = new LANVARIO.Map.Manager.LayerManager(ThemeManager.Instance.MapControl.Map.Map);
            Custom_coordinate_Branch.SelectedbranchFileList = BranchFile;

            ThemeManager.Instance.MapControl.RefreshPMMBranchLocation += new RefreshedPMMBranchLocationHandler(MapControl_RefreshPMMBranchLocation);

            if (ThemeManager.Instance.custCoord == null)
            {
                ThemeManager.Instance.custCoord = new CustomCoordinate(ThemeManager.Instance.MapControl);
            }
            SetSelectedBranchFile();
        }

        /// <summary>
        /// Rebuilds the label from the shared static selection each time the map control raises its
        /// branch location refresh.
        /// </summary>
        void MapControl_RefreshPMMBranchLocation(object sender, RefreshedPMMBranchLocationEventArgs e)
        {
            SetSelectedBranchFile();
        }

        /// <summary>
        /// Raw text of the radius box with no parsing or checks; DrawCircle does the validation and
        /// the culture-based conversion.
        /// </summary>
        public string CircleRadius
        {
            get
            {
                return txtMiles.Text;
            }
            set
            {
                txtMiles.Text = value;
            }
        }

        /// <summary>
        /// Runs when the control loads, after the constructor, so any radius set through
        /// CircleRadius before then is replaced by the map control's stored default. The report
        /// link starts disabled and only stays enabled after a draw that runs to the end.
        /// </summary>
        private void PMMBranchLocationMap_Load(object sender, EventArgs e)
        {
            txtMiles.Text = ThemeManager.Instance.MapControl.DefaultBranchLocationMappingRadiusInMiles.ToString();
            lnkGenerateBranchReport.Enabled = false;
        }

        /// <summary>
        /// Passing null makes DrawCircle build the circle style from the default line settings.
        /// </summary>
        private void btnDrawCircles_Click(object sender, EventArgs e)
        {
            DrawCircle(null);
        }

        /// <summary>
        /// The label is only rebuilt when the dialog returns OK; on cancel the shown file list
        /// stays as it was, although the field now holds the new dialog instance.
        /// </summary>
        private void lnkSelectBranchFile_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            _customCoordinateBranch = new Custom_coordinate_Branch();

            if (_customCoordinateBranch != null)
            {
                _customCoordinateBranch.PopulateCoordinateFile();
            }
            if (DialogResult.OK == _customCoordinateBranch.ShowDialog())
            {
                SetCurrentBranchFile();
            }
        }

        /// <summary>
        /// Filters typed keys so the radius box holds digits with at most one decimal separator and
        /// at most two decimals; setting Handled to true drops the key.
        /// </summary>
        private void txtMiles_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Separator comes from the current culture, so in a comma culture the box expects
            // "12,5" rather than "12.5"; the containment check below looks only at its first
            // character.
            string numberSymbol = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator;
            string eKey = e.KeyChar.ToString();
            char[] amntArr = txtMiles.Text.ToCharArray();

            // Once the text holds the decimal separator, only digits and control keys pass, so a
            // second separator is blocked.
            if (amntArr.Contains(numberSymbol[0]))
            {
                if (!char.IsControl(e.KeyChar) && !(char.IsDigit(e.KeyChar)))
                {
                    e.Handled = true;
                }

            }
            else if (!(char.IsControl(e.KeyChar)) && !(char.IsDigit(e.KeyChar)) && !eKey.Equals(numberSymbol))
            {
                // With no separator in the text yet, digits, control keys and the separator itself
                // pass this first check.
                e.Handled = true;
            }

            // A digit is blocked once the text has the separator followed by two digits, which caps
            // input at two decimals, for example "12.34".
            if (char.IsDigit(e.KeyChar))
            {
                if (txtMiles.Text.IndexOf(numberSymbol) > -1 &&
                    txtMiles.Text.Substring(txtMiles.Text.IndexOf(numberSymbol)).Length >= 3)
                {
                    e.Handled = true;
                    return;
                }
            }
            else
            {
                // Handled is only ever set to true, so a key blocked above stays blocked.
                if (!eKey.Equals(numberSymbol) && !(object.Equals(eKey, "\b")))
                {
                    // Among non-digits only the separator and backspace get through here, so other
                    // control characters such as Enter are dropped as well.
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Removes the circle layer, then for each selected file whose branch layer is on the map
        /// and enabled, removes that layer and its label source and asks the theme manager to
        /// restore the file with the layer's point style.
        /// </summary>
        private void btnClearAll_Click(object sender, EventArgs e)
        {
            try
            {
                var fileName = string.Empty;
                // The circle layer's presence decides whether anything is cleared; without it only
                // a warning appears, even when branch layers are on the map.
                FeatureLayer lyrBranchLocationMapRadius = ThemeManager.Instance.MapControl.Map.Map.Layers["BranchLocationMapRadius"] as FeatureLayer;

                if (lyrBranchLocationMapRadius != null)
                {
                    if (MessageBox.Show("Are you sure you would like to remove all circles on the map?", "Warning", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.OK)
                    {
                        // The layer is taken off the map first and its table closed afterwards.
                        ThemeManager.Instance.MapControl.Map.Map.Layers.Remove(lyrBranchLocationMapRadius);
                        lyrBranchLocationMapRadius.Table.Close();

                        foreach (var branchFile in Custom_coordinate_Branch.SelectedbranchFileList)
                        {
                            // Same naming rule as DrawCircle: trailing spaces trimmed, the key
                            // passed through RemoveSpecialCharacters, then "CustCoordLayer_" put
                            // in front. Both places must keep building the same name or the layer
                            // lookup finds nothing.
                            string newFile = AddCustomCoordinateFile.RemoveSpecialCharacters(branchFile.Key.TrimEnd()); 
                            fileName = "CustCoordLayer_" + newFile;
                            var lyrBranchLocation = ThemeManager.Instance.MapControl.Map.Map.Layers[fileName] as FeatureLayer;

                            if (lyrBranchLocation != null)
                            {
                                // The style is read while the layer is still on the map, because
                                // its point part is handed to the restore call after removal.
                                var objStyle = _lyrManager.GetLayerStyle(lyrBranchLocation);
                                BasePointStyle mybasePointStyle = null;

                                // A composite style contributes only its symbol part; the other
                                // three kinds are point styles in their own right and are used as
                                // they are.
                                if (objStyle is SimpleVectorPointStyle || objStyle is FontPointStyle || objStyle is BitmapPointStyle || objStyle is CompositeStyle)
                                {
                                    if (objStyle is SimpleVectorPointStyle)
                                        mybasePointStyle = (SimpleVectorPointStyle)objStyle;
                                    else if (objStyle is FontPointStyle)
                                        mybasePointStyle = (FontPointStyle)objStyle;
                                    else if (objStyle is BitmapPointStyle)
                                        mybasePointStyle = (BitmapPointStyle)objStyle;
                                    else if (objStyle is CompositeStyle)
                                        mybasePointStyle = ((CompositeStyle)objStyle).SymbolStyle;
                                }
                                // Disabled branch layers stay on the map untouched and are not
                                // restored.
                                if (lyrBranchLocation != null && (lyrBranchLocation.Enabled))
                                {
                                    ThemeManager.Instance.MapControl.Map.Map.Layers.Remove(lyrBranchLocation);

                                    // Label layers named "Labels" lose this branch layer's label
                                    // source.
                                    foreach (LabelLayer lblLyr in ThemeManager.Instance.MapControl.Map.Map.Layers.GetMapLayerEnumerator(new FilterByLayerType(LayerType.Label)))
                                    {
                                        if (lblLyr != null)
                                            if (lblLyr.Name == "Labels")
                                            {
                                                LabelSource lblSource = _lyrManager.GetLabelSource(lyrBranchLocation);
                                                if (lblSource != null)
                                                {
                                                    lblSource.DefaultLabelProperties.Visibility.Enabled = false;
                                                    lblLyr.Sources.Remove(lblSource);
                                                }
                                            }
                                    }

                                    // A freshly populated dialog replaces the shared instance
                                    // before each restore call.
                                    _customCoordinateBranch = new LANVARIO.Map.Controls.Custom_coordinate_Branch();

                                    if (_customCoordinateBranch != null)
                                    {
                                        _customCoordinateBranch.PopulateCoordinateFile();
                                    }

                                    // The restore receives the file key, not the layer name,
                                    // together with the saved point style in its major style
                                    // string form.
                                    ThemeManager.Instance.RestoreCustomCoordinateFile(branchFile.Key, mybasePointStyle.ToString(StyleStringType.Major), false);
                                    
                                }
                            }
                        }

                        // Legend reload and disabling the report link happen once, after every
                        // file is handled; the link stays off until the next draw that runs to the
                        // end.
                        ThemeManager.Instance.MapControl.LoadLegend();
                        lnkGenerateBranchReport.Enabled = false;
                    }
                }
                else
                {
                    // Shown when no circle layer exists on the map.
                    MessageBox.Show("Need to create circles first to clear", "Warning");
                }
            }
            catch (Exception ex)
            {
                // Any exception, from layer removal, table closing or the restore, goes to the
                // Enterprise Library policy named "ExceptionPolicy" instead of reaching the
                // caller.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Raises the map control's branch location report with the BranchLocations list from the
        /// last draw plus the file list and radius text.
        /// </summary>
        private void lnkGenerateBranchReport_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                BranchLocationReportEventArgs ev = new BranchLocationReportEventArgs();
                ev.BranchLocationReport = ThemeManager.Instance.MapControl.BranchLocations;

                // With no selected files, the file list and radius are blanked so the report
                // carries none; BranchLocations itself is passed as it stands.
                if (Custom_coordinate_Branch.SelectedbranchFileList.Count == 0)
                {
                    ThemeManager.Instance.MapControl.FileNameList = string.Empty;
                    ThemeManager.Instance.MapControl.Radius = string.Empty;
                }

                // DrawCircle appends a comma after each entry, so exactly one trailing comma is
                // cut off here; for example "A,B," becomes "A,B". A second click finds no trailing
                // comma and leaves the text alone.
                if (ThemeManager.Instance.MapControl.FileNameList.EndsWith(","))
                {
                    StringBuilder sb = new StringBuilder();
                    sb.Append(ThemeManager.Instance.MapControl.FileNameList);
                    sb.Remove(sb.Length - 1, 1);
                    ThemeManager.Instance.MapControl.FileNameList = sb.ToString();
                }

                ev.FileNameList = ThemeManager.Instance.MapControl.FileNameList;
                ev.Radius = ThemeManager.Instance.MapControl.Radius;
                // The map control raises the event to its own handlers; this control does nothing
                // more with the report.
                ThemeManager.Instance.MapControl.OnBranchLocationReport(ev);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Reloads the coordinate file dialog, applies its layer show and hide settings, then
        /// rebuilds the label from the static selection, in that order.
        /// </summary>
        public void RestoreSelectedLayers()
        {

            _customCoordinateBranch = new Custom_coordinate_Branch();
            if (_customCoordinateBranch != null)
            {
                _customCoordinateBranch.PopulateCoordinateFile();
                _customCoordinateBranch.ShowHideSelectedLayers();
                SetSelectedBranchFile();
            }
        }



        /// <summary>
        /// Method
        /// To set Current Branch File Name 
        /// </summary>
        private void SetCurrentBranchFile()
        {
            try
            {
                // Trace line with the reflected type and method name on entry, the same pattern
                // DrawCircle and GetLMITract use.
                Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodInfo.GetCurrentMethod().ReflectedType, System.Reflection.MethodInfo.GetCurrentMethod()));

                // Nothing changes while no dialog instance exists; the constructor always creates
                // one through SetSelectedBranchFile before this runs.
                if (_customCoordinateBranch != null)
                {
                    if (!string.IsNullOrEmpty(_customCoordinateBranch.CurrentbranchFileName))
                    {
                        lblCurrentBranchFile.Text = _customCoordinateBranch.CurrentbranchFileName;
                        // Names over 25 characters are cut to 20 and get "..." appended below;
                        // names of 25 or fewer show whole. A 30-character list therefore reads
                        // "Current: " plus its first 20 characters plus "...", while a
                        // 23-character list shows in full.
                        lblCurrentBranchFile.Text = "Current: " + _customCoordinateBranch.CurrentbranchFileName.Substring(0, _customCoordinateBranch.CurrentbranchFileName.Length > 25 ? 20 : _customCoordinateBranch.CurrentbranchFileName.Length);
                    }
                    else
                    {
                        lblCurrentBranchFile.Text = "Current: None";
                        // A null name is turned into an empty string here, which keeps the Length
                        // check below from failing.
                        _customCoordinateBranch.CurrentbranchFileName = string.Empty;
                    }

                    if (_customCoordinateBranch.CurrentbranchFileName.Length > 25)
                    {
                        lblCurrentBranchFile.Text += "...";
                    }

                    // The tooltip shows even when the control is not the active window.
                    this.toolTip.ShowAlways = true;
                    this.toolTip.ToolTipIcon = ToolTipIcon.Info;

                    if (!string.IsNullOrEmpty(_customCoordinateBranch.CurrentbranchFileName))
                    {
                        // Tooltip holds the full list, passed through the map control's
                        // SplitToolTip.
                        this.toolTip.SetToolTip(lblCurrentBranchFile, ThemeManager.Instance.MapControl.SplitToolTip(_customCoordinateBranch.CurrentbranchFileName));
                    } 
                    else 
                    {
                        this.toolTip.SetToolTip(lblCurrentBranchFile, string.Empty);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Method
        /// To set Selected Branch File Name and Update LayerVisiblePreference
        /// </summary>
        public void SetSelectedBranchFile()
        {
            // Joins the keys of every selected file with commas into the dialog's
            // CurrentbranchFileName and then refreshes the label. Keys "North" and "South" give
            // "North,South," which is trimmed to "North,South"; an empty selection leaves an empty
            // name and the label reads "Current: None".
            var fileName = string.Empty;

            // The name is reset on both paths so keys from an earlier selection never carry over.
            if (_customCoordinateBranch == null)
            {
                _customCoordinateBranch = new Custom_coordinate_Branch();
                _customCoordinateBranch.CurrentbranchFileName = string.Empty;
            }
            else
            {
                _customCoordinateBranch.CurrentbranchFileName = string.Empty;
            }
            foreach (var branchFile in Custom_coordinate_Branch.SelectedbranchFileList)
            {
                _customCoordinateBranch.CurrentbranchFileName = _customCoordinateBranch.CurrentbranchFileName + branchFile.Key + ",";
            }

            if (!string.IsNullOrEmpty(_customCoordinateBranch.CurrentbranchFileName))
            {
                if (_customCoordinateBranch.CurrentbranchFileName.EndsWith(","))
                {
                    StringBuilder sb = new StringBuilder();
                    sb.Append(_customCoordinateBranch.CurrentbranchFileName);
                    sb.Remove(sb.Length - 1, 1);
                    _customCoordinateBranch.CurrentbranchFileName = sb.ToString();
                }
            }

            // Label and tooltip are rebuilt from the joined name just set.
            SetCurrentBranchFile();
        }
        
        /// <summary>
        /// Method
        /// Draws the radius circles around the selected branch locations.
        /// </summary>
        public void DrawCircle(CompositeStyle circleStyle)
        {
            // Trace line with type and method name on entry.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodInfo.GetCurrentMethod().ReflectedType, System.Reflection.MethodInfo.GetCurrentMethod()));
            // Wait cursor, map wait and disabled controls cover the whole run; the finally block
            // undoes them even after the early returns below.
            Cursor.Current = Cursors.WaitCursor;
            bool IsExecuted = false;
            ThemeManager.Instance.MapControl.WaitForResponse();
            SetEnableORDisable(false);
            int count = 0;
            try
            {
                string layerLabelCustomFileName = String.Empty;
                // The file layer name of each branch row of the merged branch table, in row order.
                List<string> branchFileNames = new List<string>();
                // The report list is replaced before any check, so a run that stops early leaves
                // it empty instead of holding the previous results.
                ThemeManager.Instance.MapControl.BranchLocations = new List<LANVARIO.Map.Entities.BranchLocation>();

                // No selected files: warning and return, with the finally block re-enabling the
                // controls.
                if (Custom_coordinate_Branch.SelectedbranchFileList.Count == 0)
                {
                    MessageBox.Show("Please Select Custom Coordinate Layer!", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;

                }

                // A lone "." is rejected on its own since it would not convert; other text is
                // converted with the current culture, and an empty box or a zero value stops the
                // run with the same message.
                if (txtMiles.Text != ".")
                {
                    if (string.IsNullOrEmpty(txtMiles.Text) || System.Convert.ToDouble(txtMiles.Text) == 0.0)
                    {
                        MessageBox.Show("Please enter the radius value\nThe value entered should be whole number and whole number with decimal places (up to two digits ) !", "Numbers Only");
                        return;
                    }
                    // The progress bar appears only once the radius has passed the checks above.
                    ThemeManager.Instance.MapControl.ShowProgressBar();
                }
                else
                {
                    MessageBox.Show("Please enter the radius value\nThe value entered should be whole number and whole number with decimal places (up to two digits ) !", "Numbers Only");
                    return;
                }

                _layerManager = new LANVARIO.Map.Manager.LayerManager(ThemeManager.Instance.MapControl.Map.Map);
                FeatureLayer flBranchLocationMap = null;
                IResultSetFeatureCollection rfcBufferFeatureCollection = null;
                IResultSetFeatureCollection rfcBranchFeatureCollection = null;
                int iLayerIndex = 0;

                // The circle layer is inserted right after the "cbank2" layer in the collection,
                // or after "Town" when "cbank2" is not loaded.
                FeatureLayer townLyr = ThemeManager.Instance.MapControl.Map.Map.Layers["cbank2"] as FeatureLayer;

                if (townLyr == null)
                {
                    townLyr = ThemeManager.Instance.MapControl.Map.Map.Layers["Town"] as FeatureLayer;
                }

                iLayerIndex = ThemeManager.Instance.MapControl.Map.Map.Layers.IndexOf(townLyr);

                if (circleStyle == null) 
                {
                    // The LineColor setting holds comma-separated red, green and blue parts;
                    // "255,0,0" gives pure red. Only the first three parts are read.
                    string[] lineColor = ThemeManager.Instance.DefaultBranchLocationMapSettings.LineColor.Split(new char[] { ',' });
                    Color circleColor = Color.FromArgb(System.Convert.ToInt32(lineColor[0]), System.Convert.ToInt32(lineColor[1]), System.Convert.ToInt32(lineColor[2]));
                    circleStyle = getCircleStyle(circleColor);
                }
                ///Added an If check around columns width/height in English units to prevent app crash when selecting PMMBranchLocation Mode.
                ///Error was throwing null pointer exception.
                if (!string.IsNullOrEmpty(txtMiles.Text))
                {
                    Double myVal;
                    // Parsed with the current culture, matching the earlier check.
                    myVal = Double.Parse(txtMiles.Text);

                    //Buffer Layer
                    Table bufferTable = null;
                    Table newNativeTable = null; 
                    // Staging table for the branch rows copied from every enabled file;
                    // GetLMITract reads its features in row order.
                    newNativeTable = CustomLabelHelper.Instance.MapInfoTableInfoMemTable("CoordinateTemp", "CoordinateTemp", false);
                   // The buffer table is emptied or recreated, so circles from an earlier run are
                   // dropped.
                   bufferTable = CreateBranchBufferCircleTable("BranchLocationMapRadius");
                    // The accepted radius becomes the new default that the Load handler shows next
                    // time.
                    ThemeManager.Instance.MapControl.DefaultBranchLocationMappingRadiusInMiles = double.Parse(txtMiles.Text);
                    flBranchLocationMap = (FeatureLayer)ThemeManager.Instance.MapControl.Map.Map.Layers["BranchLocationMapRadius"];

                    if (flBranchLocationMap != null)
                    {
                        ThemeManager.Instance.MapControl.Map.Map.Layers.Remove(flBranchLocationMap);
                        // Layer text built from the radius, for example "2.5  Mile Radius" with
                        // two spaces, under the alias "BranchLocationMapRadius" that Clear and
                        // GetLMITract look up.
                        flBranchLocationMap = new MapInfo.Mapping.FeatureLayer(bufferTable, ThemeManager.Instance.MapControl.DefaultBranchLocationMappingRadiusInMiles.ToString() + "  Mile Radius", "BranchLocationMapRadius");
                        flBranchLocationMap.Enabled = true;
                    }
                    else
                    {
                        flBranchLocationMap = new MapInfo.Mapping.FeatureLayer(bufferTable, ThemeManager.Instance.MapControl.DefaultBranchLocationMappingRadiusInMiles.ToString() + "  Mile Radius", "BranchLocationMapRadius");
                        flBranchLocationMap.Enabled = true;
                    }

                    if (flBranchLocationMap != null)
                    {
                        ThemeManager.Instance.MapControl.Map.Map.Layers.Insert(iLayerIndex + 1, flBranchLocationMap);    
                    }

                    // Tract-level data fetched with empty filter strings; GetLMITract opens it as
                    // a MapInfo table and joins it by FIPS_55.
                    System.Data.DataTable adoDataTable = SQLDBManager.Instance.GetLMITractInformation(AreaType.Tract, "", "", "", ThemeType.Range);
                    // FileNameList starts empty for this run and Radius takes the box text, both
                    // read later by the report link.
                    ThemeManager.Instance.MapControl.FileNameList = string.Empty;
                    ThemeManager.Instance.MapControl.Radius = txtMiles.Text;
                    foreach (var branchFile in Custom_coordinate_Branch.SelectedbranchFileList)
                    {
                        string newFile = AddCustomCoordinateFile.RemoveSpecialCharacters(branchFile.Key.TrimEnd()); 
                        // This name must match the one built in btnClearAll_Click. After the loop
                        // it holds the last file's layer name.
                        layerLabelCustomFileName = "CustCoordLayer_" + newFile;
                        FeatureLayer branchLocationLayer = ThemeManager.Instance.MapControl.Map.Map.Layers[layerLabelCustomFileName] as FeatureLayer;
                        ThemeManager.Instance.MapControl.WaitForResponse();
                        // A selected file whose layer is not on the map stops the whole run with a
                        // warning.
                        if (branchLocationLayer == null)
                        {
                            MessageBox.Show("Please Select Custom Coordinate Layer!", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            ThemeManager.Instance.MapControl.RefreshLoadLegend();
                            ThemeManager.Instance.MapControl.HideProgressBar();
                            return;
                        }

                        // Disabled layers are skipped, so their branches get no circles and no
                        // report rows.
                        if (branchLocationLayer.Enabled)
                        {
                            // Lets the UI process pending messages between files.
                            Application.DoEvents();
                            // Each entry is appended with a trailing comma, which the report link
                            // trims before sending.
                            ThemeManager.Instance.MapControl.FileNameList = ThemeManager.Instance.MapControl.FileNameList + branchFile + ",";

                            Table tablebranchLocation = branchLocationLayer.Table;

                            MIConnection conn;
                            conn = new MIConnection();

                            MICommand cmdBuffer = conn.CreateCommand();
                            // Opened only when not already open.
                            if (conn.State != System.Data.ConnectionState.Open)
                            {
                                conn.Open();
                            }

                            MICommand cmdBuffer2 = conn.CreateCommand();
                            MICommand cmdtemp = conn.CreateCommand();
                            MICommand cmdtemp2 = conn.CreateCommand();
                            
                            // Each branch point becomes a spherical buffer of the radius in miles,
                            // keeping its Name and style. Rows append after those of earlier
                            // files, so the table ends up with one circle per branch row, in file
                            // order.
                            cmdBuffer.CommandText = "insert into  " + bufferTable.Alias + "(Name,Obj,Mi_Style)    SELECT  Name,MI_Buffer(Obj," + myVal.ToString() + ",'mi','Spherical',100) obj,Mi_Style  from " + layerLabelCustomFileName;
                            // count holds the rows inserted for the latest file only; GetLMITract
                            // later runs only when it is above zero.
                            count = cmdBuffer.ExecuteNonQuery();
                            cmdBuffer.Dispose();

                            cmdtemp.CommandText = "SELECT  *  from " + bufferTable.Alias;
                            // Reads the whole buffer table, so after the last file this collection
                            // holds every circle of the run.
                            rfcBufferFeatureCollection = cmdtemp.ExecuteFeatureCollection();
                            cmdtemp.Dispose();

                            // Copies the same rows of the same layer into the staging table, so
                            // the nth buffer row and the nth staging row describe the same branch.
                            // GetLMITract relies on this by using one index for both collections;
                            // the line below adds the layer name once per inserted row, so a
                            // three-row file adds it three times.
                            cmdtemp2.CommandText = "insert into " + newNativeTable.Alias + "(Name,obj,ToolTip,STATE,MSA,COUNTY,CENSUSTRAC,TRCT_INCM_CATG)    SELECT  Name,obj,ToolTip,STATE,MSA,COUNTY,CENSUSTRAC  ,TRCT_INCM_CATG from " + layerLabelCustomFileName;  
                            // Each inserted branch row is listed with the name of the file's layer.
                            branchFileNames.AddRange(Enumerable.Repeat(branchLocationLayer.Name, cmdtemp2.ExecuteNonQuery()));

                            cmdtemp2.CommandText = "SELECT  *  from " + newNativeTable.Alias;
                            // Whole staging table again, so the last pass covers every file.
                            rfcBranchFeatureCollection = cmdtemp2.ExecuteFeatureCollection();

                            // Connection is closed after each file and a new one opened for the
                            // next.
                            conn.Close();
                            cmdBuffer.Dispose();
                            cmdtemp.Dispose();
                        }
                    }

                    //Clear anyprevious buffer
                    flBranchLocationMap.Modifiers.Clear();

                    //Assign the style
                    FeatureOverrideStyleModifier styleModifier = new FeatureOverrideStyleModifier(null, circleStyle);
                    // Every circle is drawn with circleStyle through this override, instead of the
                    // per-row Mi_Style copied in; modifiers from an earlier run were cleared just
                    // above.
                    flBranchLocationMap.Modifiers.Append(styleModifier);

                    string checkLMITractValue = string.Empty;
                    // The LMI lookup runs only when tract data came back and both result sets have
                    // rows.
                    if (adoDataTable != null && count > 0 && rfcBufferFeatureCollection.Count > 0 && rfcBranchFeatureCollection.Count > 0)
                    {
                        //Retrieve LMI census tracts for redlining data layer and save as branch circle layer 
                        GetLMITract(AreaType.Tract, adoDataTable, branchFileNames, myVal, rfcBufferFeatureCollection, rfcBranchFeatureCollection);
                    }

                    ThemeManager.Instance.MapControl.SetProgressBarValue(90);

                    ThemeManager.Instance.MapControl.LoadLegend();

                    ThemeManager.Instance.MapControl.SetProgressBarValue(100);

                    ThemeManager.Instance.MapControl.HideProgressBar();
                    // Only a run reaching this point counts as executed, which keeps the report
                    // link enabled after the finally block.
                    IsExecuted = true;
                }
                else
                {
                    MessageBox.Show("Please enter the radius value\nThe value entered should be whole number and whole number with decimal places (up to two digits ) !", "Numbers Only");
                    txtMiles.Focus();
                    ThemeManager.Instance.MapControl.HideProgressBar();
                }
             
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // Re-enabling also turns the report link on, so it is switched off again right
                // after when the run did not reach the end.
                SetEnableORDisable(true);
                if (!IsExecuted)
                {
                    lnkGenerateBranchReport.Enabled = false;
                }
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// Returns an in-memory table under the given alias with no rows: an open table of that
        /// alias is cleared and closed and a new one is created from the same definition. Errors
        /// during that replacement go to the exception policy.
        /// </summary>
        private Table CreateBranchBufferCircleTable(string layerAlias)
        {
            Table newNativeTable = Session.Current.Catalog.GetTable(layerAlias);
            if (newNativeTable != null)
            {
                try
                {
                    newNativeTable.Clear();
                    newNativeTable.Close();
                   
                    TableInfoMemTable tiMemNative = CreateMemoryNativeLabelTable(layerAlias, layerAlias);
                    newNativeTable = Session.Current.Catalog.CreateTable(tiMemNative);
                }
                catch (Exception ex)
                {
                    ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                }
            }
            else
            {
                TableInfoMemTable tiMemNative = CreateMemoryNativeLabelTable(layerAlias, layerAlias);
                newNativeTable = Session.Current.Catalog.CreateTable(tiMemNative);
            }
            return newNativeTable;
        }
        /// <summary>
        /// Defines a temporary in-memory table with an indexed Name string column of up to 254
        /// characters, a geometry column and a style column; the buffer insert in DrawCircle writes
        /// Name, Obj and Mi_Style into it.
        /// </summary>
        public TableInfoMemTable CreateMemoryNativeLabelTable(string tableAlias, string tableName)
        {
            // Create a Memory Native table to store all the geometries.
            TableInfoMemTable nativeTable = new MapInfo.Data.TableInfoMemTable(tableAlias);
            nativeTable.Description = tableName;
            nativeTable.Temporary = true;
            nativeTable.Columns.Add(ColumnFactory.CreateIndexedStringColumn("Name", 254));
            // Geometry uses the map's display coordinate system as it is when the table is
            // defined.
            nativeTable.Columns.Add(ColumnFactory.CreateFeatureGeometryColumn(ThemeManager.Instance.MapControl.Map.Map.GetDisplayCoordSys()));
            nativeTable.Columns.Add(ColumnFactory.CreateStyleColumn());
            return nativeTable;
        }

        /// <summary>
        /// Builds an area-only style: the outline takes the default line width in pixels, the
        /// default line pattern and the given colour, and the interior is set to pattern 1 with
        /// Transparent on.
        /// </summary>
        private CompositeStyle getCircleStyle(Color circleColor)
        { 
            SimpleLineStyle circlelineStyle = new SimpleLineStyle(new LineWidth(ThemeManager.Instance.DefaultBranchLocationMapSettings.LineWidth, LineWidthUnit.Pixel), ThemeManager.Instance.DefaultBranchLocationMapSettings.LineStyle, circleColor);

            SimpleInterior mapInterior = new SimpleInterior();
            mapInterior.Pattern = 1;
            mapInterior.Transparent = true;

            // Only the area part is set; the other three parts of the composite are null.
            CompositeStyle circleStyle = new CompositeStyle(new AreaStyle(circlelineStyle, mapInterior), null, null, null);

            return circleStyle;
        }

        /// <summary>
        /// Method
        /// Retrieve LMI census tract for redlining data layer
        /// </summary>
        /// <param name="areaType"></param>
        /// <param name="dataTable"></param>
        /// <param name="branchFileNames">the file layer name of each branch row</param>
        /// <param name="radius"></param>
        /// <param name="bufferFeatureCollection"></param>
        /// <param name="branchFeatureCollection"></param>
        public string GetLMITract(AreaType areaType, DataTable dataTable, IList<string> branchFileNames, double radius, IResultSetFeatureCollection bufferFeatureCollection, IResultSetFeatureCollection branchFeatureCollection)
        {
            // Trace line on entry, as in DrawCircle.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodInfo.GetCurrentMethod().ReflectedType, System.Reflection.MethodInfo.GetCurrentMethod()));

            IResultSetFeatureCollection rfcFullMergedCollection = null; 
            try
            {
                // Progress moves to 40 here; DrawCircle sets 90 and 100 after this returns.
                ThemeManager.Instance.MapControl.SetProgressBarValue(40);

                //Get Census Layer based on argument
                string layerAlias = string.Empty;
                // The last layer alias is reused for tract or county when the last activity year
                // differs from the default and either the last year is 2004 or later or the
                // default is before 2004. Last 2010 with default 2012 reuses it; last 2002 with
                // default 2010 does not.
                if ((AreaType.Tract == areaType || AreaType.County == areaType)
                    && ThemeManager.Instance.MapControl.LastActivityYear != ThemeManager.Instance.MapControl.DefaultActivityYear
                    && (ThemeManager.Instance.MapControl.LastActivityYear >= 2004 || ThemeManager.Instance.MapControl.DefaultActivityYear < 2004))
                {
                    layerAlias = ThemeManager.Instance.LastLayerAlias;
                }
                // Falls back to the alias for the default census and activity years when none was
                // chosen or the stored one is empty.
                if (string.IsNullOrEmpty(layerAlias))
                {
                    layerAlias = ThemeManager.Instance.GetLayerAlias(areaType, ThemeManager.Instance.MapControl.DefaultCensusYear, ThemeManager.Instance.MapControl.DefaultActivityYear);
                }

                // Any earlier "adoDataTable" is closed before the DataTable is opened writable
                // under that alias, so repeated runs reuse the name.
                Session.Current.Catalog.CloseTable("adoDataTable");
                TableInfoAdoNet tableInfo = new MapInfo.Data.TableInfoAdoNet("adoDataTable");
                tableInfo.ReadOnly = false;
                tableInfo.DataTable = dataTable;
                Session.Current.Catalog.OpenTable(tableInfo);


                //Open buffer and branch layer tables and fetch all buffers radius circle 

                FeatureLayer lyrBranchLocationRadius = ThemeManager.Instance.MapControl.Map.Map.Layers["BranchLocationMapRadius"] as FeatureLayer;

                LANVARIO.Map.Entities.BranchLocation branchLocation = null;
                // One pass per staging row; i indexes the staging collection, branchFileNames and
                // bufferFeatureCollection together, so all three need the same length and order.
                for (int i = 0; i < branchFeatureCollection.Count; i++)
                {
                    string income = string.Empty;
                    Feature feaBranch = null;
                    Feature feaBuffer = null;
                    // Census features from the chosen layer whose centroid lies within radius
                    // miles of this branch.
                    IResultSetFeatureCollection rfcTemp = MapInfo_Data_SearchInfoFactorySearchNearest(layerAlias, branchFeatureCollection[i], radius);
                    
                    MIConnection conn;                               
                    conn = new MIConnection();
                    MICommand cmdTemp = conn.CreateCommand();
                    if (conn.State != System.Data.ConnectionState.Open)
                    {
                        conn.Open();
                    }

                    string sql = string.Empty;
                    // Only census features whose FIPS_55 appears in the tract data survive the
                    // join. Columns come back as Name, Obj, censustrac, MapData, State, County,
                    // MSA, which fixes the positions read below; MSA adds a match between State
                    // and FIPS_55.
                    if (!areaType.Equals(AreaType.MSA))
                    {
                        sql = "SELECT " + tableInfo.Alias + ".FIPS_55 Name," + rfcTemp.Alias + ".Obj," + tableInfo.Alias + ".censustrac," + tableInfo.Alias + ".Fld68 MapData," + tableInfo.Alias + ".State, " + tableInfo.Alias + ".County," + tableInfo.Alias + ".MSA " +
                                    "  FROM " + tableInfo.Alias + "," + rfcTemp.Alias + " where " + rfcTemp.Alias + ".FIPS_55 = " + tableInfo.Alias + ".FIPS_55 ";
                    }
                    else
                    {
                        sql = "SELECT " + tableInfo.Alias + ".FIPS_55 Name," + rfcTemp.Alias + ".Obj," + tableInfo.Alias + ".censustrac," + tableInfo.Alias + ".Fld68 MapData," + tableInfo.Alias + ".State, " + tableInfo.Alias + ".County," + tableInfo.Alias + ".MSA " +
                                   " FROM " + tableInfo.Alias + "," + rfcTemp.Alias + " where " + rfcTemp.Alias + ".FIPS_55 = " + tableInfo.Alias + ".FIPS_55 and " + rfcTemp.Alias + ".State=" + tableInfo.Alias + ".FIPS_55 ";
                    }
                    cmdTemp.CommandText = sql;

                    ThemeManager.Instance.MapControl.WaitForResponse();
                    // Replaced on every pass; only this branch's tracts are in it.
                    rfcFullMergedCollection = cmdTemp.ExecuteFeatureCollection();
                    ThemeManager.Instance.MapControl.WaitForResponse();
                    string radiusDescription = string.Empty;
                    if (rfcFullMergedCollection.Count > 0)
                    {
                        Dictionary<Feature, double> arrayOfFearuresWithMinDistance;

                        // Gives the smallest distance among the tracts it keeps, or
                        // double.MaxValue when it keeps none, plus each kept tract's distance; the
                        // query sorts them nearest first.
                        var distance = GetNeartestDistance(rfcFullMergedCollection, branchFeatureCollection[i], branchFeatureCollection, out arrayOfFearuresWithMinDistance);
                        var result = from item in arrayOfFearuresWithMinDistance.Keys
                                     orderby arrayOfFearuresWithMinDistance[item]
                                     select item;
                        
                        // With no kept tract, MaxValue is replaced by 0, which the report shows as
                        // "--".
                        if (result.ToArray().Length == 0)
                        {
                            distance = 0;
                        }

                        // Two decimals, so 3.456 reads "3.46"; the nearest tract is the first
                        // after sorting, its column 0 being the FIPS_55 selected as Name.
                        radiusDescription = "Distance to Nearest LMI Tract: " + distance.ToString("####0.00") + " mi";
                       radiusDescription = radiusDescription + "\nLMI Census Tract: " + ((result.ToArray().Length == 0) ? string.Empty : result.ToArray()[0][0].ToString());

                        radiusDescription += "\nPopulation of LMI Tracts in Radius: ";

                        int total = 0;
                        string FipsCode = string.Empty;
                        foreach (var item1 in result)
                        {
                            // Column 3 is MapData, summed as the population; each FIPS_55 is
                            // appended with a trailing comma, so two tracts give "A,B,".
                            total += Convert.ToInt32(item1[3].ToString());
                            FipsCode += item1[0].ToString() + ",";
                        }
                        // N0 uses group separators and no decimals, so 12345 reads "12,345" in an
                        // English culture.
                        radiusDescription += total.ToString("N0");

                        branchLocation = new Entities.BranchLocation();
                        if (branchFeatureCollection.Count > 0)
                        {
                            feaBranch = branchFeatureCollection[i];

                            // Row i of branchFileNames names this branch's file because names were
                            // added in staging table order.
                            branchLocation.FileName = branchFileNames[i];
                            income = GetIncomeCategoryofNearestLMICensusTract(result.ToArray().Length == 0 ? string.Empty : result.ToArray()[0][0].ToString(), dataTable);
                            branchLocation.BranchName = feaBranch["Name"].ToString().Trim();
                            // FIPS code is STATE, COUNTY and CENSUSTRAC strung together with no
                            // separator.
                            branchLocation.FIPSCode = feaBranch[feaBranch.Columns["STATE"].ToString()].ToString() + feaBranch[feaBranch.Columns["COUNTY"].ToString()].ToString() + feaBranch[feaBranch.Columns["CENSUSTRAC"].ToString()].ToString(); ;
                            branchLocation.CensusTract = feaBranch[feaBranch.Columns["CENSUSTRAC"].ToString()].ToString();
                            branchLocation.State = feaBranch[feaBranch.Columns["STATE"].ToString()].ToString();
                            branchLocation.County = feaBranch[feaBranch.Columns["COUNTY"].ToString()].ToString();
                            branchLocation.MSA = feaBranch[feaBranch.Columns["MSA"].ToString()].ToString();
                            // A total of zero shows as "--".
                            branchLocation.TotalPopulationofLMITractswithinRadius = (total > 0) ? total.ToString() : "--";
                            branchLocation.NearestLMICensusTract = (result.ToArray().Length == 0) ? "None" : result.ToArray()[0][0].ToString();
                            // A distance of 0, including the no-tract case above, shows as "--".
                            branchLocation.DistancetoNearestLMICensusTract = (distance > 0.00) ? distance.ToString() : "--";

                            // "A,B," splits into three parts, the last empty, so the count is 2;
                            // an empty list shows "--".
                            if (FipsCode.IndexOf(",") > 0)
                            {
                                branchLocation.NumberofLMITractswithinRadius = (FipsCode.Split(new char[] { ',' }).Length - 1).ToString();
                            }
                            else
                            {
                                branchLocation.NumberofLMITractswithinRadius = "--";
                            }

                            // Kept with its trailing comma.
                            branchLocation.LMICensusTractswithRadius = FipsCode;
                            branchLocation.IncomeCategoryoftheCensusTract = feaBranch[feaBranch.Columns["TRCT_INCM_CATG"].ToString()].ToString();
                            branchLocation.IncomeCategoryofNearestLMICensusTract = (income == string.Empty) ? "--" : income;

                            // The circle at the same index gets the summary text as its Name and
                            // is written back to the circle layer's table, so each circle carries
                            // its own figures.
                            feaBuffer = bufferFeatureCollection[i];
                            feaBuffer["Name"] = radiusDescription;
                            lyrBranchLocationRadius.Table.UpdateFeature(feaBuffer);
                            ThemeManager.Instance.MapControl.BranchLocations.Add(branchLocation);
                            branchLocation = null;                           
                        }
                    }
                    else
                    {
                        // No LMI tract within the radius: report fields take placeholders and the
                        // circle is named "LMI tract not found".
                        branchLocation = new Entities.BranchLocation();                        
                        if (branchFeatureCollection.Count > 0)
                        {
                            feaBranch = branchFeatureCollection[i];
                            income = "--";

                            branchLocation.FIPSCode = feaBranch[feaBranch.Columns["STATE"].ToString()].ToString() + feaBranch[feaBranch.Columns["COUNTY"].ToString()].ToString() + feaBranch[feaBranch.Columns["CENSUSTRAC"].ToString()].ToString(); ;
                            branchLocation.CensusTract = feaBranch[feaBranch.Columns["CENSUSTRAC"].ToString()].ToString();
                            branchLocation.State = feaBranch[feaBranch.Columns["STATE"].ToString()].ToString();
                            branchLocation.County = feaBranch[feaBranch.Columns["COUNTY"].ToString()].ToString();
                            branchLocation.MSA = feaBranch[feaBranch.Columns["MSA"].ToString()].ToString();

                            branchLocation.FileName = branchFileNames[i];
                            branchLocation.BranchName = feaBranch["Name"].ToString().Trim();
                            branchLocation.TotalPopulationofLMITractswithinRadius = "--";
                            branchLocation.NearestLMICensusTract = "None";
                            branchLocation.DistancetoNearestLMICensusTract = "--";
                            branchLocation.NumberofLMITractswithinRadius = "--";
                            branchLocation.LMICensusTractswithRadius = "None";
                            branchLocation.IncomeCategoryoftheCensusTract = feaBranch[feaBranch.Columns["TRCT_INCM_CATG"].ToString()].ToString();
                            branchLocation.IncomeCategoryofNearestLMICensusTract = income;

                            feaBuffer = bufferFeatureCollection[i];                            
                            feaBuffer["Name"] = "LMI tract not found";
                            lyrBranchLocationRadius.Table.UpdateFeature(feaBuffer); 
                            ThemeManager.Instance.MapControl.BranchLocations.Add(branchLocation);
                            branchLocation = null;
                        }                       
                    }


                    // Connection, command and search results for this branch are released before
                    // the next one.
                    conn.Close();
                    cmdTemp.Dispose();                   
                    rfcTemp.Clear();
                    rfcTemp.Close();
                }

                // Closed only on success; an exception skips this and leaves the table open until
                // the next run closes it.
                MapInfo.Engine.Session.Current.Catalog.CloseTable(tableInfo.Alias);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy" );
            }
            // Results are the updated circles and the BranchLocations list, not the returned
            // string.
            return "";
        }

        /// <summary>
        /// Measures spherical miles from the branch to each candidate tract, skipping tracts tied
        /// to an "NA" income category, and returns the smallest distance with every kept distance
        /// in the out dictionary.
        /// </summary>
        private double GetNeartestDistance(IResultSetFeatureCollection TractFeatureCollection, Feature branchFeature, IResultSetFeatureCollection allBranchFeatures, out Dictionary<Feature, double> arrayOfFearuresWithMinDistance)
        {
            
            double distanceMin = double.MaxValue;
            arrayOfFearuresWithMinDistance = new Dictionary<Feature, double>();
            foreach (Feature item in TractFeatureCollection)
            {
                // The tract holding the branch itself is skipped when the branch's income category
                // is "NA".
                if (item["censustrac"].ToString() == branchFeature["censustrac"].ToString() && branchFeature["TRCT_INCM_CATG"].ToString() == "NA")
                    continue;

                // A tract is also skipped when the first branch found with that tract number, in
                // the table behind allBranchFeatures, has category "NA".
                SearchInfo _si = SearchInfoFactory.SearchWhere("censustrac = '" + item["censustrac"].ToString() + "'");
                Feature _fea = Session.Current.Catalog.SearchForFeature(allBranchFeatures.Table.Alias, _si);
                if ((_fea != null) && _fea["TRCT_INCM_CATG"].ToString() == "NA")
                    continue;

                double distance = branchFeature.Geometry.Distance(item.Geometry, DistanceUnit.Mile, DistanceType.Spherical, true);

                if (distance < distanceMin)
                    distanceMin = distance;

                // Every kept tract is recorded, not just the nearest; the caller sorts them.
                arrayOfFearuresWithMinDistance.Add(item, distance);
            }
            return distanceMin;
        }

        /// <summary>
        /// Method
        /// Retrieve seach table name and perform search near by feature
        /// </summary>
        /// <param name="seachTableName"></param>
        /// <param name="branchFeature"></param>
        /// <param name="radius"></param>
        /// <returns></returns>
        public IResultSetFeatureCollection MapInfo_Data_SearchInfoFactorySearchNearest(string seachTableName, Feature branchFeature, double radius)
        {
            // Radius is taken in miles, matching the buffer size.
            MapInfo.Geometry.Distance dist = new MapInfo.Geometry.Distance(radius, DistanceUnit.Mile);
            // A census feature counts when its centroid lies within the distance, even if part of
            // its area is nearer.
            SearchInfo tempSearchInfo = SearchInfoFactory.SearchWithinDistance(branchFeature.Geometry, dist, ContainsType.Centroid);
            // FIPS_55 and obj are added so the join can match tracts and return their geometry.
            tempSearchInfo.QueryDefinition.AppendColumns(new string[] { "FIPS_55", "obj" });
            return Session.Current.Catalog.Search(seachTableName, tempSearchInfo);
        }

        /// <summary>
        /// Method
        /// To Disable or Enable GenerateBranchReport,SelectBranchFile,ClearAll,DrawCircles,MapMilesRadius,AllControls
        /// </summary>
        /// <param name="flag"></param>
        private void SetEnableORDisable(bool flag)
        {
            // Every child control follows the flag, including the report link, which DrawCircle
            // switches off again after a run that stops early.
            lnkSelectBranchFile.Enabled = flag;
            lnkGenerateBranchReport.Enabled = flag;
            btnDrawCircles.Enabled = flag;
            btnClearAll.Enabled = flag;
            txtMiles.Enabled = flag;
            lblDRAEB.Enabled = flag;
            lblMiles.Enabled = flag;
            lblCurrentBranchFile.Enabled = flag;
            // The map control's own controls are toggled too.
            ThemeManager.Instance.MapControl.EnableDisableControls(flag);
            // Disabling the user control itself blocks input to all its children at once.
            this.Enabled = flag;
        }

        /// <summary>
        /// Looks up the income category of one tract in the raw DataTable by its FIPS_55 value,
        /// returning an empty string when no row matches.
        /// </summary>
        private string GetIncomeCategoryofNearestLMICensusTract(string Fips55Value, System.Data.DataTable FullTable )
        {
            string returnValue = string.Empty;
            // Single quotes are doubled for the filter syntax, so ab'c becomes 'ab''c'; a null
            // value searches for an empty string.
            string filterCondtion = "Fips_55 = '" + (Fips55Value ?? string.Empty).Replace("'", "''") + "'";

            DataRow[] drchk = FullTable.Select(filterCondtion);
            if (drchk.Length > 0)
            {
                // First matching row only; its IncomeCategoryofNearestLMICensusTract column is
                // returned as text.
                returnValue = drchk[0]["IncomeCategoryofNearestLMICensusTract"].ToString();
            }

            return returnValue;
        }
    }

}
