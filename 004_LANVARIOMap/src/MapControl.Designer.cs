using System;
using System.Text;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Reflection;
using System.Windows.Forms;
using MapInfo.Windows.Controls;
using MapInfo.Windows.Dialogs;
using LANVARIO.Map.Manager;
using MapInfo.Mapping;
using MapInfo.Data;
using MapInfo.Styles;
using LANVARIO.Map.View;
using LANVARIO.Map.Entities;
using MapInfo.Engine;
using System.IO;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using MapInfo.Tools;
using System.Text.RegularExpressions;
using System.Security.AccessControl;
using System.Data;
using LANVARIO.Map.Controls;
using MapInfo;
using System.Linq;


namespace LANVARIO.Map
{
    public partial class MapControl: UserControl
    {
        public void RestorePMMGridSettings(int savedID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            string mapsLayerSettingValue = SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID, LANVARIO.Map.Entities.MapsLayerKeys.PMMGridAtlas, string.Empty);

            if (!string.IsNullOrEmpty(mapsLayerSettingValue))
            {
                PMMGridAtlasSettings gridAtlasSettings = null;

                mapsLayerSettingValue = mapsLayerSettingValue.Replace("&#x1", "");
                using (MemoryStream memoryStream = new MemoryStream(LANVARIO.Map.Entities.MapState.StringToUTF8ByteArray(mapsLayerSettingValue)))
                {
                    System.Xml.Serialization.XmlSerializer serializer =
                        new System.Xml.Serialization.XmlSerializer(typeof(PMMGridAtlasSettings));
                    gridAtlasSettings = serializer.Deserialize(memoryStream) as PMMGridAtlasSettings; ;
                    memoryStream.Flush();
                    memoryStream.Close();
                }

                if(gridAtlasSettings != null)
                {
                    IsPremiumGridAtlasMapSession = gridAtlasSettings.IsPremiumGridAtlasMapSession;
                    if (gridAtlasSettings.IsPremiumGridAtlasMapSession)
                    {
                        this.MapToolControl.SelectPMMControl("_gridAtlasMap");
                    }

                        IsGridPanelNumbersVisibile = gridAtlasSettings.IsGridPanelNumbersVisibile;
                    mapsLayerSettingValue = SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID, LANVARIO.Map.Entities.MapsLayerKeys.PMMGridAtlasDefault, string.Empty);

                    if (!string.IsNullOrEmpty(mapsLayerSettingValue))
                    {
                        mapsLayerSettingValue = mapsLayerSettingValue.Replace("&#x1", "");
                        using (MemoryStream memoryStream = new MemoryStream(LANVARIO.Map.Entities.MapState.StringToUTF8ByteArray(mapsLayerSettingValue)))
                        {
                            System.Xml.Serialization.XmlSerializer serializer =
                                new System.Xml.Serialization.XmlSerializer(typeof(GridAtlas));
                            DefaultGridAtlasMapping = serializer.Deserialize(memoryStream) as GridAtlas;
                            memoryStream.Flush();
                            memoryStream.Close();
                        }
                    }

                    if(DefaultGridAtlasMapping != null && gridAtlasSettings.GridAreaStyle != null)
                    {
                        DefaultGridAtlasMapping.LineStyle = StyleInfo.GetAreaStyle(gridAtlasSettings.GridAreaStyle);
                        ThemeManager.Instance.IsModifyGridApply = LANVARIO.Map.Controls.GridAtlasApplyPrefrence.LayerPrefrence;
                    }

                    HorizontalGridSize = gridAtlasSettings.HorizontalGridSize;
                    VerticalGridSize = gridAtlasSettings.VerticalGridSize;
                    if(gridAtlasSettings.DrawGrids)
                    {
                        if (DefaultGridAtlasMapping != null)
                        {
                            HorizontalGridSize = DefaultGridAtlasMapping.Col;
                            VerticalGridSize = DefaultGridAtlasMapping.Row;
                        }
                        AddNewGridValues();
                        HorizontalGridSize = gridAtlasSettings.HorizontalGridSize;
                        VerticalGridSize = gridAtlasSettings.VerticalGridSize;

                        if (!string.IsNullOrEmpty(gridAtlasSettings.SelectedGridValue)
                            && pmmGridAtlasMaps.GridList.FindStringExact(gridAtlasSettings.SelectedGridValue) >= 0)
                        {
                            pmmGridAtlasMaps.GridList.SelectedItem = gridAtlasSettings.SelectedGridValue;
                        }
                        ReDrawGrid();
                    }
                }
            }
        }

        public void RestorePMMLocationSettings(int savedID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            string mapsLayerSettingValue = SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID, LANVARIO.Map.Entities.MapsLayerKeys.PMMBranchLocation, string.Empty);

            if (!string.IsNullOrEmpty(mapsLayerSettingValue))
            {
                PMMBranchLocationSettings branchLocationSettings = null;

                mapsLayerSettingValue = mapsLayerSettingValue.Replace("&#x1", "");
                using (MemoryStream memoryStream = new MemoryStream(LANVARIO.Map.Entities.MapState.StringToUTF8ByteArray(mapsLayerSettingValue)))
                {
                    System.Xml.Serialization.XmlSerializer serializer =
                        new System.Xml.Serialization.XmlSerializer(typeof(PMMBranchLocationSettings));
                    branchLocationSettings = serializer.Deserialize(memoryStream) as PMMBranchLocationSettings;
                    memoryStream.Flush();
                    memoryStream.Close();
                }

                if(branchLocationSettings !=null)
                {
                    IsPremiumBranchLocationMapSession = branchLocationSettings.IsPremiumBranchLocationMapSession;
                    if (branchLocationSettings.IsPremiumBranchLocationMapSession)
                    {
                        this.MapToolControl.SelectPMMControl("_branchLocationMap");
                    }

                    if (!string.IsNullOrEmpty(branchLocationSettings.SelectedBranchFileList))
                    {
                        string[] tokens = Regex.Split(branchLocationSettings.SelectedBranchFileList, ";");
                        Custom_coordinate_Branch.SelectedbranchFileList.Clear();

                        int index;
                        string path;
                        string preference;
                        for (int i = 0; i < tokens.Length; i++)
                        {
                            index = tokens[i].IndexOf('|');
                            if (index >= 0)
                            {
                                path = tokens[i].Substring(0, index);
                                preference = tokens[i].Substring(index + 1);
                                Custom_coordinate_Branch.SelectedbranchFileList.Add(path, (LayerVisiblePrefrence)Enum.Parse(typeof(LayerVisiblePrefrence), preference));
                            }
                        }

                        if(Custom_coordinate_Branch.SelectedbranchFileList.Count > 0)
                        {
                            if (BLMcntrl == null)
                            {
                                BLMcntrl =
                                    new LANVARIO.Map.Controls.PMMBranchLocationMap(Custom_coordinate_Branch.SelectedbranchFileList);
                            }
                            IsCoordinateFilePopulate = false;
                            BLMcntrl.RestoreSelectedLayers();

                            if (branchLocationSettings.BranchStyles != null && branchLocationSettings.BranchStyles.Count > 0
                                && branchLocationSettings.BranchStyles.Count == Custom_coordinate_Branch.SelectedbranchFileList.Count)
                            {
                                LayerManager layerManager = new LayerManager(Map.Map);
                                FeatureLayer branchLayer;
                                CompositeStyle compositeStyle;
                                FeatureStyleModifier styleModifier;
                                int inx = 0;                             
                                foreach(KeyValuePair<string,LayerVisiblePrefrence> entry in Custom_coordinate_Branch.SelectedbranchFileList)
                                {
                                    string layerName = AddCustomCoordinateFile.RemoveSpecialCharacters(entry.Key.TrimEnd());
                                    layerName = "CustCoordLayer_" + layerName;
                                    branchLayer = Map.Map.Layers[layerName] as FeatureLayer;
                                    if (branchLayer != null && branchLocationSettings.BranchStyles[inx] != null)
                                    {
                                        compositeStyle = StyleInfo.GetCompositeStyle(branchLocationSettings.BranchStyles[inx]);
                                        if (compositeStyle != null)
                                        {
                                            layerManager.RemoveLayerOverrideStyles(branchLayer);
                                            styleModifier = new FeatureOverrideStyleModifier(null, compositeStyle);
                                            branchLayer.Modifiers.Append(styleModifier);
                                        }
                                    }
                                    inx++;
                                }
                            }
                            BLMcntrl.CircleRadius = branchLocationSettings.CircleRadius;
                            
                            if (branchLocationSettings.DrawCircles)
                            {
                                CompositeStyle compCircleStyle = null;
                                if (branchLocationSettings.CircleStyle != null)
                                {
                                    compCircleStyle = StyleInfo.GetCompositeStyle(branchLocationSettings.CircleStyle);
                                }

                                BLMcntrl.DrawCircle(compCircleStyle);
                            }
                        }
                    }                
                }
            }
        }

        void SaveNewCurrentFileNodes(int savedID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            if (MapState.treeNodeListForCurrentFileDataSet != null && MapState.treeNodeListForCurrentFileDataSet.Count > 0)
            {
                int i = 1;
                foreach (TriStateTreeNode node in MapState.treeNodeListForCurrentFileDataSet)
                {
                    if (node.Tag != null)
                    {
                        DemogVars demogVars = (DemogVars)node.Tag;
                        string serializedString = string.Empty;
                        using (MemoryStream memoryStream = new MemoryStream())
                        {
                            System.Xml.Serialization.XmlSerializer xmlSerializer =
                                new System.Xml.Serialization.XmlSerializer(typeof(DemogVars));
                            xmlSerializer.Serialize(memoryStream, demogVars);
                            serializedString = MapState.UTF8ByteArrayToString(memoryStream.ToArray());
                            memoryStream.Flush();
                            memoryStream.Close();
                        }

                        LANVARIO.Map.Manager.SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(
                            serializedString, savedID, MapsLayerKeys.CurrentFileNode_New, i.ToString());

                        i++;
                    }
                }
            }
        }
        public void RestoreNewCurrentFileNodes(int savedID)
        {
            int i = 1;
            string restoredThemeSettings = string.Empty;
            DemogVars demogVars = null;
            while (true)
            {
                restoredThemeSettings = LANVARIO.Map.Manager.SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID, MapsLayerKeys.CurrentFileNode_New, i.ToString());

                if (string.IsNullOrEmpty(restoredThemeSettings))
                {
                    break;
                }

                restoredThemeSettings = restoredThemeSettings.Replace("&#x1", "");
                demogVars = null;

                using (MemoryStream memoryStream = new MemoryStream(LANVARIO.Map.Entities.MapState.StringToUTF8ByteArray(restoredThemeSettings)))
                {
                    System.Xml.Serialization.XmlSerializer serializer =
                        new System.Xml.Serialization.XmlSerializer(typeof(DemogVars));
                    demogVars = serializer.Deserialize(memoryStream) as DemogVars;
                    memoryStream.Flush();
                    memoryStream.Close();
                }

                if (demogVars != null)
                {
                    mapConfigSettingForm1.AddThemeCurrentFile(demogVars);
                }
                i++;
            }            
        }

        void SaveMapProperties(int savedID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            LANVARIO.Map.Manager.SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(
                            this.DefaultActivityYear.ToString(), savedID, MapsLayerKeys.MapPropActivityYear, "");

            LANVARIO.Map.Manager.SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(
                            this.DefaultCensusYear.ToString(), savedID, MapsLayerKeys.MapPropCensusYear, "");

            string serializedString = string.Empty;
            using (MemoryStream memoryStream = new MemoryStream())
            {
                System.Xml.Serialization.XmlSerializer xmlSerializer =
                    new System.Xml.Serialization.XmlSerializer(typeof(DefaultLarInfo));
                xmlSerializer.Serialize(memoryStream, this.DefaultLar);
                serializedString = MapState.UTF8ByteArrayToString(memoryStream.ToArray());
                memoryStream.Flush();
                memoryStream.Close();
            }

            LANVARIO.Map.Manager.SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(
                serializedString, savedID, MapsLayerKeys.MapPropLarInfo, "");

            serializedString = string.Empty;
            using (MemoryStream memoryStream = new MemoryStream())
            {
                System.Xml.Serialization.XmlSerializer xmlSerializer =
                    new System.Xml.Serialization.XmlSerializer(typeof(Collection<WKFS.Wiz.Context.Filter>));
                xmlSerializer.Serialize(memoryStream, this.DefaultFilterCollection);
                serializedString = MapState.UTF8ByteArrayToString(memoryStream.ToArray());
                memoryStream.Flush();
                memoryStream.Close();
            }

            LANVARIO.Map.Manager.SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(
                serializedString, savedID, MapsLayerKeys.MapPropFilter, "");
        }
        
        public bool RestoreMapProperties(int savedID)
        {
            int restoredActivityYear = 0;
            string restoredThemeSettings = LANVARIO.Map.Manager.SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID, LANVARIO.Map.Entities.MapsLayerKeys.MapPropActivityYear, string.Empty);

            if (!string.IsNullOrEmpty(restoredThemeSettings))
            {
                restoredActivityYear = int.Parse(restoredThemeSettings);
            }

            if (restoredActivityYear == 0)
            {
                return true;
            }

            int restoredCensusYear = 0;
            restoredThemeSettings = LANVARIO.Map.Manager.SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID, LANVARIO.Map.Entities.MapsLayerKeys.MapPropCensusYear, string.Empty);

            if (!string.IsNullOrEmpty(restoredThemeSettings))
            {
                restoredCensusYear = int.Parse(restoredThemeSettings);
            }

            if (restoredCensusYear == 0)
            {
                restoredCensusYear = CalculateCensusYear(restoredActivityYear);
            }

            if (restoredCensusYear != this.DefaultCensusYear)
            {
                MessageBox.Show("This saved map is from a different Census Year.\r\n" +
                    "Please change the census boundaries to " + restoredCensusYear+ " in CRA Wiz,\r\n" +
                    "and then click the Refresh button in the Mapper.");
                return false;
            }

            this.DefaultActivityYear = restoredActivityYear;
            SetWorkstationID(this.DefaultCensusYear, this.DefaultActivityYear);

            DefaultLarInfo restoredDefaultLar = null;
            restoredThemeSettings = LANVARIO.Map.Manager.SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID, LANVARIO.Map.Entities.MapsLayerKeys.MapPropLarInfo, string.Empty);

            if (!string.IsNullOrEmpty(restoredThemeSettings))
            {
                restoredThemeSettings = restoredThemeSettings.Replace("&#x1", "");
                using (MemoryStream memoryStream = new MemoryStream(LANVARIO.Map.Entities.MapState.StringToUTF8ByteArray(restoredThemeSettings)))
                {
                    System.Xml.Serialization.XmlSerializer serializer =
                        new System.Xml.Serialization.XmlSerializer(typeof(LANVARIO.Map.Entities.DefaultLarInfo));
                    restoredDefaultLar = serializer.Deserialize(memoryStream) as LANVARIO.Map.Entities.DefaultLarInfo;
                    memoryStream.Flush();
                    memoryStream.Close();
                }
            }

            if (this.CurrentFileExistsInDatabase(restoredDefaultLar))
            {
                this.DefaultLar = new DefaultLarInfo() { FullPath = restoredDefaultLar.FullPath, Database = restoredDefaultLar.Database, LARType = restoredDefaultLar.LARType, CensusYear = restoredDefaultLar.CensusYear };

                restoredThemeSettings = LANVARIO.Map.Manager.SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID, LANVARIO.Map.Entities.MapsLayerKeys.MapPropFilter, string.Empty);

                if (!string.IsNullOrEmpty(restoredThemeSettings))
                {
                    restoredThemeSettings = restoredThemeSettings.Replace("&#x1", "");
                    if (restoredThemeSettings.Contains("ArrayOfFilter"))
                    {
                        using (MemoryStream memoryStream = new MemoryStream(LANVARIO.Map.Entities.MapState.StringToUTF8ByteArray(restoredThemeSettings)))
                        {
                            System.Xml.Serialization.XmlSerializer serializer =
                                new System.Xml.Serialization.XmlSerializer(typeof(Collection<WKFS.Wiz.Context.Filter>));
                            this.DefaultFilterCollection = serializer.Deserialize(memoryStream) as Collection<WKFS.Wiz.Context.Filter>;
                            memoryStream.Flush();
                            memoryStream.Close();
                        }
                    }
                    else
                    {
                        using (MemoryStream memoryStream = new MemoryStream(LANVARIO.Map.Entities.MapState.StringToUTF8ByteArray(restoredThemeSettings)))
                        {
                            WKFS.Wiz.Context.Filter filter = null;
                            System.Xml.Serialization.XmlSerializer serializer =
                                new System.Xml.Serialization.XmlSerializer(typeof(WKFS.Wiz.Context.Filter));
                            filter = serializer.Deserialize(memoryStream) as WKFS.Wiz.Context.Filter;

                            if(filter != null)
                            {
                                this.DefaultFilterCollection = new Collection<WKFS.Wiz.Context.Filter>();
                                this.DefaultFilterCollection.Add(filter);
                            }
                            memoryStream.Flush();
                            memoryStream.Close();
                        }
                    }               
                }
            }
            else
            {
                MessageBox.Show("\"" + restoredDefaultLar.FullPath + "\"\r\n" + "for Census " + this.DefaultCensusYear +" could not be found and the saved map may not be fully restored.");
            }

            InitDefaultSetting();

            this.mapConfigSettingForm1.CensusYear = this.DefaultLar.CensusYear;
            this.mapConfigSettingForm1.StartThreadsForDataTree(this.DefaultCensusYear);
            this.SaveLastSetting();
            SetCurrentLARFilterText();

            return true;
        }

        public bool RestoreMapProperties(LegacyMapInfo legacySettings)
        {
            if (legacySettings.AreaYear == 0)
            {
                return true;
            }

            int restoredCensusYear = CalculateCensusYear(legacySettings.AreaYear);

            if (restoredCensusYear != this.DefaultCensusYear)
            {
                MessageBox.Show("This saved map is from a different Census Year.\r\n" +
                    "Please change the census boundaries to " + restoredCensusYear + " in CRA Wiz,\r\n" +
                    "and then click the Refresh button in the Mapper.");
                return false;
            }

            this.DefaultActivityYear = legacySettings.AreaYear;
            SetWorkstationID(this.DefaultCensusYear, this.DefaultActivityYear);

            WarnThemesBasedOnCurrentFile(legacySettings);

            LARMapInfo.ActivityYear = this.DefaultActivityYear;
            SQLDBManager.Instance.ConnectionString = DefaultConnectionString;
            SQLDBManager.Instance.CensusYear = this.DefaultCensusYear;
            this.mapConfigSettingForm1.CensusYear = this.DefaultCensusYear;
            this.mapConfigSettingForm1.StartThreadsForDataTree(this.DefaultCensusYear);
            this.SaveLastSetting();
            SetCurrentLARFilterText();

            return true;
        }

        private int CalculateCensusYear(int activityYear)
        {
            if (activityYear <= 2002)
            {
                return 2000;
            }
            else if (activityYear > 2002 && activityYear < 2012)
            {
                return 2000;
            }
            else
            {
                return 2010;
            }
        }

        public bool CurrentFileExistsInDatabase(DefaultLarInfo defLarInfo)
        {
            bool currentFileFound = false;
            string currentFileName = string.Empty;
            if (!string.IsNullOrEmpty(defLarInfo.FullPath)
                && defLarInfo.FullPath.Contains(@"\"))
            {
                string[] pathParts = defLarInfo.FullPath.Split(new char[]{'\\'});
                if (pathParts != null)
                {
                    currentFileName = pathParts[pathParts.Length - 1];
                }
            }
            else
            {
                currentFileName = defLarInfo.FullPath;
            }

            DataTable custCoordLarDataInfos = SQLDBManager.Instance.GetCustCoordLarDataInfoFromDB(currentFileName.TrimEnd(), false);
            if (custCoordLarDataInfos != null 
                && custCoordLarDataInfos.Rows != null
                && custCoordLarDataInfos.Rows.Count > 0)
            {
                currentFileFound = true;
            }

            return currentFileFound;
        }

        void WarnThemesBasedOnCurrentFile(LegacyMapInfo legacySettings)
        {
            if (legacySettings != null
                && legacySettings.ThemeInfoSettings != null
                && legacySettings.ThemeInfoSettings.Themes != null
                && legacySettings.ThemeInfoSettings.Themes.Count > 0)
            {
                foreach (LegacyTheme legacyTheme in legacySettings.ThemeInfoSettings.Themes)
                {
                    foreach (LegacyMapVar mapVar in legacyTheme.MapVars)
                    {
                        if (string.Compare(mapVar.VarSource, "lardata", true) == 0)
                        {
                            MessageBox.Show("Current File for the " + legacySettings.ThemeInfoSettings.GetLegacyThemeTypeDescription(legacyTheme.ThemeType)
                                + " rangedTheme could not be\r\nfound and the saved map may not be fully restored.");
                        }
                    }
                }
            }
        }

        public void SetWorkstationID(int CensusYear, int ActivityYear)
        {
            if (!string.IsNullOrEmpty(this.DefaultConnectionString))
            {
                string[] tokens = this.DefaultConnectionString.Split(new char[] { ';' });
                bool changed = false;
                if (tokens.Length > 0)
                {
                    int index = -1;
                    string key = string.Empty;
                    string value = string.Empty;

                    for (int i = 0; i < tokens.Length; i++)
                    {
                        index = tokens[i].IndexOf('=');
                        if (index >= 0)
                        {
                            key = tokens[i].Substring(0, index);
                            value = tokens[i].Substring(index + 1);

                            if (string.Compare(key, "Workstation ID", true) == 0)
                            {
                                if (value.Length < 8)
                                {
                                    break;
                                }

                                value = value.Substring(0, value.Length - 8);
                                value = value + CensusYear.ToString() + ActivityYear.ToString();

                                tokens[i] = key + "=" + value;
                                changed = true;
                                break;
                            }
                        }
                    }
                }

                if (changed)
                {
                    StringBuilder sb = new StringBuilder();
                    for (int i = 0; i < tokens.Length; i++)
                    {

                        sb.Append(tokens[i]);
                        sb.Append(";");
                    }
                    this.DefaultConnectionString = sb.ToString();
                }
            }
        }     

        public int SavePrintLayout(string mapName, SavedMapType mapType)
        {

            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            int savedMapId = 0;

            string savedMapName = Path.GetFileName(mapName);
            string virtualFolderName = Path.GetDirectoryName(mapName);
            int virtualFolderId = _workspaceManager.GetSavedMapVirtualFolderID(virtualFolderName);
            try
            {
                Application.DoEvents();
                Cursor.Current = Cursors.WaitCursor;
                string fakeMapName = (mapType == SavedMapType.SavedMap) ? "Map1" : "Layout1";
                

                savedMapId = _workspaceManager.SaveFakeMap(virtualFolderId, savedMapName, fakeMapName, CurrentUser.Id, mapType);

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex,"ExceptionPolicy");
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }

            return savedMapId;
        }
    }
}
