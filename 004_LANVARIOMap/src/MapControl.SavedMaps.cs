/*
 * Resets the map control to the user's default map, manages the per-user last saved and temporary
 * saved map records, reloads the map after a filter change, and rebuilds the layer selection tree.
 * LoadDefaultMap() clears overlays and thematics, then calls LoadDefaultMap(true), which
 * reinitializes defaults, opens the default workspace map and applies map configuration XML taken
 * from stored user settings or, when none is stored, from mapconfig.xml in MapAppPath. State is
 * shared through singletons (ThemeManager.Instance, CustomLabelHelper.Instance, MapState,
 * ConstantHelper statics) and through fields of this partial class such as tempSavedMapID,
 * lastSavedMapID and doc. SaveLastSavedMap sets lastSavedMapID and RenameSavedMap renames the map
 * held in tempSavedMapID, and IsMapChanged compares the two. Most public methods send exceptions
 * to the "ExceptionPolicy" handler instead of letting them propagate.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;

using MapInfo.Mapping;
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Tools;
using MapInfo.Styles;

using MapInfo.Windows;
using MapInfo.Windows.Dialogs;

using LANVARIO.Map.Events;
using LANVARIO.Map.Manager;
using System.Xml;
using LANVARIO.Map.Entities;
using System.Reflection;
using LANVARIO.Map.Controls;
using LANVARIO.Map.View;
using Microsoft.Practices.EnterpriseLibrary.Logging;

using MapControl = MapInfo.Windows.Controls.MapControl;
using TreeViewCheckMode = MapInfo.Windows.Controls.CheckMode;
using Point = System.Drawing.Point;

namespace LANVARIO.Map
{
    public partial class MapControl : UserControl
    {
        /// <summary>
        /// Full reset to the default map. It clears what the previous map left behind, opens the
        /// default map through LoadDefaultMap(true), and then rebuilds grid atlas, branch and
        /// thematic defaults that depend on the newly opened map's bounds and settings.
        /// </summary>
        public void LoadDefaultMap()
        {
            try
            {
                this.LastLARType = DefaultLar.LARType;
                // LoadDefaultMap(true) reads MapAppPath to find mapconfig.xml when no
                // configuration is stored, so this must be set before the call below.
                this.MapAppPath = Application.StartupPath;
                CustomLabelHelper.Instance.StateOfForm.MapView = true;

                // With every premium session flag false, RefreshMap reselects no premium mapping
                // control until a session is started again.
                IsPremiumBranchLocationMapSession = false;
                IsPremiumGridAtlasMapSession = false;
                IsPremiumAssessmentMapSession = false;
                IsPremiumTimeScaleMapSession = false;
                MapToolControl.ShowHidePMMControls(CurrentUser.IsPremimumMapLicensned);
                IsLayerControlLayerOptionsLinkClicked = true;

                // Custom areas, labels and every thematic are cleared before the default map
                // opens, so no overlay from the previous map carries over.
                mapConfigSettingForm1.CleanCustomArea();
                mapConfigSettingForm1.CleanLabelsFromMap();
                mapConfigSettingForm1.CleanPieThematicfromMap();
                mapConfigSettingForm1.CleanRangeThematicfromMap();

                mapConfigSettingForm1.CleanDotDensityThematicfromMap();
                mapConfigSettingForm1.CleanThematicOverlayfromMap();

                // The census year is applied to the settings form before the default map and data
                // trees are loaded.
                mapConfigSettingForm1.CensusYear = DefaultLar.CensusYear;
                LoadDefaultMap(true);

                LoadDefaultActiveMapTool();

                this.IsLegendVisible = this.IsDefaultLegendVisibile;
                ShowLegendBar();

                IsCoordinateFilePopulate = false;
                // The default range theme is recorded only when both the element and its source
                // are set and the aggregate expression lookup returns at least one row. Otherwise
                // the ConstantHelper values keep whatever they held before.
                if (!string.IsNullOrEmpty(DefaultThematicDataElement) && !string.IsNullOrEmpty(DefaultThematicDataElementSource))
                {
                    DataTable dtAggrExpr = SQLDBManager.Instance.GetDemogVarsAggregateExpr(DefaultThematicDataElement, DefaultThematicDataElementSource);
                    
                    if (dtAggrExpr != null && dtAggrExpr.Rows.Count > 0)
                    {
                        ConstantHelper.DEFAULTRANGEDTHEMEFILTER = DefaultThematicDataElement;
                        ConstantHelper.DEFAULRANGETABLE = DefaultThematicDataElementSource;
                        ConstantHelper.DEFAULTRANGEAGGEXPR = dtAggrExpr.Rows[0]["AggregateExpr"].ToString();
                        ConstantHelper.DEFAULRANGEPARENTPATH = dtAggrExpr.Rows[0]["ParentID"].ToString();
                        // Only the first backslash-separated segment is kept as the parent. For
                        // example, a ParentID of "A\B\C" stores "A\B\C" as the path and "A" as the
                        // parent, and a value with no backslash is stored whole in both.
                        ConstantHelper.DEFAULRANGEPARENT = dtAggrExpr.Rows[0]["ParentID"].ToString().Split('\\')[0].ToString();
                    }
                }
                
                mapConfigSettingForm1.SetDefaultMapConfigSettings();

                if (pbw != null)
                {
                    pbw.DefaultSelection(true);
                }
                mapConfigSettingForm1.LoadDefaultDatalabel();
                mapConfigSettingForm1.LoadDefaultLocationMapSetting();
                mapConfigSettingForm1.LoadDefaultRangeSetting();
                mapConfigSettingForm1.LoadDefaultOverlaySetting();
                mapConfigSettingForm1.LoadDefaultDotDensitySetting();
                mapConfigSettingForm1.LoadDefaltPieSetting();

                // These theme manager settings are cleared so the pie, branch peer and grid atlas
                // state of the previous map is not reused.
                ThemeManager.Instance.ThemePieFillStyle = null;
                ThemeManager.Instance.branchPeerMappingFilters = null;
                ThemeManager.Instance.IsModifyGridApply = GridAtlasApplyPrefrence.Default;
                Color borderLineColor = new Color();
                // The default grid border colour is stored as an "R,G,B" string. For example, "0,
                // 128, 255" becomes Color.FromArgb(0,128,255). Any other number of parts leaves
                // borderLineColor at its default value, and a non-numeric part throws, which the
                // outer catch handles by skipping the rest of the reset.
                string[] colorArray = LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineColor.Split(',');
                if (colorArray != null && colorArray.Length == 3)
                {
                    borderLineColor = Color.FromArgb(Convert.ToInt32(colorArray[0].Trim()), Convert.ToInt32(colorArray[1].Trim()), Convert.ToInt32(colorArray[2].Trim()));
                }
                // A transparent interior lets grid panels draw only their border lines over the
                // map.
                SimpleInterior noBrushInterior = new SimpleInterior();
                noBrushInterior.Transparent = true;
                // The stored unit is an int. It matches LineWidthUnit.Pixel for pixels, and every
                // other value is treated as points.
                LineWidthUnit linewidthUnit = (LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineWidthUnitType == (int)LineWidthUnit.Pixel) ? LineWidthUnit.Pixel : LineWidthUnit.Point;
                var areaStyle = new AreaStyle(new SimpleLineStyle(
                 new LineWidth(LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineWidth, linewidthUnit),
                 LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineStyle, borderLineColor),
                noBrushInterior);
                
                // Rows and columns both use DefaultNumberGridPanels, and each panel's size is
                // grid1's size divided by that count. For example, grid1 at 900 by 600 with 3
                // panels gives panels of 300 by 200.
                DefaultGridAtlasMapping = new GridAtlas();
                DefaultGridAtlasMapping.Col = DefaultNumberGridPanels;
                DefaultGridAtlasMapping.Row = DefaultNumberGridPanels;
                DefaultGridAtlasMapping.Width = grid1.Width / DefaultGridAtlasMapping.Col;
                DefaultGridAtlasMapping.Height = grid1.Height / DefaultGridAtlasMapping.Row;
                // The bounds are taken from the map view that LoadDefaultMap(true) set above, so
                // the grid covers the default view.
                DefaultGridAtlasMapping.Bounds = map.Map.Bounds;
                DefaultGridAtlasMapping.ShowGridLabels = LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.IsGridPanelNumbersVisibile;
                DefaultGridAtlasMapping.LineColor = borderLineColor;
                DefaultGridAtlasMapping.LineWidth = 1;
                DefaultGridAtlasMapping.LineType = 0;
                DefaultGridAtlasMapping.LineOpacity = 1;
                DefaultGridAtlasMapping.LineStyle = areaStyle;
                DefaultGridAtlasMapping.HorizontalGridValue = "F";
                DefaultGridAtlasMapping.VerticalGridValue = "6";

                // The branch file list is emptied before being handed to the new branch location
                // map, so that map starts with no files. HideBranchMapLayer later walks this same
                // list.
                Custom_coordinate_Branch.SelectedbranchFileList.Clear();
                BLMcntrl = new PMMBranchLocationMap(Custom_coordinate_Branch.SelectedbranchFileList);

                pmmTimeScaleMaps = null;

                // These steps run after the map is open: the branch wizard filters are cleared,
                // the thematic layer is rebuilt, labels are added, and the saved map list and the
                // "Map1" name are shown with clipping turned off.
                ClearBranchMappingWizard();
                _tabFileManager.CreateThematicLayer();
                AddAutoLabelSource();
                DisplaySavedMapList();
                DisplaySavedMapName("Map1");
                ClipRegionOnOff(false);
                mapConfigSettingForm1.LoadCurrentFileNode();

                LANVARIO.Map.Manager.ThemeManager.Instance._PieFrameThemeCurrentSettings = null;
            }
            catch (Exception ex)
            {
                // An exception anywhere above ends the reset at that step. It is only passed to
                // the policy, and no message box is shown.
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, @"ExceptionPolicy");
            }
        }

        /// <summary>
        /// Replaces the user's last saved map with a snapshot of the current map. Names are per
        /// user, so Id 42 gives "lastSavedMap_42_" and "tempSavedMap_42_". The temp map is also
        /// deleted only when tmpMapdeleted is true.
        /// </summary>
        public void SaveLastSavedMap(bool tmpMapdeleted)
        {
            lastSavedMapName = "lastSavedMap_" + CurrentUser.Id.ToString() + "_";
            tmpSavedMapName = "tempSavedMap_" + CurrentUser.Id.ToString() + "_";

            //delete saved map
            DeleteMapByMapName(lastSavedMapName);

            //delete tmp saved map
            if (tmpMapdeleted)
            {
                DeleteMapByMapName(tmpSavedMapName);
            }

            // The new record's ID becomes lastSavedMapID, which IsMapChanged compares with
            // tempSavedMapID.
            lastSavedMapID = SaveMapOrPrintLayout(@"Maps\" + lastSavedMapName, SavedMapType.SavedMap);

            //set as saved map is not part of last tmo map
            SetMapAsTempMap(lastSavedMapID, 1);

            
            // The saved map list is reloaded so it shows the replaced entry.
            DisplaySavedMapList();
        }

        /// <summary>
        /// Asks for a name through the save-map dialog event and gives that name to the map record
        /// held in tempSavedMapID.
        /// </summary>
        public void RenameSavedMap()
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            string fileName = "";

            ShowFileDialogEventArgs eventArgs = new ShowFileDialogEventArgs();
            eventArgs.Mode = DialogMode.Save;
            eventArgs.Type = DialogType.Map;
            eventArgs.FilePath = string.Empty;
            // The handler of this event fills IsOK and FilePath. If the dialog is cancelled,
            // nothing else happens.
            OnShowFileDialog(eventArgs);

            if (eventArgs.IsOK)
            {
                if (String.IsNullOrEmpty(eventArgs.FilePath))
                {
                    MessageBox.Show("No name was specified for the map/print layout", "Save Map",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

                // The chosen path is split into a name and a folder. For example, "Maps\Region\Q1"
                // gives the name "Q1" in folder "Maps\Region", which is mapped to a virtual folder
                // ID for the lookup.
                fileName = Path.GetFileName( eventArgs.FilePath);
                string mapPath = Path.GetDirectoryName(eventArgs.FilePath);
                int vfID = _workspaceManager.GetSavedMapVirtualFolderID(mapPath);
                int mapID = SQLDBManager.Instance.GetSavedMapIDFromDB(vfID, fileName, SavedMapType.SavedMap);

                // A saved map that already has this name in the folder is deleted before the
                // rename. The delete call is given only the name.
                if (mapID > 0) //delete if already exist
                {
                    DeleteMapByMapName(fileName);                    
                }                

                SQLDBManager.Instance.RenameSavedMap(fileName, tempSavedMapID);
            }
        }

        public bool IsMapChanged()
        {
            // The comparison of the temporary and last saved map records is done by SQLDBManager.
            return SQLDBManager.Instance.IsMapChanged( tempSavedMapID,  lastSavedMapID);
        }

        public bool DeleteMapByMapName(string SavedMapName)
        {
            return SQLDBManager.Instance.DeleteMapByMapName(SavedMapName);
        }

        public bool SetMapAsTempMap(int SavedMapID, int IsTmpMap)
        {
            // IsTmpMap is an int flag. SaveLastSavedMap passes 1 for the record it has just saved.
            return SQLDBManager.Instance.SetMapAsTempMap(SavedMapID, IsTmpMap);
        }
        /// <summary>
        /// Restores the active map tool named in the saved map. If the stored tool name is null or
        /// empty, nothing is changed.
        /// </summary>
        private void LoadDefaultActiveMapTool()
        {
            //Set default active map tool from saved map.
            if (!string.IsNullOrEmpty(ThemeManager.Instance.DefaultSavedActiveTool))
            {
                // The cleaned name is used both to select the tool and as the theme manager's
                // default tool name, so the two stay the same.
                DefaultSavedActiveMapTool = AddCustomCoordinateFile.RemoveSpecialCharacters(ThemeManager.Instance.DefaultSavedActiveTool);
                LANVARIO.Map.Manager.ThemeManager.Instance.DefaultActiveMapToolName = DefaultSavedActiveMapTool;

                SetMapTool(DefaultSavedActiveMapTool);

                //grey map tool from map tool bar
                MapToolControl.DisableMapTool(DefaultSavedActiveMapTool, false);
            }            
        }
        /// <summary>
        /// Resets every branch mapping wizard filter held in ThemeManager. Strings become empty,
        /// the selected branch location becomes -1, the bank type becomes null, and the graduated
        /// symbol and all-checked flags become true. A fresh display option step is then created.
        /// </summary>
        private void ClearBranchMappingWizard()
        {
            LANVARIO.Map.Manager.ThemeManager.Instance.databaseName = string.Empty;
            LANVARIO.Map.Manager.ThemeManager.Instance.tableName = string.Empty;
            LANVARIO.Map.Manager.ThemeManager.Instance.searchWhere = string.Empty;
            LANVARIO.Map.Manager.ThemeManager.Instance.bankTypeSelected = string.Empty;
            LANVARIO.Map.Manager.ThemeManager.Instance.branchDepositAmtOperator = string.Empty;
            LANVARIO.Map.Manager.ThemeManager.Instance.LeftAmount = string.Empty;
            LANVARIO.Map.Manager.ThemeManager.Instance.RightAmount = string.Empty;
            LANVARIO.Map.Manager.ThemeManager.Instance.getSelectedBranchLocation = -1;
            LANVARIO.Map.Manager.ThemeManager.Instance.instituteType = String.Empty;
            LANVARIO.Map.Manager.ThemeManager.Instance.InstitutionsIds = String.Empty;
            LANVARIO.Map.Manager.ThemeManager.Instance.HoldingssIds = String.Empty;
            LANVARIO.Map.Manager.ThemeManager.Instance.parentPath = String.Empty;
            LANVARIO.Map.Manager.ThemeManager.Instance.branchBankType = null;
            LANVARIO.Map.Manager.ThemeManager.Instance.showGraduatedSymbol = true;
            LANVARIO.Map.Manager.ThemeManager.Instance.isSpecificInstAllChecked = true;
            LANVARIO.Map.Manager.ThemeManager.Instance.unselectedIds = string.Empty;  
            LANVARIO.Map.Manager.ThemeManager.Instance.branchInstituteIds = string.Empty;

            bmwStep2 = new BranchMappingWizardDisplayOption();
        }
        /// <summary>
        /// Opens the user's default map. When initProperty is true, it first reinitializes
        /// defaults, years and data trees, then applies layer preferences, configuration XML and
        /// the initial view. The tool strip layout below runs even if opening fails.
        /// </summary>
        public void LoadDefaultMap(bool initProperty)
        {
            // The wait cursor is restored in the finally block, whether the load succeeds or
            // throws.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                if (initProperty)
                {
                    InitDefaultSetting();
                    // The branch location map is rebuilt from SelectedBranchFile after
                    // InitDefaultSetting has run.
                    BLMcntrl = new PMMBranchLocationMap(SelectedBranchFile);

                    LastCensusYear = DefaultCensusYear;
                    LastActivityYear = DefaultActivityYear;
                    #region Initialzing Datatrees for Assessment Area and Data Tree

                    // Start Data Trees population on backgound threads
                    mapConfigSettingForm1.StartThreadsForAssessmentDataTree(DefaultCensusYear,true);
                    mapConfigSettingForm1.StartThreadsForDataTree(DefaultCensusYear);

                    // The data trees are filled on background threads started just above. The
                    // assessment areas for the same default census year are then read here.
                    mapConfigSettingForm1.GetAssessmentAreaFromDB(DefaultCensusYear,true);

                    #endregion
                    SaveLastSetting();
                }

                // If the default map fails to open, only a message is shown. No configuration is
                // applied and the view is not set.
                if (!_workspaceManager.OpenDefaultMap(CurrentUser.Id))
                {
                    MessageBox.Show("Open Default Map Failed");
                }
                else
                {
                    SetCurrentLARFilterText();
                    // A stored setting that fails to parse still comes back as a non-null, empty
                    // document. The mapconfig.xml fallback is used only when no stored text
                    // exists.
                    doc = GetmapConfigSettingFromDB();
                    if (doc == null)
                    {
                        doc = new XmlDocument();
                        // With no resolver, loading the file does not fetch external DTDs or
                        // entities.
                        doc.XmlResolver = null;
                        doc.Load(Path.Combine(MapAppPath, "mapconfig.xml"));
                    }

                    // Layer preferences are applied to the map before the configuration document
                    // is loaded.
                    _workspaceManager.LoadLayerPrefrenceSettings(map.Map);
                    if (!_mapConfigFileManager.LoadConfigurationfile(doc))
                    {
                        MessageBox.Show("Unable to load mapconfig.xml file");
                    }
                    map.Map.DrawingAttributes.EnableTranslucency = true;


                    // When the entire map width is under 65, the whole map is shown. Otherwise the
                    // view is centred on DefaultZoomCenter, with its Zoom value taken as a width
                    // in miles.
                    if (_workspaceManager.GetEntireMapWidth() < 65)
                    {
                        _workspaceManager.ViewEntireMap();
                    }
                    else
                    {
                        MapInfo.Geometry.DPoint defaultPoint = new DPoint(DefaultZoomCenter.Longitude, DefaultZoomCenter.Latitude);
                        this.Map.Map.SetView(defaultPoint, Map.Map.GetDisplayCoordSys(), new Distance(DefaultZoomCenter.Zoom, DistanceUnit.Mile));
                    }
                    // The centre and zoom are captured after the view is set, so they record the
                    // licensed default view.
                    licensedMapAreaCenter = map.Map.Center;
                    licensedMapAreaZoom = map.Map.Zoom;
                    
                    
                    // The result-set envelope is reset to the current bounds in the map's display
                    // coordinate system.
                    MapState.currentResultSetFeatureCollection = new Envelope(map.Map.GetDisplayCoordSys(), map.Map.Bounds);

                    _shapeManager.CreateUserDefinedToolStyles(DefaultUserDefinedFeaturesStyle);
                    _shapeManager.CreateCosmeticLayer();
                    // The custom coordinate options object is created once and reused on later
                    // loads.
                    if (ThemeManager.Instance._customCoordinate == null)
                    {
                        ThemeManager.Instance._customCoordinate = new OptionCustomCoordinate(this);
                    }
                    AddAutoLabelSource();
                }
                // The tool strips are laid out so the PMM strip sits at the right edge and the
                // main strip fills the rest. For example, a control 800 wide with a 200 wide PMM
                // strip gives a main strip 600 wide and puts the PMM strip at x = 600.
                if (MapToolControl != null)
                {
                    var mapToolSrtip1 = MapToolControl.Controls.Find("mapToolStrip", true);
                    var mapToolStrip2 = MapToolControl.Controls.Find("PMMmapToolStrip", true);

                    if (mapToolSrtip1.Length > 0)
                    {
                        mapToolSrtip1[0].Width = MapToolControl.Width - mapToolStrip2[0].Width;
                        mapToolSrtip1[0].Height = MapToolControl.Height;
                    }

                    if (mapToolStrip2.Length > 0)
                    {
                        mapToolStrip2[0].Location = new Point(MapToolControl.Width - mapToolStrip2[0].Width, mapToolStrip2[0].Location.Y);
                        mapToolStrip2[0].Height = MapToolControl.Height;
                    }
                }
            }
            catch (Exception ex)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, @"ExceptionPolicy");
                // Unlike LoadDefaultMap(), a failure here is also shown to the user.
                MessageBox.Show("Open Default Map Exception: " + ex.Message);
            }
            finally
            {
                System.Windows.Forms.Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// Reads the user's "PTL" setting from the first column of the first row and parses it as
        /// XML. It assigns the result to the doc field as well as returning it, and returns null
        /// when no non-empty text is stored.
        /// </summary>
        public XmlDocument GetmapConfigSettingFromDB()
        {
            string str = string.Empty;

            doc = null;

            DataTable result = null;

            result = SQLDBManager.Instance.GetUserSettings(CurrentUser.Id, "PTL");

            if (result != null && result.Rows.Count > 0)
            {
                str = result.Rows[0][0].ToString();
            }

            if (!String.IsNullOrEmpty(str))
            {
                doc = new XmlDocument();
                doc.XmlResolver = null;
                // The string length only sets the initial capacity. The stream grows if the
                // written text is longer.
                using (Stream s = new MemoryStream(str.Length))
                {
                    try
                    {
                        StreamWriter sw = new StreamWriter(s);
                        sw.Write(str);
                        sw.Flush();
                        // The writer leaves the stream at its end, so the position is rewound
                        // before XmlDocument reads it.
                        s.Position = 0;
                        doc.Load(s);
                    }
                    catch (Exception ex)
                    {
                        // A parse failure is only logged, and the caller receives the empty
                        // document created above.
                        Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, @"ExceptionPolicy");
                    }
                    finally
                    {
                        if (s != null)
                        {
                            s.Flush();
                            s.Close();
                        }
                    }
                }
            }

            return doc;
        }

        /// <summary>
        /// Reloads the map after the LAR filter changes. It drops the current LAR layer, lets
        /// listeners react, reinitializes defaults, then restores or hides premium mapping views
        /// and redraws the area type chosen on the form.
        /// </summary>
        public void RefreshMap()
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                FeatureLayer larLayer = GetCurrentLARLayer();
                if (larLayer != null)
                {
                    // The old LAR layer is removed before the refresh event, so handlers see the
                    // map without it.
                    this.Map.Map.Layers.Remove(larLayer);
                }

                RefreshMapClickedEventArgs eventArgs = new RefreshMapClickedEventArgs();
                OnRefreshMapClicked(eventArgs);

                SystemFilterChanged();

                InitDefaultSetting();

                pmmTimeScaleMaps = new PMMTimeScaleMap();
                MapToolControl.ShowHidePMMControls(CurrentUser.IsPremimumMapLicensned);
                
                // With a premium licence, each premium view that was active before the change is
                // selected again so it is rebuilt for the new LAR. Without a licence, every
                // premium layer is hidden and the legend is reloaded.
                if (CurrentUser.IsPremimumMapLicensned)
                {
                    //Before LAR change, if user was tracking PMM, view PMM with new LAR
                    if (IsPremiumGridAtlasMapSession)
                    {
                       MapToolControl.SelectPMMControl("_gridAtlasMap");
                    }
                    if (IsPremiumBranchLocationMapSession)
                    {
                        MapToolControl.SelectPMMControl("_branchLocationMap");
                    }
                    if (IsPremiumTimeScaleMapSession)
                    {
                        MapToolControl.SelectPMMControl("_timeIntervalMaps");
                    }
                    if (IsPremiumAssessmentMapSession)
                    {
                        MapToolControl.SelectPMMControl("_assesmentAreaMaps");
                    }
                    if (IsPremiumTimeScaleMapSession && pmmTimeScaleMaps != null)
                    {
                        // pmmTimeScaleMaps was just recreated, so its date field list is filled
                        // again here.
                        pmmTimeScaleMaps.FillTimeScaleDateFieldList(true);
                       
                    }
                }
                else
                {
                    RemovePreminumMappingModule();
                    HideTimeScaleLayer();
                    HideGridAtlasMap();
                    HideBranchMapLayer();
                    HideAssessmentLayer();
                    RefreshLoadLegend();
                }
                mapConfigSettingForm1.CensusYear = DefaultLar.CensusYear;
               
                // The stored radio button name selects which area is redrawn. Any other value
                // redraws no area.
                if (CustomLabelHelper.Instance.StateOfForm.DataFileDisplay == "radioBtnCurrentFile")
                {
                    CurrentFileAreaRefreshMap(DefaultCensusYear, DefaultActivityYear);
                }

                else if (CustomLabelHelper.Instance.StateOfForm.DataFileDisplay == "radioBtnUserDefineAssessment")
                {
                    AssessmenteAreaRefreshMap(DefaultCensusYear, DefaultActivityYear);
                }
                else if (CustomLabelHelper.Instance.StateOfForm.DataFileDisplay == "radioBtnCustomArea")
                {
                    CustomAreaRefreshMap(DefaultCensusYear, DefaultActivityYear);
                }
                SetCurrentLARFilterText();
                

                if (isViewEntireMapAreaChange)
                {
                    ViewEntireMapArea();
                }
                CustomLabelHelper.Instance.ShowLabelToolTip();

            }
            catch (Exception ex)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, @"ExceptionPolicy");
                MessageBox.Show("Refresh Map Exception: " + ex.Message);
            }
        }

        /// <summary>
        /// Only disables the assessment layer. The layer stays in the map.
        /// </summary>
        private void HideAssessmentLayer()
        {
            FeatureLayer assessmentLayer = (FeatureLayer)LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.Map.Map.Layers["LANVARIOAllTractAssessmentLayer"];
            if (assessmentLayer != null)
            {
                assessmentLayer.Enabled = false;
            }
        }

        /// <summary>
        /// Disables the branch radius layer and the custom coordinate layer of each selected branch
        /// file, along with that layer's labels.
        /// </summary>
        private void HideBranchMapLayer()
        {
            FeatureLayer branchRadiusLayer = (FeatureLayer)LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.Map.Map.Layers["BranchLocationMapRadius"];
            if (branchRadiusLayer != null)
            {
                branchRadiusLayer.Enabled = false;
            }

            foreach (KeyValuePair<string, LayerVisiblePrefrence> layerVisiblePref in Custom_coordinate_Branch.SelectedbranchFileList)
            {
                // The TrimEnd call with an empty char array removes trailing whitespace. For
                // example, a key of "Branches " becomes "Branches" before special characters are
                // removed and the "CustCoordLayer_" prefix is added.
                string file = AddCustomCoordinateFile.RemoveSpecialCharacters(layerVisiblePref.Key.TrimEnd(new char[] { }));
                string customCoordinateLayerName = "CustCoordLayer_"+ file;

                FeatureLayer customCordinateLayer = LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.Map.Map.Layers[customCoordinateLayerName] as FeatureLayer;
                if (customCordinateLayer != null)
                {
                    customCordinateLayer.Enabled = false;
                    LayerManager lm = new LayerManager(Map.Map);
                    // The label source is disabled as well, so labels of the hidden layer are not
                    // drawn.
                    LabelSource customCordinateLabelSource = lm.GetLabelSource(customCordinateLayer);
                    customCordinateLabelSource.Enabled = false;
                    customCordinateLabelSource.DefaultLabelProperties.Visibility.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Rebuilds the layer tree from the map's current layers while the control is hidden, then
        /// shows it scrolled to the top.
        /// </summary>
        private void RefreshLayerControl()
        {          
            layerTreeControl.Hide();
            layerTreeControl.Title = "Layer Selection";
            List<TriStateTreeNode> nodes = _layerControlManager.GetMapLayerList();

            layerTreeControl.SuspendLayout();
            layerTreeControl.ClearButton.Visible = false;
            layerTreeControl.Tree.HotTracking = true;
            layerTreeControl.Tree.ForeColor = Color.Blue;
            layerTreeControl.TreeNodes = nodes.ToArray();
            layerTreeControl.ResumeLayout();

            layerTreeControl.Tree.ExpandAll();
            // Everything is expanded except the fifth node of the list, so the list must hold at
            // least five nodes.
            nodes[4].Collapse();


            layerTreeControl.BringToFront();
            layerTreeControl.Tree.TopNode = layerTreeControl.Tree.Nodes[0];
            // Pending layer option edits are cleared because the tree now reflects the map as it
            // is.
            _layerControlManager.ClearModifiedLayerOptions();
            layerTreeControl.Show();
        }
        /// <summary>
        /// Rebuilds the layer tree and checks every second-level node whose text is a key in
        /// MapState.MapLayerControl_LookupTable. Under the "Custom Coordinates" node, the files of
        /// the "Existing Files" child, found by its Tag, are checked the same way one level deeper.
        /// </summary>
        internal void RefreshLayerControl3()
        {
            try
            {
                layerTreeControl.Hide();
                layerTreeControl.Title = "Layer Selection";
                List<TriStateTreeNode> nodes = _layerControlManager.GetMapLayerList();

                layerTreeControl.SuspendLayout();
                layerTreeControl.ClearButton.Visible = false;
                layerTreeControl.Tree.HotTracking = true;
                layerTreeControl.Tree.ForeColor = Color.Blue;
                layerTreeControl.TreeNodes = nodes.ToArray();
                layerTreeControl.ResumeLayout();
                layerTreeControl.BringToFront();
                layerTreeControl.Show();

                TriStateTreeNode ExistingFilesNode = null;
                TriStateTreeNode customCoordinatesNode = null;
                isCurrentFileClicked = "CurrentFileClicked";
                layerTreeControl.Tree.ExpandAll();
                Array.ForEach(layerTreeControl.Tree.Nodes.OfType<TriStateTreeNode>().ToArray(),
                    childNode =>
                    {                        
                        if (childNode.Text.Equals("Custom Coordinates"))
                        {
                            Array.ForEach(childNode.Nodes.OfType<TriStateTreeNode>().ToArray(),
                            childChildNode =>
                            {
                                // Tag.ToString() throws when a child has no Tag. The catch below
                                // then ends the pass.
                                if (childChildNode.Tag.ToString().Equals("Existing Files"))
                                {
                                    if (childChildNode.Nodes.Count == 1)
                                    {
                                       

                                        childChildNode.Collapse();
                                    }
                                    Array.ForEach(childChildNode.Nodes.OfType<TriStateTreeNode>().ToArray(),
                                    childChildChildNode =>
                                    {
                                        if (MapState.MapLayerControl_LookupTable.ContainsKey(childChildChildNode.Text))
                                        {
                                            childChildChildNode.Checked = true;
                                        }
                                    });
                                    ExistingFilesNode = childChildNode;
                                }

                            });
                            customCoordinatesNode = childNode;
                        }
                        else
                        {
                            Array.ForEach(childNode.Nodes.OfType<TriStateTreeNode>().ToArray(),
                                childChildNode =>
                                {
                                    if (MapState.MapLayerControl_LookupTable.ContainsKey(childChildNode.Text))
                                    {
                                        childChildNode.Checked = true;
                                    }
                                });

                        }
                    });

                // When "Existing Files" is found, the tree collapses so that only that branch and
                // its "Custom Coordinates" parent stay open.
                if (ExistingFilesNode != null)
                {
                    layerTreeControl.Tree.CollapseAll();

                    customCoordinatesNode.Expand();
                    ExistingFilesNode.Expand();
                }
            }
            catch (Exception ex)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, @"ExceptionPolicy");
            }
        }

        /// <summary>
        /// Rebuilds the layer tree like RefreshLayerControl3 but checks no nodes. It only opens the
        /// "Custom Coordinates" and "Existing Files" branches when they exist.
        /// </summary>
        internal void RefreshCustomCoordinateLayerControl()
        {
            try
            {
                layerTreeControl.Hide();
                layerTreeControl.Title = "Layer Selection";
                List<TriStateTreeNode> nodes = _layerControlManager.GetMapLayerList();

                layerTreeControl.SuspendLayout();
                layerTreeControl.ClearButton.Visible = false;
                layerTreeControl.Tree.HotTracking = true;
                layerTreeControl.Tree.ForeColor = Color.Blue;
                layerTreeControl.TreeNodes = nodes.ToArray();
                layerTreeControl.ResumeLayout();
                layerTreeControl.BringToFront();
                layerTreeControl.Show();

                TriStateTreeNode ExistingFilesNode = null;
                TriStateTreeNode customCoordinatesNode = null;
                isCurrentFileClicked = "CurrentFileClicked";
                layerTreeControl.Tree.ExpandAll();
                Array.ForEach(layerTreeControl.Tree.Nodes.OfType<TriStateTreeNode>().ToArray(),
                    childNode =>
                    {
                        if (childNode.Text.Equals("Custom Coordinates"))
                        {
                            Array.ForEach(childNode.Nodes.OfType<TriStateTreeNode>().ToArray(),
                            childChildNode =>
                            {
                                if (childChildNode.Tag.ToString().Equals("Existing Files"))
                                {
                                    if (childChildNode.Nodes.Count == 1)
                                    {


                                        childChildNode.Collapse();
                                    }

                                    ExistingFilesNode = childChildNode;
                                }

                            });
                            customCoordinatesNode = childNode;
                        }
                    });

                // If no "Existing Files" node was found, the tree stays fully expanded.
                if (ExistingFilesNode != null)
                {
                    layerTreeControl.Tree.CollapseAll();

                    customCoordinatesNode.Expand();
                    ExistingFilesNode.Expand();
                }
            }
            catch (Exception ex)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, @"ExceptionPolicy");
            }
        }
    }
}
