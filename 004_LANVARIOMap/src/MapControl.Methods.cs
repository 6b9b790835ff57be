/*
 * Keeps the map control's census year, activity year, LAR and filter settings in step with the
 * shared LARMapInfo and SQLDBManager state, and writes a map or print layout plus its per-map
 * settings to the database under a saved-map ID. InitDefaultSetting pushes the Default* values
 * into LARMapInfo and SQLDBManager. SaveLastSetting snapshots them into the Last* fields and
 * raises change flags, and SetLastSettingToCurrent copies that snapshot back and re-runs
 * InitDefaultSetting. SaveMapOrPrintLayout resolves a name and virtual folder, creates the
 * saved-map row, then hands the new ID to each settings writer. Premium settings are
 * XML-serialized and stored as one record per MapsLayerKeys key, and the Restore methods read
 * those keys back, strip the text "&#x1" and deserialize them.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Mapping;
using MapInfo.Styles;
using MapInfo.Windows;
using MapInfo.Windows.Dialogs;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Events;
using LANVARIO.Map.Manager;
using LANVARIO.Windows.MACUI;
using System.ComponentModel;
using MapInfo.Tools;
using WKFS.Wiz.Context;
using System.Drawing;
using System.Windows.Forms;
using System.Reflection;
using Microsoft.Practices.EnterpriseLibrary.Logging;

namespace LANVARIO.Map
{
    public partial class MapControl
    {
        #region Default LAR Setting

        /// <summary>
        /// Rebuilds the static LARMapInfo from the control's defaults, then points the SQLDBManager
        /// singleton at the same connection string and years, so readers of either shared object
        /// see one setting. LARInfo is replaced with a new instance on each call, so earlier values
        /// carry over only where they are copied below.
        /// </summary>
        private void InitDefaultSetting()
        {
            LANVARIO.Map.Entities.LARMapInfo.LARInfo = new LARInfo();

            // A null FullPath or Database is not copied, which leaves whatever the fresh LARInfo
            // holds by default.
            if (DefaultLar.FullPath != null)
            {
                LANVARIO.Map.Entities.LARMapInfo.LARInfo.FullPath = DefaultLar.FullPath;
            }
            if (DefaultLar.Database != null)
            {
                LANVARIO.Map.Entities.LARMapInfo.LARInfo.Database = DefaultLar.Database;
            }
            LANVARIO.Map.Entities.LARMapInfo.LARInfo.LARType = DefaultLar.LARType;
            LANVARIO.Map.Entities.LARMapInfo.LARInfo.CensusYear = DefaultLar.CensusYear;
            // DefaultCensusYear is taken from the LAR entry, so the census year pushed to
            // SQLDBManager below matches DefaultLar.CensusYear.
            DefaultCensusYear = LANVARIO.Map.Entities.LARMapInfo.LARInfo.CensusYear;

            LANVARIO.Map.Entities.LARMapInfo.ActivityYear = DefaultActivityYear;

            // Filters are copied, not shared: each kept filter is a new Filter, and any null text
            // field on it becomes an empty string.
            LANVARIO.Map.Entities.LARMapInfo.Filters = new System.Collections.ObjectModel.Collection<Filter>();
            // i counts only the filters kept, so it indexes the entry just added. Example:
            // defaults of types [A, None, B] give two entries, with A at 0 and B at 1.
            int i = 0;
            foreach(Filter filter in DefaultFilterCollection)
            {
                // A filter of type None is dropped entirely and does not advance i.
                if (filter.Type != FilterType.None)
                {
                    LANVARIO.Map.Entities.LARMapInfo.Filters.Add(new Filter());

                    if (filter.Description != null)
                    {
                        LANVARIO.Map.Entities.LARMapInfo.Filters[i].Description = filter.Description;
                    }
                    else
                    {
                        LANVARIO.Map.Entities.LARMapInfo.Filters[i].Description = string.Empty;
                    }
                    if (filter.TableAlias != null)
                    {
                        LANVARIO.Map.Entities.LARMapInfo.Filters[i].TableAlias = filter.TableAlias;
                    }
                    else
                    {
                        LANVARIO.Map.Entities.LARMapInfo.Filters[i].TableAlias = string.Empty;
                    }
                    if (filter.WHEREClause != null)
                    {
                        LANVARIO.Map.Entities.LARMapInfo.Filters[i].WHEREClause = filter.WHEREClause;
                    }
                    else
                    {
                        LANVARIO.Map.Entities.LARMapInfo.Filters[i].WHEREClause = string.Empty;
                    }
                    LANVARIO.Map.Entities.LARMapInfo.Filters[i].Type = filter.Type;
                    i++;
                }
            }

            // These are set last, after DefaultCensusYear has been refreshed from DefaultLar, so
            // the manager receives the LAR's census year.
            SQLDBManager.Instance.ConnectionString = DefaultConnectionString;
            SQLDBManager.Instance.CensusYear = DefaultCensusYear;
            SQLDBManager.Instance.ActivityYear = DefaultActivityYear;
        }
        /// <summary>
        /// Compares the current defaults with the previous snapshot to set the three Is*Changed
        /// flags, then overwrites the snapshot with the current values. Example: DefaultCensusYear
        /// 2010 against LastCensusYear 2000 sets IsCensusYearChanged to true and LastCensusYear
        /// becomes 2010. A second call with no change in between then sets the flag to false.
        /// </summary>
        private void SaveLastSetting()
        {
            if (DefaultCensusYear != LastCensusYear)
            {
                IsCensusYearChanged = true;
            }
            else
            {
                IsCensusYearChanged = false;
            }
            if (DefaultActivityYear != LastActivityYear)
            {
                IsActivityYearChanged = true;
            }
            else
            {
                IsActivityYearChanged = false;
            }
            if (DefaultLar.LARType != LastLARType)
            {
                IsLARTypeChanged = true;
            }
            else
            {
                IsLARTypeChanged = false;
            }

            LastConnectionStringUsed = DefaultConnectionString;
            LastCensusYear = DefaultCensusYear;
            LastActivityYear = DefaultActivityYear;
            LastLARType = DefaultLar.LARType;

            // A new DefaultLarInfo and new Filter objects are built so that later edits to
            // DefaultLar or DefaultFilterCollection do not alter the snapshot.
            LastLar = new DefaultLarInfo();
            LastLar.FullPath = DefaultLar.FullPath;
            LastLar.Database = DefaultLar.Database;
            LastLar.LARType = DefaultLar.LARType;
            LastLar.CensusYear = DefaultLar.CensusYear;

            LastFilterCollection = new System.Collections.ObjectModel.Collection<Filter>();
            // Unlike InitDefaultSetting, this keeps filters of type None and copies null fields as
            // null.
            foreach (Filter filter in this.DefaultFilterCollection)
            {
                Filter currFilter = new Filter();
                currFilter.Description = filter.Description;
                currFilter.TableAlias = filter.TableAlias;
                currFilter.WHEREClause = filter.WHEREClause;
                currFilter.Type = filter.Type;

                LastFilterCollection.Add(currFilter);
            }
        }
        /// <summary>
        /// Rolls the Default* values back to the snapshot taken by SaveLastSetting, then calls
        /// InitDefaultSetting so LARMapInfo and SQLDBManager follow the restored values.
        /// </summary>
        private void SetLastSettingToCurrent()
        {
            DefaultConnectionString = LastConnectionStringUsed;
            DefaultCensusYear = LastCensusYear;
            DefaultActivityYear = LastActivityYear;

            // DefaultLar is updated field by field rather than replaced, so any other holder of
            // the same DefaultLar object sees the rollback.
            DefaultLar.FullPath = LastLar.FullPath;
            DefaultLar.Database = LastLar.Database;
            DefaultLar.LARType = LastLar.LARType;
            DefaultLar.CensusYear = LastLar.CensusYear;

            // Filters are matched by Type, and the first snapshot filter of that type wins. A
            // default filter with no matching type keeps its current text, and no filter's Type is
            // changed.
            foreach (Filter filter in this.DefaultFilterCollection)
            {
                foreach (Filter lastFilter in LastFilterCollection)
                {
                    if (lastFilter.Type == filter.Type)
                    {
                        filter.Description = lastFilter.Description;
                        filter.TableAlias = lastFilter.TableAlias;
                        filter.WHEREClause = lastFilter.WHEREClause;
                        break;
                    }
                }
            }
            // Comes last because it reads the Default* values restored just above.
            InitDefaultSetting();
        }
        #endregion
        #region Map Session Methods

        /// <summary>
        /// Saves as a regular map, not a print layout. Only a positive ID, which means the row was
        /// created, leads to SaveLastSavedMap(false).
        /// </summary>
        public void SaveMapAs(string mapName)
        {
            int mapId = SaveMapOrPrintLayout(mapName, SavedMapType.SavedMap);
            if (mapId > 0)
            {
                SaveLastSavedMap(false);
            }
        }

        /// <summary>
        /// Returns the new saved-map ID, or 0 when the dialog is cancelled, the name is empty or
        /// the virtual folder is unknown. The caller treats any value above zero as success.
        /// </summary>
        public int SaveMapOrPrintLayout(string mapName, SavedMapType mapType)
        {
            // Logs the declaring type and the method signature, both obtained by reflection.
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            int mapId = 0;
            ShowFileDialogEventArgs e = new ShowFileDialogEventArgs();
            e.Mode = DialogMode.Save;
            e.Type = DialogType.Map;
            e.SavedContentType = (int)mapType;

            // A name equal to one of these two built-in paths under Maps is saved without showing
            // the file dialog, so internal saves run without prompting.
            string saveMapFullPathName = "Maps\\" + lastSavedMapName;
            string tmpMapFullPathName = "Maps\\" + tmpSavedMapName;

            if (mapName == saveMapFullPathName || mapName == tmpMapFullPathName)
            {
                e.FilePath = mapName;
                e.IsOK = true;
            }
            else
            {
                e.FilePath = mapName;
                // OnShowFileDialog receives the event args and is expected to set IsOK; it may
                // also replace FilePath with the chosen path.
                OnShowFileDialog(e);
            }

            if (e.IsOK)
            {
                if (string.IsNullOrEmpty(e.FilePath))
                {
                    MessageBox.Show("No name was specified for the map/print layout", "Save Map", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return 0;
                }

                // Splits the path: "Maps\Reports\Q1" gives the name "Q1" and the folder
                // "Maps\Reports". A path ending in a separator gives an empty name and is rejected
                // below.
                string savedMapName = Path.GetFileName(e.FilePath);
                string virtualPath = Path.GetDirectoryName(e.FilePath);
                if (string.IsNullOrEmpty(savedMapName))
                {
                    MessageBox.Show("No name was specified for the map/print layout", "Save Map", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return 0;
                }

                // A negative folder ID means the folder path was not found, and the save stops
                // before anything is written.
                int virtualFolderID = _workspaceManager.GetSavedMapVirtualFolderID(virtualPath);
                if (virtualFolderID < 0)
                {
                    MessageBox.Show("Virtual folder does not exist: '" + virtualPath + "'", "Save Map", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return 0;
                }

                mapId = SQLDBManager.Instance.GetSavedMapIDFromDB(virtualFolderID, savedMapName, mapType);

                try
                {
                    // Lets pending UI messages, such as the closing dialog, be processed before
                    // the wait cursor appears and the long save begins.
                    Application.DoEvents();
                    Cursor.Current = Cursors.WaitCursor;

                    // The XML value stored with the row is "Map1" for maps and "Layout1" for print
                    // layouts.
                    string savedMapXML = mapType == SavedMapType.SavedMap ? "Map1" : "Layout1";
                    mapId = _workspaceManager.SaveSavedMap(virtualFolderID, savedMapName, savedMapXML, this.CurrentUser.Id, mapType);

                    // Every settings writer below keys its records by this ID, so they run only
                    // after the saved-map row exists.
                    if (mapId > 0)
                    {
                        DisplaySavedMapList();
                        SaveMapProperties(mapId);
                        SaveNewCurrentFileNodes(mapId);
                        ThemeManager.Instance.SaveAllThemes(mapId);

                        //Save AssessmentArea State, CustomerArea State and ThematicShading State
                        mapConfigSettingForm1.ConfigurationManager.SaveLastSelectedThematicShading(mapId);
                        // The assessment-area state is saved only when the theme layer is present
                        // as a FeatureLayer; in any other case that step is skipped and the rest
                        // of the save continues.
                        if (this.Map.Map.Layers["LANVARIOThemeLayer"] is FeatureLayer)
                        {
                            mapConfigSettingForm1.ConfigurationManager.SaveLastSelectedAssessmentArea(mapId);
                        }
                        mapConfigSettingForm1.ConfigurationManager.SaveLastSelectedCustomArea(mapId);

                        //Save Data Label Settings
                        CustomLabelHelper.Instance.SaveSeletedDataLabel(mapId);
                        CustomLabelHelper.Instance.SaveDataLabelsFont(mapId);
                        CustomLabelHelper.Instance.SaveDataLabelIsCustomDisplay(mapId);
                        CustomLabelHelper.Instance.SaveDataLabelIsDisplayValuesOnly(mapId);

                        SaveManualLabels(mapId);

                        //Save Premium Maps Setting
                        SavePremiumMapSettings(mapId);

                        //SaveSendToBackList Print Layout
                        if (mapType == SavedMapType.PrintLayout)
                        {
                            // Only print layouts store the send-to-back list; regular maps skip
                            // it.
                            SavePrintLayoutSendToBackList(mapId);
                        }
                    }
                    else
                    {
                        MessageBox.Show("Save map/print layout failed!", "Save Map", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
                catch (Exception ex)
                {
                    // Any exception from the save chain goes to the Enterprise Library policy
                    // named "ExceptionPolicy" and is not rethrown. mapId keeps the value it had
                    // reached, and settings written before the failure stay in place.
                    ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                }
                finally
                {
                    // Resets the cursor on every path, including failure.
                    Cursor.Current = Cursors.Default;
                }
            }

            return mapId;
        }

        /// <summary>
        /// Flattens ThemeManager's SendToBackCTL map into "key|value" pairs joined by ";". Example:
        /// {"A": true, "B": false} gives "A|True;B|False" once the trailing ";" is trimmed. Nothing
        /// is written when the map is null or empty.
        /// </summary>
        public void SavePrintLayoutSendToBackList(int savedID)
        {
            if (LANVARIO.Map.Manager.ThemeManager.Instance.SendToBackCTL!= null && LANVARIO.Map.Manager.ThemeManager.Instance.SendToBackCTL.Count > 0)
            {
                StringBuilder builder = new StringBuilder();
                foreach (KeyValuePair<string, bool> item in LANVARIO.Map.Manager.ThemeManager.Instance.SendToBackCTL)
                {
                    builder.Append(item.Key);
                    builder.Append("|");
                    builder.Append(item.Value.ToString());
                    builder.Append(";");
                }
                string settingXml = builder.ToString().TrimEnd(';');

                //Save MapsTheme
                LANVARIO.Map.Manager.SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(settingXml, savedID, MapsThemeKeys.SendToBackControls, "");
            }
        }
        /// <summary>
        /// Collects manual label placements from the label layer named "Labels" into a
        /// LegacyManualLabelValue and stores it as XML under ManualLabelSettings. Only sources that
        /// carry a SelectionLabelModifier contribute.
        /// </summary>
        private void SaveManualLabels(int savedID)
        {
            LegacyManualLabelValue mControlsValue = new LegacyManualLabelValue();
            // TotalLayer is counted below, one per SelectionLabelModifier found, so a source with
            // two such modifiers adds two layer entries with the same table alias.
            mControlsValue.TotalLayer = 0;

            foreach (LabelLayer tmpLabelLayer in map.Map.Layers.GetMapLayerEnumerator(MapInfo.Mapping.MapLayerFilterFactory.FilterByLayerType(MapInfo.Mapping.LayerType.Label)))
            {
                if (tmpLabelLayer != null && tmpLabelLayer.Name == "Labels")
                {
                    foreach (LabelSource source in tmpLabelLayer.Sources)
                    {
                        if (source != null && source.Modifiers != null && source.Modifiers.Count > 0)
                        {
                            foreach (LabelModifier mdf in source.Modifiers)
                            {
                                if (mdf is SelectionLabelModifier)
                                {
                                    SelectionLabelModifier mif = mdf as SelectionLabelModifier;
                                    LegacyManualLabelLayer manualLabelLayer = new LegacyManualLabelLayer();
                                    manualLabelLayer.LayerName = source.Table.Alias;
                                    // TotalLabels counts every key in the modifier, including keys
                                    // skipped below because the source has no label for them, so
                                    // it can exceed the number of labels recorded.
                                    manualLabelLayer.TotalLabels = mif.Properties.Count;
                                    mControlsValue.Layers.Add(manualLabelLayer);
                                    mControlsValue.TotalLayer++;

                                    foreach (Key key in mif.Properties.Keys)
                                    {
                                        if (source.Labels.Contains(key))
                                        {
                                            LegacyManualLabel manualLabel = new LegacyManualLabel();
                                            manualLabel.FeatureKey = key.Value;
                                            // Only the first label for a feature key is recorded.
                                            MapInfo.Mapping.Label label = source.Labels[key][0];
                                            manualLabel.AnchorX = label.ReferencePosition.Anchor.X;
                                            manualLabel.AnchorY = label.ReferencePosition.Anchor.Y;
                                            manualLabel.Caption = label.Caption;
                                            manualLabel.Position = label.Layout.Alignment;
                                            manualLabel.Offset = label.Layout.Offset;
                                            manualLabel.Angle = label.Layout.Angle;
                                            manualLabel.LineType = label.CalloutLine.Type;
                                            manualLabel.Selected = label.Selected;
                                            manualLabelLayer.Labels.Add(manualLabel);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Nothing is stored when no selection modifiers were found, so a map without manual
            // labels gets no record under this key.
            if (mControlsValue.TotalLayer > 0)
            {           
                string settingXml = string.Empty;
                using (MemoryStream ms = new MemoryStream())
                {
                    System.Xml.Serialization.XmlSerializer xml_serializer = new System.Xml.Serialization.XmlSerializer(typeof(LegacyManualLabelValue));
                    xml_serializer.Serialize(ms, mControlsValue);

                    // The serializer writes bytes to the stream, and
                    // MapState.UTF8ByteArrayToString turns them into the string sent to the
                    // database.
                    settingXml = MapState.UTF8ByteArrayToString(ms.ToArray());
                    ms.Flush();
                    ms.Close();
                }
                SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(settingXml, savedID, MapsLayerKeys.ManualLabelSettings, "");
            }
        }
        /// <summary>
        /// Writes the four premium settings records only for users licensed for premium maps; an
        /// unlicensed user's save writes none of them.
        /// </summary>
        private void SavePremiumMapSettings(int savedID)
        {
            if (CurrentUser.IsPremimumMapLicensned)
            {
                SavePMMLocationSettings(savedID);
                SavePMMGridSettings(savedID);
                SavePMMAssessmentSettings(savedID);
                SavePMMTimeScaleSettings(savedID);
            }
        }
        /// <summary>
        /// Captures the time-scale session state. When the time-scale control was never created,
        /// SelectedAnalysisField and SelectedTimeScaleValue keep whatever PMMTimeScaleSettings
        /// gives them by default.
        /// </summary>
        private void SavePMMTimeScaleSettings(int savedID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            PMMTimeScaleSettings setting = new PMMTimeScaleSettings();
            setting.IsPremiumTimeScaleMapSession = IsPremiumTimeScaleMapSession;
            setting.ShowPMMTimeScale = showPMMTimeScale;

            if (pmmTimeScaleMaps != null)
            {
                setting.SelectedAnalysisField = pmmTimeScaleMaps.SelectedAnalysisField;
                setting.SelectedTimeScaleValue = pmmTimeScaleMaps.SelectedTimeScaleValue;
            }

            setting.SelectedTimeScale = selectedTimeScale;
            setting.SlidebarStyle = SlidebarStyle;
   
            string settingXml = string.Empty;
            using (MemoryStream ms = new MemoryStream())
            {
                System.Xml.Serialization.XmlSerializer xml_serializer = new System.Xml.Serialization.XmlSerializer(typeof(PMMTimeScaleSettings));
                xml_serializer.Serialize(ms, setting);

                settingXml = MapState.UTF8ByteArrayToString(ms.ToArray());
                ms.Flush();
                ms.Close();
            }
            SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(settingXml, savedID, MapsLayerKeys.PMMTimeScale, "");
        }
        /// <summary>
        /// IsCheckBoxTractChecked stays false unless the assessment control exists, in which case
        /// it mirrors the tract check box.
        /// </summary>
        private void SavePMMAssessmentSettings(int savedID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            PMMAssessmentAreaSettings setting = new PMMAssessmentAreaSettings();
            setting.IsPremiumAssessmentMapSession = IsPremiumAssessmentMapSession;
            setting.IsOutsideAssessmentTractsVisible = IsOutsideAssessmentTractsVisible;
            setting.IsCheckBoxTractChecked = false;
            if (pmmAssessmentAreaMap != null)
            {
                setting.IsCheckBoxTractChecked = pmmAssessmentAreaMap.CheckBoxTract.Checked;
            }

            string settingXml = string.Empty;
            using (MemoryStream ms = new MemoryStream())
            {
                System.Xml.Serialization.XmlSerializer xml_serializer = new System.Xml.Serialization.XmlSerializer(typeof(PMMAssessmentAreaSettings));
                xml_serializer.Serialize(ms, setting);

                settingXml = MapState.UTF8ByteArrayToString(ms.ToArray());
                ms.Flush();
                ms.Close();
            }
            SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(settingXml, savedID, MapsLayerKeys.PMMAssessment, "");
        }
        /// <summary>
        /// Records which custom coordinate branch files are shown, the override symbol of each
        /// branch layer and the radius-circle settings, all stored under PMMBranchLocation.
        /// </summary>
        private void SavePMMLocationSettings(int savedID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            PMMBranchLocationSettings setting = new PMMBranchLocationSettings();
            setting.BranchStyles = new List<CompositeStyleSerializable>();
            setting.IsPremiumBranchLocationMapSession = IsPremiumBranchLocationMapSession;

            StringBuilder builderBranches = new StringBuilder();
            var layer_manager = new LANVARIO.Map.Manager.LayerManager(this.Map.Map);
            foreach (KeyValuePair<string, LayerVisiblePrefrence> item in Custom_coordinate_Branch.SelectedbranchFileList)
            {
                // Layer names are "CustCoordLayer_" plus the cleaned file key. The time-scale
                // restore builds names the same way, so the two rules must stay in step.
                string fileName = AddCustomCoordinateFile.RemoveSpecialCharacters(item.Key.TrimEnd());
                fileName = "CustCoordLayer_" + fileName;
                var layer = this.Map.Map.Layers[fileName] as FeatureLayer;
                // A file whose layer is not on the map is left out of both the style list and the
                // file list.
                if (layer != null)
                {
                    //Save Branches Icon Symbol
                    CompositeStyle style = layer_manager.GetLayerFeatureOverrideStyleModifier(layer);
                    if (style != null)
                    {
                        // A layer without an override style adds a file entry but no style, so
                        // BranchStyles can hold fewer items than SelectedBranchFileList has
                        // entries.
                        setting.BranchStyles.Add(StyleInfo.GetCompositeStyleSerializable(style));
                    }

                    // Each entry is "key|value", with the value from
                    // LayerVisiblePrefrence.ToString(), and entries are joined by ";" as in the
                    // send-to-back list.
                    builderBranches.Append(item.Key);
                    builderBranches.Append("|");
                    builderBranches.Append(item.Value.ToString());
                    builderBranches.Append(";");
                }
            }
            setting.SelectedBranchFileList = builderBranches.ToString().TrimEnd(';');

            setting.DrawCircles = false;
            // The radius falls back to the configured default in miles, stored as text, when the
            // branch mapping control has not been created.
            setting.CircleRadius = DefaultBranchLocationMappingRadiusInMiles.ToString();
            if (BLMcntrl != null)
            {
                setting.CircleRadius = BLMcntrl.CircleRadius;

                // DrawCircles becomes true only when the "BranchLocationMapRadius" layer exists,
                // looked up through ThemeManager's map control.
                FeatureLayer layer = (FeatureLayer)LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.Map.Map.Layers["BranchLocationMapRadius"];
                if (layer != null)
                {
                    setting.DrawCircles = true;

                    //Save Radius Mapping Circle Area Style
                    CompositeStyle style = layer_manager.GetLayerFeatureOverrideStyleModifier(layer);
                    if (style != null)
                    {
                        setting.CircleStyle = StyleInfo.GetCompositeStyleSerializable(style);
                    }
                }
            }

            string settingXml = string.Empty;
            using (MemoryStream ms = new MemoryStream())
            {
                System.Xml.Serialization.XmlSerializer xml_serializer = new System.Xml.Serialization.XmlSerializer(typeof(PMMBranchLocationSettings));
                xml_serializer.Serialize(ms, setting);

                settingXml = MapState.UTF8ByteArrayToString(ms.ToArray());
                ms.Flush();
                ms.Close();
            }
            SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(settingXml, savedID, MapsLayerKeys.PMMBranchLocation, "");
        }
        /// <summary>
        /// Stores grid size, visibility and selection under PMMGridAtlas. When a default grid atlas
        /// exists, it also stores the whole GridAtlas object as a second record under
        /// PMMGridAtlasDefault.
        /// </summary>
        private void SavePMMGridSettings(int savedID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            PMMGridAtlasSettings setting = new PMMGridAtlasSettings();
            setting.IsPremiumGridAtlasMapSession = IsPremiumGridAtlasMapSession;
            setting.HorizontalGridSize = HorizontalGridSize;
            setting.VerticalGridSize = VerticalGridSize;
            setting.IsGridPanelNumbersVisibile = IsGridPanelNumbersVisibile;
            setting.DrawGrids = false;
            // DrawGrids reflects only whether grid1 exists and is visible at save time.
            if (grid1 != null && grid1.Visible)
            {
                setting.DrawGrids = true;
            }
            // "All" is saved when the grid list control is absent or its text is empty.
            setting.SelectedGridValue = "All";
            if (pmmGridAtlasMaps != null && !string.IsNullOrEmpty(pmmGridAtlasMaps.GridList.Text))
            {
                setting.SelectedGridValue = pmmGridAtlasMaps.GridList.Text;
            }
            if (DefaultGridAtlasMapping != null && DefaultGridAtlasMapping.LineStyle != null)
            {
                // The line style goes through an as-cast to AreaStyle, so a style of any other
                // type reaches GetAreaStyleSerializable as null.
                setting.GridAreaStyle = StyleInfo.GetAreaStyleSerializable(DefaultGridAtlasMapping.LineStyle as MapInfo.Styles.AreaStyle);
            }

            string settingXml = string.Empty;
            using (MemoryStream ms = new MemoryStream())
            {
                System.Xml.Serialization.XmlSerializer xml_serializer = new System.Xml.Serialization.XmlSerializer(typeof(PMMGridAtlasSettings));
                xml_serializer.Serialize(ms, setting);

                settingXml = MapState.UTF8ByteArrayToString(ms.ToArray());
                ms.Flush();
                ms.Close();
            }
            SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(settingXml, savedID, MapsLayerKeys.PMMGridAtlas, "");

            //Save Grid Atlas Mapping
            if (DefaultGridAtlasMapping != null)
            {
                settingXml = string.Empty;
                using (MemoryStream ms = new MemoryStream())
                {
                    System.Xml.Serialization.XmlSerializer xml_serializer = new System.Xml.Serialization.XmlSerializer(typeof(GridAtlas));
                    xml_serializer.Serialize(ms, DefaultGridAtlasMapping);

                    settingXml = MapState.UTF8ByteArrayToString(ms.ToArray());
                    ms.Flush();
                    ms.Close();
                }
                SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(settingXml, savedID, MapsLayerKeys.PMMGridAtlasDefault, "");
            }
        }
        /// <summary>
        /// Restores the four premium settings groups for the given saved map, then shows or hides
        /// the premium controls according to the user's license. The restore calls run whatever the
        /// license, and useAsTemplate reaches only the assessment restore.
        /// </summary>
        public void RestorePremiumMapSettings(int savedID, bool useAsTemplate)
        {
            RestorePMMLocationSettings(savedID);
            RestorePMMGridSettings(savedID);
            RestorePMMAssessmentSettings(savedID, useAsTemplate);
            RestorePMMTimeScaleSettings(savedID);

            //Show PMM Maps.
            MapToolControl.ShowHidePMMControls(this.CurrentUser.IsPremimumMapLicensned);
        }
        /// <summary>
        /// Reads back the PMMTimeScale record; an empty record leaves all state unchanged.
        /// </summary>
        public void RestorePMMTimeScaleSettings(int savedID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            string xmlContent = SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID, MapsLayerKeys.PMMTimeScale, "");
            if (!string.IsNullOrEmpty(xmlContent))
            {
                PMMTimeScaleSettings setting = null;
                // Every occurrence of the text "&#x1" is removed before the XML is parsed.
                xmlContent = xmlContent.Replace("&#x1", "");
                using (var ms = new MemoryStream(MapState.StringToUTF8ByteArray(xmlContent)))
                {
                    var info = new System.Xml.Serialization.XmlSerializer(typeof(PMMTimeScaleSettings));
                    setting = (PMMTimeScaleSettings)info.Deserialize(ms);
                    ms.Flush();
                    ms.Close();
                }

                if (setting != null)
                {
                    this.IsPremiumTimeScaleMapSession = setting.IsPremiumTimeScaleMapSession;
                    this.showPMMTimeScale = setting.ShowPMMTimeScale;

                    // The time-scale control is selected and restored only for a saved time-scale
                    // session, and a new PMMTimeScaleMap is created when none exists yet.
                    if (setting.IsPremiumTimeScaleMapSession)
                    {
                        MapToolControl.SelectPMMControl("_timeIntervalMaps");

                        if (pmmTimeScaleMaps == null)
                        {
                            pmmTimeScaleMaps = new PMMTimeScaleMap();
                        }

                        // An empty saved analysis field leaves the control's current field in
                        // place.
                        if (!string.IsNullOrEmpty(setting.SelectedAnalysisField))
                        {
                            pmmTimeScaleMaps.SelectedAnalysisField = setting.SelectedAnalysisField;
                        }

                        selectedTimeScale = setting.SelectedTimeScale;
                        SlidebarStyle = setting.SlidebarStyle;
                        pmmTimeScaleMaps.SelectedTimeScaleValue = setting.SelectedTimeScaleValue;

                        // Any style other than SingleYear is restored by quarter and year.
                        if (SlidebarStyle == SlidebarStyle.SingleYear)//as of month
                        {
                            // Only the month of the selected time scale is passed here; the year
                            // is not.
                            pmmTimeScaleMaps.RestoreTimeScaleDataByMonth(selectedTimeScale.Month);
                        }
                        else//as of quarter
                        {
                            pmmTimeScaleMaps.RestoreTimeScaleDataByQuarter(selectedTimeScale.Quarter, selectedTimeScale.Year);
                        }                       
                    }

                    //Restore Mapping Area.
                    string fileName = AddCustomCoordinateFile.RemoveSpecialCharacters(GetCurrentLARFileName().TrimEnd());
                    // The mapping-area layer name uses the same rule as the branch layers, built
                    // from the current LAR file name. This part runs whenever the record was read,
                    // whether or not the saved session was a time-scale one.
                    fileName = "CustCoordLayer_" + fileName;
                    var layer = this.Map.Map.Layers[fileName] as FeatureLayer;
                    if (layer != null)
                    {
                        //Restore Mapping Area Style
                        SavedMapLayer mapLayer = GetMapsLayerSettingsByAlias(savedID, fileName);
                        // The layer's saved settings come from the general LayerSettings records,
                        // matched by alias.
                        if (mapLayer != null)
                        {
                            var layer_manager = new LANVARIO.Map.Manager.LayerManager(this.Map.Map);
                            mapLayer.SetLayerVisibility(layer);
                            if (mapLayer.StyleOverride != null)
                            {
                                FeatureStyleModifier styleModifier = mapLayer.StyleOverride.GetFeatureOverrideStyleModifier();
                                if (styleModifier != null)
                                {
                                    // Existing override styles and all modifiers are removed
                                    // first, so the saved modifier ends up as the only one on the
                                    // layer.
                                    layer_manager.RemoveLayerOverrideStyles(layer);
                                    layer.Modifiers.Clear();
                                    layer.Modifiers.Append(styleModifier);
                                }
                            }

                            //Define LabelSource
                            MapInfo.Mapping.LabelLayer labelLayer = layer_manager.GetLabelLayer("Labels", true);
                            // A label source is created on the "Labels" layer only when the saved
                            // layer had one. It is then passed by ref to the saved LabelSource's
                            // SetLabelSource.
                            if (labelLayer != null && mapLayer.LabelSource != null)
                            {
                                MapInfo.Mapping.LabelSource source = layer_manager.CreateLabelSource(labelLayer, layer.Table, mapLayer.LabelSource.Name);
                                if (source != null)
                                {
                                    mapLayer.LabelSource.SetLabelSource(ref source);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Walks the numbered LayerSettings records 1, 2, 3 and so on, deserializing each one, and
        /// returns the first whose LayerAlias equals layerAlias, ignoring case. It returns null
        /// when an empty record comes first. Example: if records 1 and 2 hold "Roads" and
        /// "custcoordlayer_x", a search for "CustCoordLayer_X" stops at record 2.
        /// </summary>
        private SavedMapLayer GetMapsLayerSettingsByAlias(int savedID, string  layerAlias)
        {
            int counter = 1;
            string xmlContent = string.Empty;
            SavedMapLayer layer = null;
            while (true)
            {
                xmlContent = SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID, MapsLayerKeys.LayerSettings, counter.ToString());
                // The first empty record ends the scan, so records must be numbered without gaps
                // from 1; any record after a gap is never read.
                if (string.IsNullOrEmpty(xmlContent))
                {
                    layer = null;
                    break;
                }
                xmlContent = xmlContent.Replace("&#x1", "");

                // Reset on each pass so that a record which deserializes to null does not leave
                // the previous layer in place.
                layer = null;
                using (var ms = new MemoryStream(MapState.StringToUTF8ByteArray(xmlContent)))
                {
                    var info = new System.Xml.Serialization.XmlSerializer(typeof(SavedMapLayer));
                    layer = (SavedMapLayer)info.Deserialize(ms);
                    ms.Flush();
                    ms.Close();
                }

                if (layer != null && string.Compare(layer.LayerAlias, layerAlias, true) == 0)
                {
                    break;
                }
                counter++;
            }

            return layer;
        }
        /// <summary>
        /// Restores the assessment-area session. Range theme settings, styles, legend frame, legend
        /// items and custom ranges are restored only when the saved session was premium and the
        /// tract check box was checked.
        /// </summary>
        public void RestorePMMAssessmentSettings(int savedID, bool useAsTemplate)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            string xmlContent = SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID, MapsLayerKeys.PMMAssessment, "");
            if (!string.IsNullOrEmpty(xmlContent))
            {
                PMMAssessmentAreaSettings setting = null;
                xmlContent = xmlContent.Replace("&#x1", "");
                using (var ms = new MemoryStream(MapState.StringToUTF8ByteArray(xmlContent)))
                {
                    var info = new System.Xml.Serialization.XmlSerializer(typeof(PMMAssessmentAreaSettings));
                    setting = (PMMAssessmentAreaSettings)info.Deserialize(ms);
                    ms.Flush();
                    ms.Close();
                }

                if (setting != null)
                {
                    this.IsPremiumAssessmentMapSession = setting.IsPremiumAssessmentMapSession;
                    // During the theme restore calls below, IsOutsideAssessmentTractsVisible holds
                    // the saved check-box state; at the end it is set to the saved visibility
                    // flag.
                    this.IsOutsideAssessmentTractsVisible = setting.IsCheckBoxTractChecked;

                    if (setting.IsPremiumAssessmentMapSession)
                    {
                        if (setting.IsCheckBoxTractChecked)
                        {
                            ThemeManager.Instance.RestoreRangeThemeSettings(savedID);
                            ThemeManager.Instance.RestoreRangeThemeStyles(savedID);
                            // useAsTemplate is passed only to the legend frame restore.
                            ThemeManager.Instance.RestoreRangeLegendsFrameThemeSettings(savedID, useAsTemplate);
                            ThemeManager.Instance.RestoreRangeThemeLegendItemSettings(savedID);
                            ThemeManager.Instance.RestoreRangeThemeCustomRangeSettings(savedID);
                        }

                        // Selects the assessment control after any theme restore has run.
                        MapToolControl.SelectPMMControl("_assesmentAreaMaps");
                    }

                    this.IsOutsideAssessmentTractsVisible = setting.IsOutsideAssessmentTractsVisible;
                }
            }
        }
        #endregion
    }
}
