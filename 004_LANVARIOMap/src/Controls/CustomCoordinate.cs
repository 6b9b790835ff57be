/*
 * A user control that lists the custom coordinate files stored in the database in a tree and lets
 * the user open a file's style for modification or delete it. It also builds point layers on the
 * map from the files' stored points. PopulateCoordinateFile reloads a cached DataTable of files
 * and rebuilds the tree nodes from it. The constructor, the Load event and the map control's
 * RefreshFile event all call it, and the delete and layer-building code read that cache, so it
 * must be filled first. Symbol styles come from per-user settings stored as XML, or else from the
 * file's own style string, and transparency percentages become colour alpha values. A small
 * ToolTip subclass is defined here too; it makes a tip show again each time the mouse enters a
 * control.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;
using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Mapping.Legends;
using MapInfo.Styles;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using System.Reflection;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Tooltip that, once a control has a non-empty caption, turns itself off and on whenever the
    /// mouse enters that control.
    /// </summary>
    public class ToolTip : System.Windows.Forms.ToolTip
    {
        public ToolTip()
            : base()
        {
            
        }
        public ToolTip(System.ComponentModel.IContainer components)
            : base(components)
        {
        }

        #region Memebers

        /// <summary>
        /// Hides rather than overrides the base SetToolTip, so this logic runs only when called
        /// through this type. The handler is detached before any reattach, so repeated calls never
        /// stack MouseEnter subscriptions; an empty caption leaves it detached.
        /// </summary>
        public void SetToolTip(Control ctl, string caption)
        {
            ctl.MouseEnter -= new EventHandler(toolTip_MouseEnter);
            base.SetToolTip(ctl, caption);

            if (caption != string.Empty)
            {
                ctl.MouseEnter += new EventHandler(toolTip_MouseEnter);
            }
        }

        private void toolTip_MouseEnter(object sender, EventArgs e)
        {
            // Deactivating and then reactivating resets the tooltip so the tip can appear again on
            // this entry.
            Active = false;
            Active = true;
        }

        #endregion Memebers
    }
    public partial class CustomCoordinate : UserControl
    {
        /// <summary>
        /// Static, so the index of the node last opened for modification is shared by every
        /// instance; written only in btnModify_Click.
        /// </summary>
        internal static int indexLastSelectedFile = -1;

        private MapControl _mapControl { get; set; }
        private MapInfo.Styles.BasePointStyle _defaultSymbolStyle;
        /// <summary>
        /// Transparency percentage of the file last prepared for modification; set by
        /// LoadCustomCoordinatePrefrenceSettings and passed to the modify dialog.
        /// </summary>
        private Double _transparency;
        private CoordinateFileType _coordinateFileType;
        /// <summary>
        /// Id (the node's Name) of the file being modified, used after the list is rebuilt to
        /// select that file's node again.
        /// </summary>
        string CustCoordID = string.Empty;
        /// <summary>
        /// Cached file list. Column 0 is the file name, column 1 its id, column 2 the node image
        /// key, and a column named "style" holds the layer style string. It is null until
        /// PopulateCoordinateFile runs.
        /// </summary>
        DataTable _dtCoordinateFileList = null;

        public CustomCoordinate(MapControl map)
        {
            InitializeComponent();
            _mapControl = map;
            PopulateCoordinateFile();
            // Lets other code reload this list through the map control's RefreshFile event.
            _mapControl.RefreshFile += new RefreshedCustomCoordinateListHandler(CustomCoordinate_RefreshFile);
        }

        /// <summary>
        /// Reloads and redraws the list whenever the map control raises RefreshFile; the event
        /// arguments are not read.
        /// </summary>
        private void CustomCoordinate_RefreshFile(object sender, RefreshedCustomCoordinateListEventArgs e)
        {
            PopulateCoordinateFile();
            listBoxFile.Refresh();
            listBoxFile.Invalidate();
        }

        /// <summary>
        /// Add a Custom Coordinate file
        /// </summary>
        private void btnAdd_Click(object sender, EventArgs e)
        {
            // The dialog is disposed on close, and the list is reloaded only when it returns OK.
            using (AddCustomCoordinateFile frmAddfiles = new AddCustomCoordinateFile(_coordinateFileType, _mapControl, false))
            {
                if (frmAddfiles.ShowDialog() == DialogResult.OK)
                {
                    PopulateCoordinateFile();
                   
                }
            }
        }

        public void PopulateCoordinateFile()
        {
            // Nodes are cleared first, so a null or empty table leaves the list empty rather than
            // stale.
            listBoxFile.Nodes.Clear();
            _dtCoordinateFileList = SQLDBManager.Instance.GetAllCoustomCoordinateFileFromDB(null, 0);

            if (_dtCoordinateFileList != null)
            {
                if (_dtCoordinateFileList.Rows.Count > 0)
                {
                    for (int count = 0; count < _dtCoordinateFileList.Rows.Count; count++)
                    {
                        // Each row becomes a node keyed by its id (column 1) and showing its name
                        // (column 0), with column 2 as image key. btnModify_Click reads these back
                        // as Name, Text and ImageKey.
                        listBoxFile.Nodes.Add(_dtCoordinateFileList.Rows[count][1].ToString(), _dtCoordinateFileList.Rows[count][0].ToString(), _dtCoordinateFileList.Rows[count][2].ToString());
                    }

                    //To load sorted file name :- as per file name load one after one 
                    listBoxFile.Sort();
                }
            }

        }

        /// <summary>
        /// To check existance of Custom Coordinate file 
        /// </summary>
        public bool IsExistCoordinateFile(string FileName)
        {
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));

            bool returnvalue = false;
            try
            {
            
                //Load All Coordinates from DB 
                DataTable dtCoordinateFile = SQLDBManager.Instance.GetAllCoustomCoordinateFileFromDB(null, 0);
                // Single quotes are doubled for DataTable filter syntax: a file named A'B gives
                // NAME='A''B'. A null name searches for an empty name.
                DataRow[] r = dtCoordinateFile.Select("NAME='" + (FileName ?? string.Empty).Replace("'", "''") + "'");
                if (r.Length !=0)
                {
                  returnvalue = true;
                }
                else
                {
                    returnvalue = false;
                }

            }
            catch (Exception ex)
            {
                // Any failure, such as a null table, is handled by the policy and reported as the
                // file not existing.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return returnvalue;
        }

        /// <summary>
        /// Modify the value of custom coordinate base file
        /// </summary>
        private void btnModify_Click(object sender, EventArgs e)
        {
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
            try
            {
                string CustCoordFile = string.Empty;
                string style = string.Empty;

                if (listBoxFile.SelectedNode != null)
                {
                    if (listBoxFile.SelectedNode.Index > -1)
                    {
                        indexLastSelectedFile = listBoxFile.SelectedNode.Index;
                        CustCoordFile = listBoxFile.SelectedNode.Text;
                        style = listBoxFile.SelectedNode.ImageKey;
                        CustCoordID = listBoxFile.SelectedNode.Name.Trim();
                        // Must run before the dialog is built: it sets _transparency and returns
                        // the binary style string the dialog receives.
                        string StyleSetting = LoadCustomCoordinatePrefrenceSettings(CustCoordFile, style);

                        using (ModifyCustomCoordinateFile modifyCustomCoordFile = new ModifyCustomCoordinateFile(CustCoordFile, StyleSetting, CustCoordID, false, _transparency))
                        {
                            modifyCustomCoordFile.ShowDialog();
                            // Runs whatever the dialog result, reloading the list and selecting
                            // the file again by CustCoordID.
                            SelectedModifyCoordinateFile();
                        }
                    }
                }
                else
                {
                    MessageBox.Show("Please select a Custom Coordinate File !");
                }


            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }


        /// <summary>
        /// Rebuilds the list and selects the node whose trimmed Name equals CustCoordID. If several
        /// match, the last one wins; if none match, this method selects nothing.
        /// </summary>
        public void SelectedModifyCoordinateFile()
        {
            PopulateCoordinateFile();
            //// Select the Modified CoordinateFile
            Array.ForEach(listBoxFile.Nodes.OfType<TreeNode>().ToArray(), node =>
            {
                if (node.Name.Trim() == CustCoordID.Trim())
                {
                    listBoxFile.SelectedNode = node;
                    // Index 10 is the image the designer also uses for selected, checked and
                    // unchecked nodes.
                    node.SelectedImageIndex = 10;
                }
            });

        }

        /// <summary>
        /// Delete selected file from DB and remove its layer
        /// </summary>
        private void btnDelete_Click(object sender, EventArgs e)
        {
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));

            try
            {
                string coordinateFileName = string.Empty;
                if (listBoxFile.SelectedNode != null)
                {
                    if (listBoxFile.SelectedNode.Index > -1)
                    {
                        if (DialogResult.OK == MessageBox.Show("Are you sure you wish to delete selected file?", "Delete Confirmation", MessageBoxButtons.OKCancel))
                        {
                            // The node text is column 0 of the cached table, the same column
                            // DeleteTempLayerFromDB matches against.
                            coordinateFileName = listBoxFile.SelectedNode.Text;
                            // DeleteTempLayerFromDB expects the prefixed name and strips the
                            // prefix again to match column 0.
                            string strFileNameWithPath = "CustCoordLayer_" + coordinateFileName;

                            // Must come before PopulateCoordinateFile: the id lookup uses the
                            // cached table, which the reload replaces once the row is gone.
                            DeleteTempLayerFromDB(strFileNameWithPath);

                            // The map layer name used below is the trimmed name with special
                            // characters removed, the same rule CreateAllPointLayer uses when it
                            // creates the layer.
                            PopulateCoordinateFile();
                            listBoxFile.Refresh();
                            listBoxFile.Invalidate();

                            // Delete Temp Layer 
                            DeleteTempPointLayer("CustCoordLayer_" + AddCustomCoordinateFile.RemoveSpecialCharacters(coordinateFileName.TrimEnd()));
                        }
                    }
                }
                else
                {
                    MessageBox.Show("Please select a Custom Coordinate File !");
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Delete Temp Layer To DB
        /// </summary>
        /// <param name="FileName"></param>
        public void DeleteTempLayerFromDB(string FileName)
        {
            string strcustCordId = string.Empty;
            string srtCustCordName_temp = string.Empty;

            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
            try
            {
                if (FileName.Contains("CustCoordLayer_"))
                {
                    // 15 is the length of "CustCoordLayer_", so this leaves the bare file name.
                    srtCustCordName_temp = FileName.Substring(15);
                    // Scans the cached list; if several rows share the name, the id of the last
                    // one is used.
                    for (int i = 0; i < _dtCoordinateFileList.Rows.Count; i++)
                    {
                        if (srtCustCordName_temp == _dtCoordinateFileList.Rows[i][0].ToString())
                        {
                            strcustCordId = _dtCoordinateFileList.Rows[i][1].ToString();
                        }
                    }
                    if (!string.IsNullOrEmpty(strcustCordId))
                    {
                        // Only the first eight characters of the id are passed. An id shorter than
                        // eight throws before the call, and the catch below handles it, so no row
                        // is deleted.
                        SQLDBManager.Instance.DeleteCoustomCoordinateFileInDB(null, strcustCordId.Substring(0, 8));
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }


        /// <summary>
        /// Delete Temp Point Layer
        /// </summary>
        /// <param name="FileName"></param>
        public void DeleteTempPointLayer(string FileName)
        {
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
            try
            {
                string strLayerName = FileName;

                // Only a feature layer found under this exact name is removed, and the legend is
                // refreshed only in that case.
                FeatureLayer fl = _mapControl.Map.Map.Layers[strLayerName] as FeatureLayer;
                if (fl != null)
                {
                    _mapControl.Map.Map.Layers.Remove(fl);
                    _mapControl.RefreshLoadLegend();
                }


                // Each label layer named "Labels" loses its label source of the same name; that
                // source's visibility is turned off and its modifiers cleared before it is
                // removed.
                foreach (LabelLayer labelLayer in _mapControl.Map.Map.Layers.GetMapLayerEnumerator(new FilterByLayerType(LayerType.Label)))
                {
                    if (labelLayer != null && labelLayer.Name == "Labels")
                    {
                        LabelSource labelSource = labelLayer.Sources[strLayerName];
                        if (labelSource != null)
                        {
                            labelSource.DefaultLabelProperties.Visibility.Enabled = false;
                            labelSource.Modifiers.Clear();
                            labelLayer.Sources.Remove(labelSource);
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
        /// Create layer of all row from DB.
        /// </summary>
        /// <param name="visible"></param>
        /// <returns></returns>
        public void CreateAllPointLayer(bool visible)
        {
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
            try
            {


                DataTable dtAllSqlDB = null;
                DataTable tempDataTable_DB = null;
                // created point laye for all other csv file.
                if (_dtCoordinateFileList != null)
                {
                    if (_dtCoordinateFileList.Rows.Count > 0)
                    {
                        // All points for every file come from one query and are split per file
                        // below by CUSTCORDID. With an empty cache no query runs and the loop does
                        // nothing.
                        dtAllSqlDB = SQLDBManager.Instance.GetCustCoordPoint(string.Empty);
                    }
                    for (int i = 0; i < _dtCoordinateFileList.Rows.Count; i++)
                    {

                        // WaitForResponse is called once per file and once per imported row.
                        _mapControl.WaitForResponse();
                        if (dtAllSqlDB != null)
                        {
                            // The id from column 1 is trimmed and quote-escaped for the filter:
                            // A'B gives CUSTCORDID='A''B'.
                            DataRow[] r = dtAllSqlDB.Select("CUSTCORDID='" + _dtCoordinateFileList.Rows[i][1].ToString().TrimEnd().Replace("'", "''") + "'");
                            tempDataTable_DB = new System.Data.DataTable();
                            // Clone copies only the schema, so this table starts empty and
                            // receives just this file's rows.
                            tempDataTable_DB = dtAllSqlDB.Clone();

                            foreach (DataRow rowtorow in r)
                            {
                                tempDataTable_DB.ImportRow((DataRow)rowtorow);
                                _mapControl.WaitForResponse();
                            }

                            // Only files with more than one point get a layer; a file with exactly
                            // one point is skipped.
                            if (tempDataTable_DB.Rows.Count > 1)
                            {
                                string fileName = AddCustomCoordinateFile.RemoveSpecialCharacters(_dtCoordinateFileList.Rows[i][0].ToString().TrimEnd());
                                string strFileNameWithPath = "CustCoordLayer_" + fileName;

                                // Layers that already exist are left as they are, so a second call
                                // only adds the missing ones.
                                if (!(_mapControl.Map.Map.Layers[strFileNameWithPath] is FeatureLayer))
                                {
                                    //Create Points Layer
                                    ThemeManager.Instance.CreateTempPointLayer(_dtCoordinateFileList.Rows[i][0].ToString(), _dtCoordinateFileList.Rows[i]["style"].ToString(), tempDataTable_DB, visible, false, false);

                                    //Load User Settings exists in Database
                                    LoadLayerPreferenceStyle(_mapControl.Map.Map, strFileNameWithPath, _dtCoordinateFileList.Rows[i][0].ToString().TrimEnd(), _dtCoordinateFileList.Rows[i]["style"].ToString().TrimEnd());
                                }
                            }
                        }


                    }
                    if (dtAllSqlDB != null)
                    {
                        // The shared points table is emptied and disposed only after every file
                        // has been processed.
                        dtAllSqlDB.Clear();
                        dtAllSqlDB.Dispose();
                    }

                }

            }
            catch (Exception ex)
            {
                // LoadLayerPreferenceStyle rethrows, so one failing file ends the loop here and
                // the files after it get no layer.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Applies the User settingss on each of opened Layers (CCL & TCL)
        /// </summary>
        /// <param name="map"></param>
        /// <param name="layerName"></param>
        private void LoadLayerPreferenceStyle(MapInfo.Mapping.Map map, string layerAlias, string layerName, string layerstringstyle)
        {
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));

            try
            {

                LayerManager objManager = new LayerManager(map);

                //if this layer is a framework layer, get rid of it.
                string framework = layerAlias;
                if (framework.StartsWith("CustCoordLayer_"))
                {
                    framework = framework.Substring("CustCoordLayer_".Length);
                }

                //Load User Preferences
                System.Data.DataTable dtSettings = SQLDBManager.Instance.GetUserSettings(_mapControl.CurrentUser.Id, layerName);

                //SetupLayerPreferences
                FeatureStyleModifier styleModifier = null;
                FeatureLayer featLayer = map.Layers[layerAlias] as FeatureLayer;

                if (featLayer != null)
                {
                    CompositeStyle style = null;

                    // A stored settings row holds CustomCordSymbolSetting XML in its first column.
                    // With no row, the file's own style string and the map's default transparency
                    // are used instead.
                    if (dtSettings != null && dtSettings.Rows.Count > 0)
                    {
                        string settingString = dtSettings.Rows[0][0].ToString();

                        // An empty setting text, or an empty FontStyleString, leaves style null,
                        // so the layer keeps its current modifiers.
                        if (!String.IsNullOrEmpty(settingString))
                        {
                            settingString = settingString.Replace("&#x1", "");

                            CustomCordSymbolSetting cs = null;
                            using (var stream = new MemoryStream(MapState.StringToUTF8ByteArray(settingString)))
                            {
                                XmlSerializer sz = new XmlSerializer(typeof(CustomCordSymbolSetting));
                                cs = (CustomCordSymbolSetting)sz.Deserialize(stream);
                                stream.Flush();
                                stream.Close();
                            }

                            if (cs != null &&
                                !String.IsNullOrEmpty(cs.FontStyleString))
                            {
                                style = ThemeManager.Instance.GetCustCordPointStyle(cs.FontStyleString);

                                if (style != null)
                                {
                                    // Only percentages from 0 to 100 change the alpha; any other
                                    // value keeps the style's own colour alpha.
                                    if ((cs != null) && ((cs.Transparency >= 0) && (cs.Transparency <= 100)))
                                    {
                                        // Percentage to alpha: 30 gives (100 - 30) * 2.55 = 178.5,
                                        // rounded up to 179; 0 gives 255 (opaque) and 100 gives 0.
                                        double opacity = ((100.00 - cs.Transparency) * 2.55);
                                        opacity = Math.Ceiling(opacity);
                                        style.SymbolStyle.Color = Color.FromArgb(Convert.ToInt32(opacity), style.SymbolStyle.Color);
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        style = ThemeManager.Instance.GetCustCordPointStyle(layerstringstyle);
                        if (style != null)
                        {
                            // The default transparency goes through the same percentage-to-alpha
                            // formula.
                            if (ThemeManager.Instance.MapControl.DefaultCustCoordSymbolStyle.Transparency <= 100)
                            {
                                double opacity = ((100.00 - ThemeManager.Instance.MapControl.DefaultCustCoordSymbolStyle.Transparency) * 2.55);
                                opacity = Math.Ceiling(opacity);
                                style.SymbolStyle.Color = Color.FromArgb(Convert.ToInt32(opacity), style.SymbolStyle.Color);
                            }
                        }


                    }

                    if (style != null)
                    {
                        styleModifier = new FeatureOverrideStyleModifier(layerAlias, style);
                    }

                    if (styleModifier != null)
                    {
                        // Override styles and all modifiers are removed first, so the new override
                        // becomes the layer's only modifier.
                        objManager.RemoveLayerOverrideStyles(featLayer);
                        featLayer.Modifiers.Clear();
                        featLayer.Modifiers.Append(styleModifier);
                    }
                    if (dtSettings != null)
                    {
                        dtSettings.Clear();
                        dtSettings.Dispose();
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                // Rethrows after the policy runs, so the caller sees the failure.
                throw;
            }
        }

      
      
       
        /// <summary>
        /// Looks up the current user's stored settings under this name and returns the symbol as a
        /// binary style string. It also sets _defaultSymbolStyle and _transparency for
        /// btnModify_Click and, when settings exist, replaces custcordSettings on the ThemeManager
        /// singleton.
        /// </summary>
        private string LoadCustomCoordinatePrefrenceSettings(string Openlayer, string PointLayerStyle)
        {
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));

            try
            {

                MapInfo.Mapping.FeatureLayer layer = _mapControl.Map.Map.Layers[Openlayer] as MapInfo.Mapping.FeatureLayer;
                string settingString = String.Empty;
                DataTable dtSettings = null;

                dtSettings = SQLDBManager.Instance.GetUserSettings(_mapControl.CurrentUser.Id, Openlayer);

                if (dtSettings != null && dtSettings.Rows.Count > 0)
                {
                    settingString = dtSettings.Rows[0][0].ToString();
                }

                // With no stored settings, the node's style string gives the symbol and
                // transparency resets to 0.
                if (String.IsNullOrEmpty(settingString) == true)
                {
                    MapInfo.Styles.CompositeStyle pointStyle = ThemeManager.Instance.GetCustCordPointStyle(PointLayerStyle);
                    _defaultSymbolStyle = pointStyle.SymbolStyle;
                    _transparency = 0;
                }
                else
                {
                    settingString = settingString.Replace("&#x1", "");
                    // Cleared before parsing, so a failed deserialize leaves it null rather than
                    // holding an earlier file's settings.
                    ThemeManager.Instance.custcordSettings = null;
                    using (var stream = new MemoryStream(MapState.StringToUTF8ByteArray(settingString)))
                    {
                        XmlSerializer sz = new XmlSerializer(typeof(CustomCordSymbolSetting));
                        ThemeManager.Instance.custcordSettings = (CustomCordSymbolSetting)sz.Deserialize(stream);
                        stream.Flush();
                        stream.Close();
                    }


                    if (ThemeManager.Instance.custcordSettings != null)
                    {
                        MapInfo.Styles.CompositeStyle cs = ThemeManager.Instance.GetCustCordPointStyle(ThemeManager.Instance.custcordSettings.FontStyleString);
                        _defaultSymbolStyle = cs.SymbolStyle;
                        _transparency = ThemeManager.Instance.custcordSettings.Transparency;
                    }

                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }
            // If the stored settings parse to null, the symbol kept from an earlier call is what
            // gets returned.
            return _defaultSymbolStyle.ToString(MapInfo.Styles.StyleStringType.Binary).ToString();
        }
        
        /// <summary>
        /// Reloads the list when the control loads, in addition to the load done in the
        /// constructor.
        /// </summary>
        private void CustomCoordinate_Load(object sender, EventArgs e)
        {
            PopulateCoordinateFile();
        }
    }
}
