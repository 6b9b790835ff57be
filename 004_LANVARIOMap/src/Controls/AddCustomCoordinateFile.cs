/*
 * Builds a named coordinate point file and a temporary map layer from a selected LAR data file.
 * The browse button raises a file dialog through the map control, resolves the file to a database
 * name, runs ValidateLatLongValues, then fills the label-column list and proposes a file name. The
 * filter link raises a filter dialog through the map control and keeps the accepted filters both
 * in this form and in the map control's selectedCustomCoordFilter, which FormClosing clears. OK
 * checks the inputs, picks a symbol style by file type, queries the filtered points, saves the
 * file and its points, draws the layer and raises refresh events. State shared with the rest of
 * the program lives on ThemeManager.Instance (custCoord, coordinateFileStatus, default style
 * settings).
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using WKFS.Wiz.Context;
using LANVARIO.Map.Events;
using LANVARIO.Map.Manager;
using MapInfo.Mapping;
using MapInfo.Styles;
using MapInfo.Tools;
using MapInfo.Windows.Dialogs;
using MapInfo.Data;
using MapInfo.Geometry;

namespace LANVARIO.Map.Controls
{
    public partial class AddCustomCoordinateFile : Form
    {
        /// <summary>
        /// Stores the map control, the file type and the opened-from-map-control flag; that flag
        /// decides whether OK raises OnRefreshFileDialog, and the file type decides which symbol
        /// style OK builds.
        /// </summary>
        public AddCustomCoordinateFile(CoordinateFileType addCordfile, MapControl map, bool IsOpenMapControl)
        {
            InitializeComponent();
            //initilize everything here
            ShowIcon = false;
            this._mapControl = map;
            this.Text = "Add Custom Coordinate File";
            _coordinateFileType = addCordfile;
            _OpenFromMapControl = IsOpenMapControl;
            // InitializeComponent gives txtFilePath no text, so the filter link starts disabled;
            // OpenLARDialog enables it only once the file's latitude/longitude check returns
            // LatLonFound.
            if (string.IsNullOrEmpty(txtFilePath.Text))
            {
                linkLabelFilter.Enabled = false;
            }
            // This tooltip never changes; it repeats the warning next to the file-name box.
            _labelsToolTip.SetToolTip(lblMsg, "Special characters and spaces are not allowed!");

            // btnOk_Click calls IsExistCoordinateFile on this shared object, so it is created here
            // if no earlier dialog has done so; an existing instance is reused, not replaced.
            if (LANVARIO.Map.Manager.ThemeManager.Instance.custCoord == null)
            {
                LANVARIO.Map.Manager.ThemeManager.Instance.custCoord = new CustomCoordinate(this._mapControl);
            }
           

        }

        /// <summary>
        /// Every dialog and refresh event goes through this control; it also holds the filter
        /// selection that persists between openings of the filter dialog.
        /// </summary>
        private MapControl _mapControl { get; set; }

        #region Private Members

        /// <summary>
        /// Rebuilt on each OK click or AddCurentPointLayer call; its MapBasic string is what gets
        /// stored with the file and passed to the layer.
        /// </summary>
        MapInfo.Styles.BasePointStyle _defaultSymbolStyle;
        /// <summary>
        /// Set by OpenLARDialog from the lookup's DatabaseName column; empty until a file has been
        /// browsed, and passed to the filter dialog and to the point query.
        /// </summary>
        string _larDatabase = string.Empty;
        bool _OpenFromMapControl;
        /// <summary>
        /// Null when no filter dialog has been accepted with at least one filter; btnOk_Click reads
        /// its filters to build the WHERE clauses.
        /// </summary>
        ShowFilterDialogEventArgs _showFilterDialogEventArgs;
        Custom_coordinate_Branch _customCoordinateBranch;
        CoordinateFileType _coordinateFileType;
        ToolTip _labelsToolTip = new ToolTip();
        /// <summary>
        /// Separate from _labelsToolTip because this one is reconfigured and its text replaced each
        /// time a filter is accepted.
        /// </summary>
        ToolTip _lanvarioToolTip = new ToolTip();
        #endregion Private Members

        /// <summary>
        /// Loads the label-column choices for the given database: each row's first cell becomes a
        /// combo item. "Applnumb" is preselected when present; IndexOf returns -1 otherwise, which
        /// leaves nothing selected. Errors go to the exception policy and leave the list as far as
        /// it got.
        /// </summary>
        private void BindVariableAccordingLar(string CurrentLARDB)
        {
            try
            {
                // Cleared first so browsing a second file does not append its columns to the first
                // file's list.
                cmbColumnList.Items.Clear();
                DataTable dt = SQLDBManager.Instance.GetAllLARDataColumnFromDB(CurrentLARDB);
                if (dt != null)
                {
                    for (int i = 0; i < dt.Rows.Count; i++)
                    {
                        cmbColumnList.Items.Add(dt.Rows[i][0]);
                    }
                    cmbColumnList.SelectedIndex = cmbColumnList.Items.IndexOf("Applnumb");
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// OK is disabled while the work runs; each validation exit, the empty-result branch and
        /// the catch turn it back on so the user can retry, and only a saved file closes the form
        /// with DialogResult.OK.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            DataTable dt = null;
            btnOk.Enabled = false;
            string FileName = string.Empty;
            string CustomCoordDisplayFileName = string.Empty;
            try
            {
                // Checks run in order: a source file must be chosen, a name entered, and the name
                // must not already exist; each failure focuses the field to fix.
                if (string.IsNullOrEmpty(txtFilePath.Text))
                {
                    MessageBox.Show("Please select the Source File Name !", "Information");
                    btnOk.Enabled = true;
                    txtFilePath.Focus();
                    return;
                }
                if (string.IsNullOrEmpty(txtFileName.Text))
                {
                    MessageBox.Show("Please Enter the Coordinate File Name!", "Information");
                    btnOk.Enabled = true;
                    this.txtFileName.Focus();
                    return;
                }
                else
                {
                    FileName = txtFileName.Text;
                    if (LANVARIO.Map.Manager.ThemeManager.Instance.custCoord.IsExistCoordinateFile(FileName))
                    {
                        MessageBox.Show("Customer Coordinate File name already exists. Please enter a unique file name.", "Information");
                        btnOk.Enabled = true;
                        this.txtFileName.Focus();
                        return;
                    }
                }
                string CoustomCoordinateFileId = string.Empty;
                DataTable dtCustomCoordinate = null;
                // Only the first 8 characters of the GUID are used as the file id, written to
                // every point row and to the file record; a GUID starting "1a2b3c4d-" gives id
                // "1a2b3c4d".
                CoustomCoordinateFileId = Guid.NewGuid().ToString();
                string style = string.Empty;
                // Custom files get a vector point symbol from the map control's custom-coordinate
                // defaults; any other type (Branch) gets a font point symbol from the
                // branch-location settings.
                if (_coordinateFileType == CoordinateFileType.Custom)
                {
                    // FontForeColor is a comma-separated "R,G,B" string; "255, 0, 0" splits into
                    // three parts, Trim removes the spaces, and Color.FromArgb(255, 0, 0) results.
                    // Parts past the third are ignored.
                    string[] color = LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.DefaultCustCoordSymbolStyle.FontForeColor.Split(',');
                    if (color != null && color.Length > 2)
                    {
                        _defaultSymbolStyle = new MapInfo.Styles.SimpleVectorPointStyle(Convert.ToInt16(LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.DefaultCustCoordSymbolStyle.FontCode), System.Drawing.Color.FromArgb(Convert.ToInt32(color[0].Trim()), Convert.ToInt32(color[1].Trim()), Convert.ToInt32(color[2].Trim())), Convert.ToDouble(LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.DefaultCustCoordSymbolStyle.FontSize));
                    }
                    // The MapBasic form of the style is the one string that is both saved with the
                    // file record and used to draw the layer.
                    style = _defaultSymbolStyle.ToString(MapInfo.Styles.StyleStringType.MapBasic);
                }
                else
                {
                    _customCoordinateBranch = new Custom_coordinate_Branch();
                    MapInfo.Styles.FontPointStyle fontStyle = null;
                    System.Drawing.Color col = new Color();
                    // Same "R,G,B" format as the custom colour; the one colour is used for the
                    // font's fore and back colours and for the symbol.
                    string[] foreColor = LANVARIO.Map.Manager.ThemeManager.Instance.DefaultBranchLocationMapSettings.FontForeColor.Split(',');
                    col = System.Drawing.Color.FromArgb(Convert.ToInt32(foreColor[0]), Convert.ToInt32(foreColor[1]), Convert.ToInt32(foreColor[2]));
                    MapInfo.Styles.Font labelFont = new MapInfo.Styles.Font(LANVARIO.Map.Manager.ThemeManager.Instance.DefaultBranchLocationMapSettings.FontName, Convert.ToDouble(LANVARIO.Map.Manager.ThemeManager.Instance.DefaultBranchLocationMapSettings.FontSize),
                     col, col, MapInfo.Styles.FontFaceStyle.Regular, MapInfo.Styles.FontWeight.Bold, MapInfo.Styles.TextEffect.Normal,
                     MapInfo.Styles.TextDecoration.None, MapInfo.Styles.TextCase.Normal, false, false);
                    // Arguments are the font code, the bold label font, angle 0, the colour and
                    // the size taken from the same branch settings.
                    fontStyle = new FontPointStyle(Convert.ToInt16(LANVARIO.Map.Manager.ThemeManager.Instance.DefaultBranchLocationMapSettings.FontCode), labelFont, 0, col, double.Parse(LANVARIO.Map.Manager.ThemeManager.Instance.DefaultBranchLocationMapSettings.FontSize));
                    _defaultSymbolStyle = fontStyle;
                    style = _defaultSymbolStyle.ToString(MapInfo.Styles.StyleStringType.MapBasic);
                }

                // The columns built here match those copied from the query result below: id,
                // display name, LAT/LON as doubles and the geography fields. This table is what
                // gets saved as points and drawn as the layer.
                dtCustomCoordinate = new DataTable();
                DataColumn myDataColumn;
                myDataColumn = new DataColumn();
                myDataColumn.DataType = System.Type.GetType("System.String");
                myDataColumn.ColumnName = "CUSTCORDID";
                dtCustomCoordinate.Columns.Add(myDataColumn);

                myDataColumn = new DataColumn();
                myDataColumn.DataType = System.Type.GetType("System.String");
                myDataColumn.ColumnName = "NAME";
                dtCustomCoordinate.Columns.Add(myDataColumn);
                myDataColumn = new DataColumn();
                myDataColumn.DataType = System.Type.GetType("System.Double");
                myDataColumn.ColumnName = "LAT";
                dtCustomCoordinate.Columns.Add(myDataColumn);
                myDataColumn = new DataColumn();
                myDataColumn.DataType = System.Type.GetType("System.Double");
                myDataColumn.ColumnName = "LON";
                dtCustomCoordinate.Columns.Add(myDataColumn);

                myDataColumn = new DataColumn();
                myDataColumn.DataType = System.Type.GetType("System.String");
                myDataColumn.ColumnName = "STATE";
                dtCustomCoordinate.Columns.Add(myDataColumn);
                myDataColumn = new DataColumn();
                myDataColumn.DataType = System.Type.GetType("System.String");
                myDataColumn.ColumnName = "MSA";
                dtCustomCoordinate.Columns.Add(myDataColumn);
                myDataColumn = new DataColumn();
                myDataColumn.DataType = System.Type.GetType("System.String");
                myDataColumn.ColumnName = "COUNTY";
                dtCustomCoordinate.Columns.Add(myDataColumn);
                myDataColumn = new DataColumn();
                myDataColumn.DataType = System.Type.GetType("System.String");
                myDataColumn.ColumnName = "CENSUSTRAC";
                dtCustomCoordinate.Columns.Add(myDataColumn);
                myDataColumn = new DataColumn();
                myDataColumn.DataType = System.Type.GetType("System.String");
                myDataColumn.ColumnName = "TRCT_INCM_CATG";
                dtCustomCoordinate.Columns.Add(myDataColumn);

                string LARAlias = string.Empty;
                string GeogAlias = string.Empty;
                string AssesmentAlias = string.Empty;
                string LARFilter = string.Empty;
                string GeogFilter = string.Empty;
                string AssesmentFilter = string.Empty;

                // Each filter fills the alias and WHERE clause for its type; if two filters share
                // a type the later one wins, and types with no filter stay empty.
                if(_showFilterDialogEventArgs!=null)
                {
                    foreach (Filter filter in _showFilterDialogEventArgs.Filters)
                    {
                        if (filter.Type == FilterType.Assessment)
                        {
                            AssesmentAlias = !string.IsNullOrEmpty(filter.TableAlias) ? filter.TableAlias : string.Empty;
                            AssesmentFilter = !string.IsNullOrEmpty(filter.WHEREClause) ? filter.WHEREClause : string.Empty;
                        }
                        else if (filter.Type == FilterType.GeogInformation)
                        {
                            GeogAlias = !string.IsNullOrEmpty(filter.TableAlias) ? filter.TableAlias : string.Empty;
                            GeogFilter = !string.IsNullOrEmpty(filter.WHEREClause) ? filter.WHEREClause : string.Empty;
                        }
                        else if (filter.Type == FilterType.Lar)
                        {
                            LARAlias = !string.IsNullOrEmpty(filter.TableAlias) ? filter.TableAlias : string.Empty;
                            LARFilter = !string.IsNullOrEmpty(filter.WHEREClause) ? filter.WHEREClause : string.Empty;
                        }
                    }
                }
                // The LAR table alias defaults to "lar" when no LAR filter supplied one; geography
                // and assessment aliases may stay empty.
                if (string.IsNullOrEmpty(LARAlias))
                {
                    LARAlias = "lar";
                }
                // SelectedItem is the chosen label column; the result must carry NAME, LAT, LON,
                // STATE, MSA, COUNTY, CENSUSTRAC and TRCT_INCM_CATG columns for the copy below.
                dt = SQLDBManager.Instance.GetCustCoordFilterPoint(_larDatabase, cmbColumnList.SelectedItem.ToString(), LARFilter, GeogFilter, AssesmentFilter, LARAlias, GeogAlias, AssesmentAlias);
                if (dt != null && dt.Rows.Count > 0)
                {
                    for (int i = 0; i < dt.Rows.Count; i++)
                    {
                        DataRow newRow = dtCustomCoordinate.NewRow();
                        newRow["CUSTCORDID"] = CoustomCoordinateFileId.Substring(0, 8);
                        newRow["NAME"] = dt.Rows[i]["NAME"];
                        // LAT and LON are parsed from their text; a value that does not parse
                        // throws into the catch before anything is saved, and OK is re-enabled.
                        newRow["LAT"] = double.Parse(dt.Rows[i]["LAT"].ToString());
                        newRow["LON"] = double.Parse(dt.Rows[i]["LON"].ToString());
                        newRow["STATE"] = dt.Rows[i]["STATE"];
                        newRow["MSA"] = dt.Rows[i]["MSA"];
                        newRow["COUNTY"] = dt.Rows[i]["COUNTY"];
                        newRow["CENSUSTRAC"] = dt.Rows[i]["CENSUSTRAC"];
                        newRow["TRCT_INCM_CATG"] = dt.Rows[i]["TRCT_INCM_CATG"];
                        dtCustomCoordinate.Rows.Add(newRow);
                    }
                    dtCustomCoordinate.AcceptChanges();
                    // Saving happens only after every row has been copied: first the file record,
                    // then its points, both keyed by the same 8-character id, and then the layer
                    // is created from the same table and style.
                    SQLDBManager.Instance.UpdateCoustomCoordinateFileInDB(null, FileName, style, CoustomCoordinateFileId.Substring(0, 8));
                    SQLDBManager.Instance.SaveCoustomCoordinatePointInDB(dtCustomCoordinate);
                    ThemeManager.Instance.CreateTempPointLayer(FileName, style, dtCustomCoordinate, true, false, false);

                    // The map control's coordinate-file list is refreshed only when this dialog
                    // was opened from it.
                    if (_OpenFromMapControl)
                    {
                        RefreshedCustomCoordinateListEventArgs args2 = new RefreshedCustomCoordinateListEventArgs();
                        this._mapControl.OnRefreshFileDialog(args2);
                    }
                    // Branch files are also registered in the static SelectedbranchFileList under
                    // their name with the branch-location visibility setting.
                    if(_coordinateFileType == CoordinateFileType.Branch)
                    {
                        Custom_coordinate_Branch.SelectedbranchFileList.Add(FileName,LayerVisiblePrefrence.BranchLocation);
                    }
                    // The PMM branch list and the legend are refreshed for both file types.
                    RefreshedPMMBranchLocationEventArgs args = new RefreshedPMMBranchLocationEventArgs();
                    // Raise Refresh event for Pmm branch list in left panel
                    this._mapControl.OnRefreshPMMBranchLocationDialog(args);
                    // Refresh Legend Method
                    _mapControl.RefreshLoadLegend();
                    this.UseWaitCursor = false;
                    this.DialogResult = DialogResult.OK;
                    this.Close();
                }
                else
                {
                    // An empty or null result saves nothing and keeps the dialog open so the
                    // filter can be changed.
                    MessageBox.Show("No Records Found for this Filter ", "Information");
                    btnOk.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                btnOk.Enabled = true;
            }
        }

        /// <summary>
        /// Opens the filter dialog with the filter stored on the map control (or a fresh one),
        /// pointed at the current database, and on acceptance records the filters and shows their
        /// descriptions.
        /// </summary>
        private void linkLabelFilter_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                ShowFilterDialogEventArgs args = new ShowFilterDialogEventArgs();
                if(_mapControl.selectedCustomCoordFilter==null)
                {
                    _mapControl.selectedCustomCoordFilter = new ShowFilterDialogEventArgs();
                }
                args = _mapControl.selectedCustomCoordFilter;
                // LarDbName tells the filter dialog which database to build filters against; the
                // link is only enabled after a file has passed validation, so this is normally
                // set.
                args.LarDbName = _larDatabase;

                this._mapControl.OnShowFilterDialog(args);
                string FilterText = string.Empty;
                 // Cleared before the result is checked, so a cancelled dialog leaves OK with no
                 // filters to apply.
                 this._showFilterDialogEventArgs = null;
                if (args.IsOK)
                {
                    if (args.Filters != null && args.Filters.Count > 0)
                    {
                        this._showFilterDialogEventArgs = new ShowFilterDialogEventArgs();
                        this._showFilterDialogEventArgs = args;
                        foreach (var item in args.Filters)
                        {
                            // Descriptions are joined with " , " and the last comma is cut off: "A
                            // , B , " becomes "A , B ".
                            FilterText = FilterText + item.Description + " , ";
                        }
                        FilterText = FilterText.Remove(FilterText.LastIndexOf(","));
                    }
                    else
                    {
                        FilterText = string.Empty;
                    }
                    // Stored back on the map control so reopening the filter dialog starts from
                    // these filters; FormClosing clears it.
                    this._mapControl.selectedCustomCoordFilter = args;
                    _lanvarioToolTip.ShowAlways = true;
                    _lanvarioToolTip.ToolTipIcon = ToolTipIcon.Info;
                    if (!string.IsNullOrEmpty(FilterText))
                    {
                        // The label shows at most 50 characters and appends "..." when the text
                        // was longer; the full text goes to the tooltip below.
                        lblCurrentFilter.Text = FilterText.Substring(0, FilterText.Length > 50 ? 50 : FilterText.Length);
                        if (FilterText.Length > 50)
                        {
                            lblCurrentFilter.Text += "...";
                        }
                    }
                    else
                    {
                        lblCurrentFilter.Text = string.Empty;
                    }
                    if (!string.IsNullOrEmpty(FilterText))
                    {
                        // SplitToolTip on the map control formats the full filter text for the
                        // tooltip.
                        _lanvarioToolTip.SetToolTip(lblCurrentFilter, ThemeManager.Instance.MapControl.SplitToolTip(FilterText));
                    }
                    else
                    {
                        _lanvarioToolTip.SetToolTip(lblCurrentFilter, string.Empty);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Closing leads to FormClosing, which clears the stored filter; no file is saved on this
        /// path.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            try 
	        {
                this.Close();
	        }
	        catch (Exception ex)
	        {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
	        }
            finally
            {
                this.Close(); 
            }
        }

        /// <summary>
        /// Runs however the form closes, OK or Cancel, so the next dialog opens with no filter left
        /// over from this one.
        /// </summary>
        private void AddCustomCoordinateFile_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                this._mapControl.selectedCustomCoordFilter = null;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// This function will validate Key Press Inputs
        /// for Character and Space Validation.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void txtFileName_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Letters, digits, '_', '.' and backspace (8) pass; every other key, space included,
            // is swallowed. Typed names may therefore contain dots and non-ASCII letters, which
            // RemoveSpecialCharacters would strip from a proposed name.
            if ((!char.IsLetterOrDigit(e.KeyChar)) && (e.KeyChar != '_') && e.KeyChar != 8 && e.KeyChar != '.')
            {
                if (e.KeyChar == ' ')
                {
                    e.Handled = true;
                }
                else
                {
                    e.Handled = true;
                }                
            }
        }

        /// <summary>
        /// Draws a point layer straight from the given database, label column, filters and aliases,
        /// without the dialog's inputs and without saving a file record or points. The query result
        /// goes to CreateTempPointLayer unchanged, with different flag values than the OK path
        /// uses.
        /// </summary>
        public void AddCurentPointLayer(string FileName, string LarDB, string GeogDB, string LabelColumn, string LARfilter, string GeogFilter, string AssessmentFilter, string LARTabAlias, string GeogTabAlias, string AssessmentTabAlias)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            try
            {

                // This default colour is read as four parts, passed as alpha, red, green, blue to
                // Color.FromArgb.
                String[] color = ConstantHelper.DEFAULTCUSTOMCOORDINATESYMBOLCOLOR.Split(',');
                if (color != null && color.Length > 3)
                {
                    _defaultSymbolStyle = new MapInfo.Styles.SimpleVectorPointStyle(ConstantHelper.DEFAULTCUSTOMCOORDINATEPOINTCODE, Color.FromArgb(Convert.ToInt32(color[0].Trim()), Convert.ToInt32(color[1].Trim()), Convert.ToInt32(color[2].Trim()), Convert.ToInt32(color[3].Trim())), ConstantHelper.DEFAULTCUSTOMCOORDINATEPOINTSIZE);
                }
                string style = _defaultSymbolStyle.ToString(MapInfo.Styles.StyleStringType.MapBasic);

                // Same "lar" default for the LAR alias as in btnOk_Click.
                if (string.IsNullOrEmpty(LARTabAlias))
                {
                    LARTabAlias = "lar";
                }

                DataTable dtTemp = new DataTable();

                dtTemp = SQLDBManager.Instance.GetCustCoordFilterPoint(LarDB, LabelColumn, LARfilter, GeogFilter, AssessmentFilter, LARTabAlias,GeogTabAlias,AssessmentTabAlias);
                ThemeManager.Instance.CreateTempPointLayer(FileName, style, dtTemp, true, true, false);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        private void btnBrowse_Click(object sender, EventArgs e)
        {
            OpenLARDialog();
        }

        /// <summary>
        /// Raises the map control's file dialog in Open mode for custom coordinates; on acceptance
        /// it resolves the chosen file to a database, validates it and, on success, binds the label
        /// columns and proposes a file name.
        /// </summary>
        public void OpenLARDialog()
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            try
            {
                
                ShowFileDialogEventArgs args = new ShowFileDialogEventArgs();
                args.Type = DialogType.CustomCoordinate;
                if (args != null)
                {
                    args.Mode = DialogMode.Open;
                    if (args.Type == DialogType.CustomCoordinate)
                    {
                        _mapControl.OnShowFileDialog(args);
                    }
                    if (args.IsOK)
                    {
                        this.txtFilePath.Text = args.FilePath;
                        string[] arrTemp;
                        string databaseFileName = string.Empty;
                        // The name after the last backslash is looked up: "C:\x\abc.dat" gives
                        // "abc.dat"; a value with no backslash is used as it is. TrimEnd removes
                        // trailing whitespace before the lookup.
                        if (!string.IsNullOrEmpty(args.FilePath) && args.FilePath.Contains("\\"))
                        {
                            arrTemp = args.FilePath.Split('\\');
                            if (arrTemp != null)
                            {
                                databaseFileName = arrTemp[arrTemp.Length - 1];
                            }
                        }
                        else
                        {
                            databaseFileName = args.FilePath;
                        }

                        DataTable dtTemp = SQLDBManager.Instance.GetCustCoordLarDataInfoFromDB(databaseFileName.TrimEnd(), true);

                        if (dtTemp != null)
                        {
                            if (dtTemp.Rows.Count > 0)
                            {
                                // The first row's DatabaseName becomes _larDatabase, which every
                                // later query and the filter dialog use.
                                this._larDatabase = dtTemp.Rows[0]["DatabaseName"].ToString();
                               CoordinateFileStatus CurretnFileStatus = ValidateLatLongValues(_larDatabase);
                               // On a missing database the path stays in the text box but the
                               // name, columns and filter link are left unchanged.
                               if (CurretnFileStatus == CoordinateFileStatus.DatabaseNotFound)
                               {
                                   MessageBox.Show(string.Format("{0}  Database is not found for  this coordinate file !", _larDatabase));
                                   return;
                               }
                               else if (CurretnFileStatus == CoordinateFileStatus.LatLonFound)
                               {
                                   BindVariableAccordingLar(_larDatabase);
                                       // The proposed name keeps only ASCII letters, digits and
                                       // '_': "abc.dat" becomes "abcdat".
                                       txtFileName.Text = RemoveSpecialCharacters(databaseFileName);
                                       linkLabelFilter.Enabled = true;
                                  
                               }
                               else if (CurretnFileStatus == CoordinateFileStatus.LatLonNotFound)
                               {
                                   // ValidateLatLongValues may already have cleared these fields;
                                   // they are cleared here again for every LatLonNotFound result.
                                   MessageBox.Show("The selected file does not contain Latitude and Longitude values !");
                                   txtFileName.Text = "";
                                   txtFilePath.Text = "";
                                   cmbColumnList.Items.Clear();
                                   return;
                               }


                            }
                            else
                            {
                                // The lookup returned no rows, so the path is removed and nothing
                                // else is bound.
                                this.txtFilePath.Text = string.Empty;
                                MessageBox.Show("Lar FullPath is not correct !");
                            }
                        }

                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Checks a database in stages: it must exist, must report latitude data, its point table
        /// must not be marked "FALSE", and its first point must intersect the map's State layer.
        /// Each stage writes ThemeManager.Instance.coordinateFileStatus, and that shared value is
        /// returned, so if an exception escapes before any stage writes it the previous status is
        /// returned.
        /// </summary>
        public CoordinateFileStatus ValidateLatLongValues(string LarDatabase)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            TableInfoAdoNet tableinfo=null;
            MapInfo.Data.Table table = null;
            MICommand command = null;
            MIConnection connection = null;
            try
            {
                // The first cell is a marker: "DATABASENOTFOUND" gives DatabaseNotFound, "TRUE"
                // continues, anything else gives LatLonNotFound.
                DataTable dt = SQLDBManager.Instance.CheckCoordinateLARFileInDB(LarDatabase, "latitude");
                if (dt.Rows[0][0].ToString() != "DATABASENOTFOUND")
                {
                    if (dt.Rows[0][0].ToString() == "TRUE")
                    {
                        LANVARIO.Map.Manager.ThemeManager.Instance.coordinateFileStatus = CoordinateFileStatus.LatLonFound;
                        // A "FALSE" first cell clears the form's inputs and gives LatLonNotFound;
                        // a null or empty table leaves the LatLonFound status set just above.
                        DataTable dtPointlatlon = SQLDBManager.Instance.CreatePointsFromLatLong(LarDatabase);
                        if (dtPointlatlon != null && dtPointlatlon.Rows.Count > 0)
                        {
                            if (dtPointlatlon.Rows[0][0].ToString() == "FALSE")
                            {
                                LANVARIO.Map.Manager.ThemeManager.Instance.coordinateFileStatus = CoordinateFileStatus.LatLonNotFound;
                                txtFileName.Text = "";
                                txtFilePath.Text = "";
                                cmbColumnList.Items.Clear();
                                cmbColumnList.Text=string.Empty;
                            }  
                            else
                            {
                                // The fixed alias "adoDataTable1" is closed first so the previous
                                // validation's table does not block opening a new one under the
                                // same name.
                                MapInfo.Engine.Session.Current.Catalog.CloseTable("adoDataTable1");
                                tableinfo = new MapInfo.Data.TableInfoAdoNet("adoDataTable1");
                                tableinfo.ReadOnly = false;
                                tableinfo.DataTable = dtPointlatlon;
                                table = MapInfo.Engine.Session.Current.Catalog.OpenTable(tableinfo);

                                connection = new MIConnection();
                                MapInfo.Mapping.FeatureLayer stateLayer = LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.Map.Map.Layers["State"] as MapInfo.Mapping.FeatureLayer;
                                MapInfo.Data.IResultSetFeatureCollection ifeaturecollection = null;

                                try
                                {

                                    if (connection.State != ConnectionState.Open)
                                    {
                                        connection.Close();
                                        connection.Open();
                                    }
                                    command = connection.CreateCommand();

                                    // Only the first row is tested; DPoint takes longitude as x
                                    // and latitude as y, in the map's display coordinate system.
                                    MapInfo.Geometry.Point o = new MapInfo.Geometry.Point(((MapInfo.Mapping.FeatureViewer)this._mapControl.Map.Map).GetDisplayCoordSys(), new MapInfo.Geometry.DPoint(double.Parse(dtPointlatlon.Rows[0]["longitude"].ToString()), double.Parse(dtPointlatlon.Rows[0]["latitude"].ToString())));

                                    // Joins the State layer with the point table and keeps rows
                                    // whose object intersects the test point; one or more results
                                    // means the coordinates fall inside a state.
                                    command.CommandText = "SELECT  " + ((MapInfo.Data.TableInfo)tableinfo).Alias + ".latitude," + ((MapInfo.Data.TableInfo)tableinfo).Alias + ".longitude"
                                         + "  from  " + stateLayer.Alias + "," + ((MapInfo.Data.TableInfo)tableinfo).Alias + "  where MI_Intersects(obj,@MiFeature) = 'true'";
                                    command.Parameters.Add("@MiFeature", o);
                                    
                                    ifeaturecollection = command.ExecuteFeatureCollection();
                                    if (ifeaturecollection.Count > 0)
                                    {
                                        LANVARIO.Map.Manager.ThemeManager.Instance.coordinateFileStatus = CoordinateFileStatus.LatLonFound;
                                    }
                                    else
                                    {
                                        LANVARIO.Map.Manager.ThemeManager.Instance.coordinateFileStatus = CoordinateFileStatus.LatLonNotFound;
                                        txtFileName.Text = "";
                                        txtFilePath.Text = "";
                                        cmbColumnList.Items.Clear();
                                        cmbColumnList.Refresh();
                                    }



                                }
                                catch (Exception ex)
                                {
                                    // Any failure in the spatial check counts as LatLonNotFound,
                                    // but unlike the no-match branch the form's fields are not
                                    // cleared.
                                    ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                                    LANVARIO.Map.Manager.ThemeManager.Instance.coordinateFileStatus = CoordinateFileStatus.LatLonNotFound;
                                }
                                finally
                                {
                                    // Releases the feature collection, command, connection,
                                    // MapInfo table and table info created for the spatial check,
                                    // whether it succeeded or not.
                                    if (ifeaturecollection != null)
                                    {
                                        ifeaturecollection.Clear();
                                        ifeaturecollection.Close();
                                    }
                                    if (command != null)
                                    {
                                        command.Dispose();
                                    }
                                    if (connection != null)
                                    {
                                        connection.Close();
                                        connection.Dispose();
                                    }
                                    if (table != null)
                                    {
                                        table.Close();
                                    }

                                    if (tableinfo != null)
                                    {
                                        tableinfo.Dispose();
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        LANVARIO.Map.Manager.ThemeManager.Instance.coordinateFileStatus = CoordinateFileStatus.LatLonNotFound;
                    }
                }
                else
                {
                    LANVARIO.Map.Manager.ThemeManager.Instance.coordinateFileStatus = CoordinateFileStatus.DatabaseNotFound;
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // Releases objects created before an exception escaped outside the inner try, for
                // example the table opened before the inner block began.
                if (command != null)
                {
                    command.Dispose();
                }
                if (connection != null)
                {
                    connection.Close();
                    connection.Dispose();
                }
                if (table != null)
                {
                    table.Close();
                }

                if (tableinfo != null)
                {
                    tableinfo.Dispose();
                }
            }
            return LANVARIO.Map.Manager.ThemeManager.Instance.coordinateFileStatus;
        }


        /// <summary>
        /// Keeps only ASCII digits, letters and '_' in order: "My File-2.dat" gives "MyFile2dat".
        /// Empty input returns an empty string; a null input throws when the loop starts.
        /// </summary>
        public static string RemoveSpecialCharacters(string str)
        {
            StringBuilder sb = new StringBuilder();
            foreach (char c in str)
            {
                if ((c >= '0' && c <= '9') || (c >= 'A' && c <= 'Z') || (c >= 'a' && c <= 'z') || c == '_')
                {
                    sb.Append(c);
                }
            }
            return sb.ToString();
        }
    }
}
