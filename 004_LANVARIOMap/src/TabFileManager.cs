/*
 * Manages the MapInfo tables and feature layers behind a map control. It reads the newest feature
 * of a table, checks for tab files under the map data path, loads workspace files, and builds the
 * thematic view of geographic areas. The main path runs from ApplyMapSettingsOnMap into the
 * five-argument ShowArea. That method picks a layer alias from the census and activity years and
 * prepares the LANVARIOThemeLayer and cbank2 temporary tables through CreateMemoryTable. It then
 * opens the caller's DataTable as "adoDataTable" and joins it to the boundary layer on FIPS_55
 * with MapInfo SQL. Tables, layers and ThemeManager.Instance flags are shared state, so the order
 * of these calls matters.
 */
using System;
using System.Collections;
using System.IO;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using MapInfo.Data;
using LANVARIO.Map.Entities;
using LANVARIO.Map.View;
using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Persistence;
using MapInfo.Styles;
using MapInfo.FeatureProcessing;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Manager;

namespace LANVARIO.Map
{
    /// <summary>
    /// The class is for reading, loading tab file, featurelayer, related table and applying legend control on the tabfile
    /// </summary>
    public class TabFileManager : IDisposable
    {
        /// <summary>
        /// The map control that supplies MapDataPath, the map and its layers, the census and
        /// activity years, and the wait and enable helpers. It is set once in the constructor and
        /// read by nearly every method here.
        /// </summary>
        private MapControl MapControl { get; set; }
        /// <summary>
        /// Label sources keyed by an integer. In this class the dictionary is only cleared, in
        /// Dispose.
        /// </summary>
        private Dictionary<int, LabelSource> _source = new Dictionary<int, LabelSource>();

        public TabFileManager(MapControl map)
        {
            MapControl = map;
        }


        /// <summary>
        /// Opens its own MIConnection and selects every row of the named table ordered by MI_Key
        /// descending. It returns the first non-null current feature, which is the row with the
        /// highest key. It returns null when the table has no rows or when anything throws; the
        /// exception goes to the "ExceptionPolicy" handler instead of the caller.
        /// </summary>
        public Feature GetMostRecentFeature(string table)
        {
            MIConnection connection = null;
            MICommand command = null;
            MIDataReader MIDataReader = null;

            try
            {
                // The table name is wrapped in double quotes as an identifier and concatenated
                // into the command. MI_Key is selected next to * so the ordering column is part of
                // the result.
                string commandText = "Select *, MI_key From \"" + table + "\" Order By MI_Key Desc";
                connection = new MIConnection();
                connection.Open();
                command = new MICommand(commandText, connection);
                MIDataReader = command.ExecuteReader();

                if (MIDataReader != null)
                {
                    while (MIDataReader.Read())
                    {
                        if (MIDataReader.Current != null)
                        {
                            // Returning from inside the try still runs the finally block, so the
                            // reader, command and connection are closed before the feature reaches
                            // the caller.
                            return MIDataReader.Current;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The Enterprise Library handler's return value is ignored. Execution continues to
                // the cleanup and then to the null return.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // Cleanup runs in reverse order of creation: reader, command, then connection.
                // Each is null-checked because the exception may have come before that object was
                // assigned.
                if (MIDataReader != null)
                {
                    MIDataReader.Close();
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
            }

            // Reached when no row was read or when an exception was handled.
            return null;
        }

        /// <summary>
        /// This method will check whether tab file exist if not showing message to the user
        /// else it will return true or false
        /// </summary>
        /// <param name="tabFileName">Tab File Name with extension</param>
        /// <returns>File Exists or Not</returns>
        public bool isExists(string tabFileName)
        {
            // Writes "declaring type.method" to the Enterprise Library log for tracing. Most
            // public methods here start with the same call.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            // The extension test upper-cases the name first, so it ignores case. For example,
            // "counties" becomes MapDataPath + "\counties.tab", while "Counties.TAB" is used
            // unchanged. Any name containing ".tab" anywhere counts as already having the
            // extension.
            return File.Exists(MapControl.MapDataPath + ("\\") + ((tabFileName.ToUpper().IndexOf(".TAB") > -1) ? tabFileName : tabFileName + ".tab"));
        }

        /// <summary>
        /// Method returns the Table of the tab file by searching in folder
        /// </summary>
        /// <param name="tabFileName">Tab File Name with extension</param>
        /// <returns>Table Associated with the Tab File</returns>
        public Table getTableFolder(string tabFileName)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));


            // Logs the call and returns null.
            return null;
        }

        /// <summary>
        /// Method returns the Table of the map.
        /// </summary>
        /// <param name="tabFileName">Tab File Name with extension</param>
        /// <returns>Table Associated with the Tab File</returns>
        public Table getTableFromMap(string tabFileName)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            // Logs the call and returns null.
            return null;
        }

        /// <summary>
        /// Method returns the Table of given Feature Layer
        /// </summary>
        /// <param name="featureLayer">Feature Layer</param>
        /// <returns>Table</returns>
        public Table getTable(FeatureLayer featureLayer)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            // Logs the call and returns null; the featureLayer argument is not read.
            return null;
        }


        /// <summary>
        /// Method returns the Feature Layer of the map.
        /// </summary>
        /// <param name="tabFileName">Tab File Name with extension</param>
        /// <returns>FeatureLayer</returns>
        public FeatureLayer getFeatureLayerFromFolder(string tabFileName)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            // Wraps whatever getTableFolder returns in a new FeatureLayer. The layer is not added
            // to the map here.
            return new FeatureLayer(this.getTableFolder(tabFileName));
        }

        /// <summary>
        /// Method returns the Feature Layer of the map.
        /// </summary>
        /// <param name="tabFileName">Tab File Name with extension</param>
        /// <returns>FeatureLayer</returns>
        public FeatureLayer getFeatureLayerFromMap(string tabFileName)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));


            // Wraps whatever getTableFromMap returns in a new FeatureLayer without adding it to
            // the map.
            return new FeatureLayer(this.getTableFromMap(tabFileName));
        }

        /// <summary>
        /// Method returns the Feature Layer of the Tab File
        /// </summary>
        /// <param name="table">Tab File Name with extension</param>
        /// <returns>FeatureLayer</returns>
        public FeatureLayer getFeatureLayer(Table table)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            // Creates a new FeatureLayer on every call. The caller has to insert it into the map's
            // layers for it to be drawn.
            return new FeatureLayer(table);
        }

        /// <summary>
        /// Mouse Action - Load MWS FIle Method
        /// </summary>
        /// <param name="fileName">fileName - The Mws File Name</param>
        public void LoadMWSFile(string fileName)
        {
            // The outer try covers logging and path building. The inner try covers the workspace
            // load and always puts the cursor back.
            try
            {
                Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // A null or empty name does nothing, not even logging past the first line.
                if (fileName != null && !fileName.Equals(string.Empty))
                {
                    Cursor.Current = Cursors.WaitCursor;

                    // The name is taken as relative to MapDataPath, so "areas.mws" becomes
                    // MapDataPath + "\areas.mws". A missing file returns quietly, before the inner
                    // try.
                    string fileName1 = MapControl.MapDataPath + ("\\") + fileName;

                    if (!File.Exists(fileName1))
                    {
                        return;
                    }

                    try
                    {
                        WorkSpaceLoader loadWorkspace = new WorkSpaceLoader(fileName1);

                        // The workspace is loaded into the control's underlying map first. Then
                        // the legend is rebuilt so it lists the layers the workspace added; doing
                        // it the other way round would show the old layer set.
                        loadWorkspace.Load(MapControl.Map.Map);
                        MapControl.LoadLegend();
                    }
                    catch (Exception ex)
                    {
                        ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                    }
                    finally
                    {
                        // Runs whether the load succeeded or threw.
                        Cursor.Current = Cursors.Default;
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// This method will create the temporary layer
        /// </summary>
        public void CreateThematicLayer()
        {
            try
            {
                // Acts only when LANVARIOThemeLayer is not yet on the map, so a second call does
                // nothing.
                FeatureLayer featureLayerTemp = MapControl.Map.Map.Layers["LANVARIOThemeLayer"] as FeatureLayer;

                if (featureLayerTemp == null)
                {
                    bool closeTable;
                    // Returns the existing LANVARIOThemeLayer table, emptied or rebuilt, or a new
                    // temporary native table. The current ApplyTheme flag is passed in. The
                    // recreate flag returned through closeTable is not needed here because the
                    // layer is always new.
                    Table tableTemp = CreateMemoryTable("LANVARIOThemeLayer", "LANVARIOThemeLayer", ThemeManager.Instance.ApplyTheme, out closeTable);

                    if (tableTemp != null)
                    {
                        featureLayerTemp = new FeatureLayer(tableTemp);
                        // On an empty map the layer goes to index 0. Otherwise it goes to index
                        // Count - 1, so with 5 layers it is inserted at 4, just before the last
                        // entry in the collection.
                        MapControl.Map.Map.Layers.Insert((MapControl.Map.Map.Layers.Count == 0) ? 0 : MapControl.Map.Map.Layers.Count - 1, featureLayerTemp);
                        // The layer starts hidden. ShowArea enables it again when a later join
                        // finds matching areas.
                        featureLayerTemp.Enabled = false;
                    }

                    // Without an open "Tract" table the method stops here. It leaves the empty
                    // theme layer in place and ThemeManager unchanged.
                    Table tabTable = Session.Current.Catalog.GetTable("Tract");
                    if (tabTable == null)
                    {
                        return;
                    }

                    // Searches Tract for rows where state is '01'. SetColumns receives a single
                    // string holding the whole column list, including the alias Name for FIPS_55.
                    // SearchForFeature returns one feature, which is copied into the theme table.
                    SearchInfo searchInfo = MapInfo.Data.SearchInfoFactory.SearchWhere("state='01'");
                    searchInfo.QueryDefinition.SetColumns(new string[] { "FIPS_55 Name,Obj,Mi_Style" });
                    Feature getSearchResult = Session.Current.Catalog.SearchForFeature(tabTable.Alias, searchInfo);
                    tableTemp.InsertFeature(getSearchResult);
                    // Theming is switched on with a placeholder theme name, and ThemeManager is
                    // pointed at the new layer.
                    ThemeManager.Instance.ApplyTheme = true;
                    ThemeManager.Instance.ApplyThemeName = "No layer selected";
                    ThemeManager.Instance.ApplyThemeLayer = featureLayerTemp;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// This method will apply boundary settings for the areas
        /// </summary>
        /// <param name="applyMapSettings">applyMapSettings</param>
        public void ApplyMapSettingsOnMap(ApplyMapSettingsEventArgs applyMapSettings, bool isActiveFilterEmpty)
        {
            try
            {
                // A null argument returns before the controls are disabled, so the UI is left as
                // it was.
                if (applyMapSettings == null)
                {
                    return;
                }

                // Keeps the latest settings in a shared field on GetMapConfigurationSettings so
                // other code can read what was last applied.
                Entities.GetMapConfigurationSettings.applyMapSettingsEventArgs = applyMapSettings;

                //disable controls before map operation 
                MapControl.EnableDisableControls(false);

               // The map control's WaitForResponse is called before and after the area rebuild,
               // with the controls disabled in between.
               MapControl.WaitForResponse();

                // Hands the area, its type, the data table, the assessment switch and the filter
                // flag to the five-argument ShowArea, which does the table and layer work.
                ShowArea(applyMapSettings.GeoBreakDownArea, applyMapSettings.Type, applyMapSettings.Table,
                    applyMapSettings.isAssessmenTractOn, isActiveFilterEmpty);

                // Data labels are rebuilt after ShowArea has replaced the theme and cbank2 tables.
                // Both arguments are null.
                CustomLabelHelper.Instance.CreateDataLable(null, null);

                MapControl.WaitForResponse();

                //enable controls after map operation
                MapControl.EnableDisableControls(true);
            }
            catch (Exception ex)
            {
                // Controls are re-enabled in the catch as well. Otherwise an exception from
                // ShowArea would skip the enabling call above and leave the UI locked.
                MapControl.EnableDisableControls(true);
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Three-argument form of ShowArea. It chooses a layer alias, rebuilds LANVARIOThemeLayer
        /// and cbank2, joins the DataTable to the boundary layer on FIPS_55, and copies the
        /// matching features into both tables with InsertFeatures. Unlike the five-argument form,
        /// it writes no Label column and does no assessment buffering.
        /// </summary>
        public void ShowArea(string geoBreakDownArea, AreaType areaType, DataTable dataTable)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            try
            {
                MapInfo.Mapping.FeatureStyleModifier featureStyleModifier = null;
                FeatureOverrideStyleModifier featureOverrideStyleModifier = null;

                string layerAlias = string.Empty;

                // Tract and County choose their alias from the activity years, the same way
                // GetLayerBasedOnCensusYearAndActivityYear does. For example, last 2003 and
                // default 2005 asks GetLayerAlias for the default years. Last 2006 and default
                // 2005 reuses ThemeManager.LastLayerAlias if it is set.
                if (AreaType.Tract == areaType || AreaType.County == areaType)
                {
                    if (MapControl.LastActivityYear != MapControl.DefaultActivityYear)
                    {
                        if (MapControl.LastActivityYear < 2004 && MapControl.DefaultActivityYear >= 2004)
                        {
                            //Previous Activity Year maps are applied on the last activity year.
                            layerAlias = ThemeManager.Instance.GetLayerAlias(areaType, MapControl.DefaultCensusYear, MapControl.DefaultActivityYear);
                        }
                        else
                        {
                            layerAlias = ThemeManager.Instance.LastLayerAlias;
                            if (string.IsNullOrEmpty(layerAlias))
                            {
                                layerAlias = ThemeManager.Instance.GetLayerAlias(areaType, MapControl.DefaultCensusYear, MapControl.DefaultActivityYear);
                            }
                        }
                    }
                    else
                    {
                        layerAlias = ThemeManager.Instance.GetLayerAlias(areaType, MapControl.DefaultCensusYear, MapControl.DefaultActivityYear);
                    }
                }
                else
                {
                    //display all the years for state.
                    layerAlias = ThemeManager.Instance.GetLayerAlias(areaType, MapControl.DefaultCensusYear, MapControl.DefaultActivityYear);
                }

                // The default selection is cleared so that the join results added below end up as
                // the only selected features.
                Session.Current.Selections.DefaultSelection.Clear();
                bool closeTable;
                // closeTable comes back true when the theme table was newly created or recreated.
                // In that case a fresh FeatureLayer is built for it further down.
                Table tableTemp = CreateMemoryTable("LANVARIOThemeLayer", layerAlias, ThemeManager.Instance.ApplyTheme, out closeTable);

                //no theme selected
                Table cosmaticTable = Session.Current.Catalog.GetTable("cbank2");
                // cbank2 is created once, as a temp table in the map's display coordinate system
                // with Name and MapData columns. Later calls find it in the catalog and reuse it.
                if (cosmaticTable == null)
                {
                    TableInfo cosmaticInfo = TableInfoFactory.CreateTemp("cbank2", ((FeatureViewer) MapControl.Map.Map).GetDisplayCoordSys());
                    cosmaticInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("Name", 254));
                    cosmaticInfo.Columns.Add(ColumnFactory.CreateIndexedDoubleColumn("MapData"));

                    cosmaticTable = Session.Current.Catalog.CreateTable(cosmaticInfo);
                }

                // These checks come after both tables are prepared, so a null DataTable still
                // leaves them in the catalog. Only the current theme is cleared.
                if (dataTable == null)
                {
                    ThemeManager.Instance.GetTheme = null;
                    return;
                }
                // A DataTable whose only column is captioned "Error" means there is no data. The
                // user is told, and the progress bar is set to 100 and hidden.
                if (dataTable.Columns.Count == 1 && dataTable.Columns[0].Caption == "Error")
                {
                    MessageBox.Show("Data is not available.");
                    ThemeManager.Instance.MapControl.SetProgressBarValue(100);
                    ThemeManager.Instance.MapControl.HideProgressBar();
                    return;
                }

                // Any adoDataTable left from an earlier call is closed first, so the alias can be
                // opened again over this DataTable.
                Session.Current.Catalog.CloseTable("adoDataTable");
                //create output table
                TableInfoAdoNet adoDataTable = new TableInfoAdoNet("adoDataTable");
                adoDataTable.ReadOnly = false;
                adoDataTable.DataTable = dataTable;

                // Opening the TableInfoAdoNet registers the DataTable in the catalog under
                // adoDataTable.Alias, so the MapInfo SQL below can join it by name.
                Session.Current.Catalog.OpenTable(adoDataTable);

                MIConnection miConnection = new MIConnection();
                MICommand miCommand = miConnection.CreateCommand();

                // A new MIConnection starts closed and must be opened before the command runs.
                if (miConnection.State != ConnectionState.Open)
                {
                    miConnection.Open();
                }

                // The join keeps only boundary rows whose FIPS_55 matches a DataTable row. Its
                // outputs Name, Obj, Mi_Style and MapData (from Fld68) line up with the Name,
                // MapData, geometry and style columns of the theme table.
                if (areaType != AreaType.MSA)
                {
                    miCommand.CommandText =
                        "SELECT " + adoDataTable.Alias + ".FIPS_55 Name," + layerAlias + ".Obj," + layerAlias + ".Mi_Style," + adoDataTable.Alias + ".Fld68 MapData" +
                        " FROM " + adoDataTable.Alias + "," + layerAlias +
                        " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55";
                }
                else
                {
                    //Added condition in where clause as state to get the data from correct state
                    miCommand.CommandText =
                        "SELECT " + adoDataTable.Alias + ".FIPS_55 Name," + layerAlias + ".Obj," + layerAlias + ".Mi_Style," + adoDataTable.Alias + ".Fld68 MapData" +
                        " FROM " + adoDataTable.Alias + "," + layerAlias +
                        " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and " + layerAlias + ".State=" + adoDataTable.Alias + ".State";
                }

                // The result set holds the joined features and drives selection, layer creation
                // and the cbank2 copy below.
                IResultSetFeatureCollection iResultFeatureCollection = miCommand.ExecuteFeatureCollection();

                // The first modifier of the boundary layer is captured so that, when no theme is
                // applied, its styles can be copied onto the theme layer.
                FeatureLayer theLayer = MapControl.Map.Map.Layers[layerAlias] as FeatureLayer;
                if (theLayer != null)
                {
                    if (theLayer.Modifiers.Count > 0)
                    {
                        featureStyleModifier = theLayer.Modifiers[0];
                        featureOverrideStyleModifier = featureStyleModifier as FeatureOverrideStyleModifier;
                    }
                }

                if (iResultFeatureCollection.Count > 0)
                {
                    // Matching features are copied into the theme table and selected. Their
                    // combined envelope is stored in MapState.currentResultSetFeatureCollection.
                    tableTemp.InsertFeatures(iResultFeatureCollection);

                    Session.Current.Selections.DefaultSelection.Add(iResultFeatureCollection);
                    Entities.MapState.currentResultSetFeatureCollection = iResultFeatureCollection.Envelope;
                    
                    FeatureLayer featureLayerTemp = MapControl.Map.Map.Layers[tableTemp.Alias] as FeatureLayer;

                    // The layer index is capped at 8. For example, 12 layers gives index 8, 5
                    // layers gives 4, and an empty map gives 0 through the Math.Max clamp.
                    if (closeTable || featureLayerTemp == null)
                    {
                        featureLayerTemp = new FeatureLayer(tableTemp);
                        MapControl.Map.Map.Layers.Insert((MapControl.Map.Map.Layers.Count > 8 ? 8 : Math.Max(MapControl.Map.Map.Layers.Count - 1, 0)), featureLayerTemp);
                    }
                    else
                    {
                        if (!featureLayerTemp.Enabled)
                            featureLayerTemp.Enabled = true;
                    }

                    // With no theme applied, the boundary layer's area, line, text and symbol
                    // styles are copied into a new override on the theme layer. If the boundary
                    // table's description is "State" in any case, the copy is replaced by the
                    // outline from CreateStateStyles. ThemeManager's layer and theme are then
                    // cleared.
                    if (featureStyleModifier != null && !ThemeManager.Instance.ApplyTheme)
                    {
                        CompositeStyle cStyle = new CompositeStyle(featureOverrideStyleModifier.Style.AreaStyle,
                                                featureOverrideStyleModifier.Style.LineStyle,
                                                featureOverrideStyleModifier.Style.TextStyle,
                                                featureOverrideStyleModifier.Style.SymbolStyle);

                        if (theLayer.Table.TableInfo.Description.ToLower().Equals("State".ToLower()))
                        {
                            cStyle = new CompositeStyle(CreateStateStyles(), null, null, null);
                            featureOverrideStyleModifier = new FeatureOverrideStyleModifier(layerAlias, cStyle);
                        }
                        else
                        {
                            featureOverrideStyleModifier = new FeatureOverrideStyleModifier(layerAlias, cStyle);
                        }

                        featureLayerTemp.Modifiers.Append(featureOverrideStyleModifier);
                        ThemeManager.Instance.ApplyThemeLayer = null;
                        ThemeManager.Instance.GetTheme = null;

                    }
                    else
                    {
                        // With theming on, the theme layer is handed to ThemeManager and
                        // GetModifyRangedThemeDlg is called on it.
                        ThemeManager.Instance.ApplyThemeLayer = featureLayerTemp;
                        ThemeManager.Instance.GetModifyRangedThemeDlg();
                    }
                }
                else
                {
                    //Display Change #6 - NM. Showing Information Message when a value is NULL (no record in databases)
                    if (ThemeManager.Instance.ApplyTheme)
                    {
                        // The message appears only when theming was requested. In either case the
                        // empty theme table is closed so the next call creates it again.
                        MessageBox.Show("Thematic Shading data is not available for the specified Map.");
                    }

                    tableTemp.Close();
                }

                miConnection.Close();
                miCommand.Dispose();


                // cbank2 is emptied only when a layer for it is already on the map. When theming
                // is on, it then receives the same features and gets a layer at fixed index 2 if
                // none exists.
                if (iResultFeatureCollection != null && iResultFeatureCollection.Count > 0)
                {
                    FeatureLayer featureLayerTemp = MapControl.Map.Map.Layers[cosmaticTable.Alias] as FeatureLayer;

                    if (cosmaticTable != null && featureLayerTemp != null)
                    {
                        cosmaticTable.Clear();
                        featureLayerTemp.Table.Clear();
                    }

                    if (ThemeManager.Instance.ApplyTheme)
                    {
                        cosmaticTable.InsertFeatures(iResultFeatureCollection);
                        featureLayerTemp = MapControl.Map.Map.Layers[cosmaticTable.Alias] as FeatureLayer;

                        if (featureLayerTemp == null || !MapControl.Map.Map.Layers.Contains(featureLayerTemp))
                        {
                            featureLayerTemp = new FeatureLayer(cosmaticTable);
                            MapControl.Map.Map.Layers.Insert(2, featureLayerTemp);
                        }
                        else
                        {
                            if (!featureLayerTemp.Enabled)
                                featureLayerTemp.Enabled = true;
                        }
                    }
                }
                else
                {
                    // No matches closes cbank2, so the catalog lookup on the next call finds
                    // nothing and the table is built again.
                    cosmaticTable.Close();
                }

                if (iResultFeatureCollection != null)
                {
                    iResultFeatureCollection.Close();
                }

                miConnection.Close();
                miCommand.Dispose();

                // The ADO.NET table is closed at the end so the caller's DataTable stays
                // registered only while this method runs.
                Session.Current.Catalog.CloseTable(adoDataTable.Alias);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Main area builder, called from ApplyMapSettingsOnMap. It optionally captures a buffered
        /// outline of the previous theme layer and rebuilds LANVARIOThemeLayer and cbank2. It sets
        /// three MapInfo SQL commands through the per-area helpers, runs them, and then sets the
        /// theme layer's style or hands it to ThemeManager. The order of the snapshot and the table
        /// rebuild matters, as noted below.
        /// </summary>
        public void ShowArea(string geoBreakDownArea, AreaType areaType, DataTable dataTable, 
        bool isAssessmentOn, bool isActiveFilterEmpty)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            try
            {
                // The whole body is skipped for a null DataTable or when the first column is named
                // exactly "error". The comparison is case-sensitive, so a single column named
                // "Error" passes here and is caught later by the caption test.
                if (dataTable != null && dataTable.Columns[0].ColumnName != "error")
                {
                    FeatureStyleModifier featureStyleModifier = null;
                    FeatureOverrideStyleModifier featureOverrideStyleModifier = null;

                    // Set by the snapshot table creation when assessment is on, and false
                    // otherwise. The layer step after the join reads this flag together with
                    // whether a layer already exists.
                    bool closeTable = false;

                    MapControl.WaitForResponse();

                    // Uses the same year rules as the three-argument overload; see
                    // GetLayerBasedOnCensusYearAndActivityYear for examples.
                    string layerAlias = GetLayerBasedOnCensusYearAndActivityYear(areaType);

                    Session.Current.Selections.DefaultSelection.Clear();


                    Feature assessmentTractFeature = null;

                    MapControl.WaitForResponse();

                    // The assessment area is the union of whatever the previous call left in
                    // LANVARIOThemeLayer, grown outward by
                    // DefaultOutsideAssessmentTractsBufferInMiles miles. This must happen before
                    // CreateMemoryTable is called for LANVARIOThemeLayer further down, because
                    // that call empties or rebuilds the table and the outline would be lost.
                    if (isAssessmentOn)
                    {
                        IResultSetFeatureCollection iResultFC = null;
                        // Every row and column of LANVARIOThemeLayer is read, and
                        // FeatureProcessor.Combine merges the rows into one feature. The buffer is
                        // passed 100 as its resolution argument, so a buffer setting of 2 grows
                        // the outline by 2 miles on every side.
                        SearchInfo searchInfo = MapInfo.Data.SearchInfoFactory.SearchAll();
                        searchInfo.QueryDefinition.SetColumns(new string[] { "*" });
                        iResultFC = Session.Current.Catalog.Search("LANVARIOThemeLayer", searchInfo);
                        FeatureProcessor featureProcessor = new FeatureProcessor();
                        assessmentTractFeature = featureProcessor.Combine(iResultFC);
                        assessmentTractFeature.Geometry = assessmentTractFeature.Geometry.Buffer(
                            MapControl.DefaultOutsideAssessmentTractsBufferInMiles, DistanceUnit.Mile, 100);


                        // The theme table and cbank2 are copied into the
                        // LANVARIOAllTractAssessment tables before either is emptied below. This
                        // keeps the full set of areas available after the view is narrowed to the
                        // assessment area.
                        Table tableAllTractAssessment = CreateMemoryTable("LANVARIOAllTractAssessmentLayer",
                        "LANVARIOAllTractAssessmentLayer", false, out closeTable);

                        // The theme table is looked up again for the copy. The search result is
                        // closed once Combine has produced the outline.
                        Table cosmaticTableTemp = Session.Current.Catalog.GetTable("LANVARIOThemeLayer");
                        iResultFC.Close();
                        if (cosmaticTableTemp != null)
                        {
                            MIConnection miConnection1 = new MIConnection();
                            miConnection1.Open();
                            MICommand miCommand1 = miConnection1.CreateCommand();
                            // "insert into ... select *" copies every row. The columns are matched
                            // by position, so the snapshot table and the source table must share
                            // the layout from CreateInfoNativeTable.
                            miCommand1.CommandText = "insert into " + tableAllTractAssessment.Alias + " select * from " + cosmaticTableTemp.Alias;
                            miCommand1.ExecuteNonQuery();
                            miConnection1.Close();
                        }

                        // cbank2 is copied into its own snapshot table in the same way, before it
                        // is emptied or recreated further down.
                        cosmaticTableTemp = Session.Current.Catalog.GetTable("cbank2");
                        bool closeTable1;
                        // Like the snapshot call above, passing false stores false in
                        // ThemeManager.LastApplyTheme. So when ApplyTheme is true, the
                        // LANVARIOThemeLayer call below sees a mismatch and closes and recreates
                        // that table.
                        Table tableAllTractAssessmentForCosmatic = CreateMemoryTable("LANVARIOAllTractAssessmentLayerCBank2",
                                                            "LANVARIOAllTractAssessmentLayerCBank2", false, out closeTable1);

                        if (cosmaticTableTemp != null)
                        {
                            MIConnection miConnection2 = new MIConnection();
                            miConnection2.Open();
                            MICommand insertCommand2 = miConnection2.CreateCommand();
                            insertCommand2.CommandText = "insert into " + tableAllTractAssessmentForCosmatic.Alias + " select * from " + cosmaticTableTemp.Alias;
                            insertCommand2.ExecuteNonQuery();
                            miConnection2.Close();
                        }
                    }


                    bool reloadTable = false;

                    // This call must stay after the assessment snapshot above, because it may
                    // clear or close LANVARIOThemeLayer.
                    Table tableTemp = CreateMemoryTable("LANVARIOThemeLayer", layerAlias, ThemeManager.Instance.ApplyTheme, out reloadTable);

                    // labelCaption names the boundary-layer column that feeds the Label column.
                    // The helpers splice it into SQL as layerAlias.labelCaption.
                    string labelCaption = ThemeManager.Instance.GetLabelCaption(layerAlias);

                    // An open cbank2 is reused and emptied. Otherwise it is created through
                    // CreateMemoryTable with the five-column layout that the insert commands
                    // expect.
                    Table cosmaticTableTemp1 = Session.Current.Catalog.GetTable("cbank2");
                    if (cosmaticTableTemp1 == null)
                    {
                        bool closeCosmatics = false;
                        cosmaticTableTemp1 = CreateMemoryTable("cbank2", layerAlias, ThemeManager.Instance.ApplyTheme, out closeCosmatics);
                    }
                    else
                    {
                        cosmaticTableTemp1.Clear();
                    }
                    if (dataTable == null)
                    {
                        ThemeManager.Instance.GetTheme = null;
                        return;
                    }
                    // Same "Error" marker handling as the three-argument overload. By this point
                    // both the theme table and cbank2 are already prepared.
                    if (dataTable.Columns.Count == 1 && dataTable.Columns[0].Caption == "Error")
                    {
                        MessageBox.Show("Data is not available.");
                        ThemeManager.Instance.MapControl.SetProgressBarValue(100);
                        ThemeManager.Instance.MapControl.HideProgressBar();
                        return;
                    }

                    // The previous adoDataTable is closed so this DataTable can be opened under
                    // the same alias.
                    Session.Current.Catalog.CloseTable("adoDataTable");
                    //create output table
                    TableInfoAdoNet adoDataTable = new TableInfoAdoNet("adoDataTable");
                    adoDataTable.ReadOnly = false;
                    adoDataTable.DataTable = dataTable;

                    MapControl.WaitForResponse();


                    Session.Current.Catalog.OpenTable(adoDataTable);

                    MapControl.WaitForResponse();

                    MIConnection miConnection = new MIConnection();
                    MICommand miCommand = miConnection.CreateCommand();
                    // The three commands share one connection. The first returns the joined
                    // features; the second and third insert the same rows into the theme table and
                    // into cbank2. Their text is set by the helper chosen below.
                    MICommand miCommand2 = miConnection.CreateCommand();
                    MICommand miCommand3 = miConnection.CreateCommand();

                    if (miConnection.State != ConnectionState.Open)
                    {
                        miConnection.Open();
                    }

                    IResultSetFeatureCollection iResultFeatureCollection = null;

                    // Each helper only sets CommandText. The AssessmentOn versions add
                    // MI_Intersects(obj,@MiFeature) so that only areas touching the buffered
                    // outline are kept.
                    if (isAssessmentOn)
                    {
                        if (areaType != AreaType.MSA)
                        {
                            if (AreaType.State == areaType)
                                ShowAreaStateAssessmentOn(layerAlias, tableTemp, labelCaption, cosmaticTableTemp1, adoDataTable, miCommand, miCommand2, miCommand3);
                            else if (AreaType.County == areaType)
                                ShowAreaCountyAssessmentOn(layerAlias, tableTemp, labelCaption, cosmaticTableTemp1, adoDataTable, miCommand, miCommand2, miCommand3);
                            else if (AreaType.Tract == areaType)
                                ShowAreaTractAssessmentOn(layerAlias, tableTemp, labelCaption, cosmaticTableTemp1, adoDataTable, miCommand, miCommand2, miCommand3);
                        }
                        else
                        {
                            ShowAreaMSAAssessmentOn(layerAlias, tableTemp, labelCaption, cosmaticTableTemp1, adoDataTable, miCommand, miCommand2, miCommand3);
                        }



                        // The outline geometry is bound as @MiFeature on all three commands after
                        // their text is set and before any of them runs.
                        miCommand.Parameters.Add("@MiFeature", assessmentTractFeature.Geometry);
                        miCommand2.Parameters.Add("@MiFeature", assessmentTractFeature.Geometry);
                        miCommand3.Parameters.Add("@MiFeature", assessmentTractFeature.Geometry);

                        MapControl.WaitForResponse();

                        // The SELECT runs first, and its result drives layers and selection. The
                        // two inserts then fill the theme table and cbank2 through SQL, not
                        // through InsertFeatures as in the three-argument overload.
                        iResultFeatureCollection = miCommand.ExecuteFeatureCollection();
                        miCommand2.ExecuteNonQuery();
                        miCommand3.ExecuteNonQuery();

                        MapControl.WaitForResponse();
                    }
                    else
                    {

                        if (areaType != AreaType.MSA)
                        {
                            if (AreaType.State == areaType)
                                ShowAreaStateAssessmentOFF(layerAlias, tableTemp, labelCaption, cosmaticTableTemp1, adoDataTable, miCommand, miCommand2, miCommand3);
                            else if (AreaType.County == areaType)
                                ShowAreaCountyAssessmentOFF(layerAlias, tableTemp, labelCaption, cosmaticTableTemp1, adoDataTable, miCommand, miCommand2, miCommand3);
                            else if (AreaType.Tract == areaType)
                                ShowAreaTractAssessmentOFF(layerAlias, tableTemp, labelCaption, cosmaticTableTemp1, adoDataTable, miCommand, miCommand2, miCommand3);
                        }
                        else
                        {
                            ShowAreaMSAAssessmentOFF(layerAlias, tableTemp, labelCaption, cosmaticTableTemp1, adoDataTable, miCommand, miCommand2, miCommand3);
                        }

                        MapControl.WaitForResponse();
                        MapControl.WaitForResponse();

                        // Same execution order as the assessment branch, without the spatial
                        // parameter.
                        iResultFeatureCollection = miCommand.ExecuteFeatureCollection();
                        miCommand2.ExecuteNonQuery();
                        miCommand3.ExecuteNonQuery();
                        MapControl.WaitForResponse();

                    }

                    // The boundary layer's first modifier is captured as in the three-argument
                    // overload.
                    FeatureLayer theLayer = MapControl.Map.Map.Layers[layerAlias] as FeatureLayer;

                    if (theLayer != null)
                    {
                        if (theLayer.Modifiers.Count > 0)
                        {
                            featureStyleModifier = theLayer.Modifiers[0];
                            featureOverrideStyleModifier = featureStyleModifier as FeatureOverrideStyleModifier;
                        }
                    }
                    if (iResultFeatureCollection.Count > 0)
                    {
                        // Only the envelope is stored. Unlike the three-argument overload, the
                        // features are not added to the default selection.
                        Entities.MapState.currentResultSetFeatureCollection = iResultFeatureCollection.Envelope;
                        
                        FeatureLayer featureLayerTemp = MapControl.Map.Map.Layers[tableTemp.Alias] as FeatureLayer;

                        if (closeTable || featureLayerTemp == null)
                        {
                            featureLayerTemp = new FeatureLayer(tableTemp);
                            // The new theme layer goes to index 8 when the map has more than 8
                            // layers, or to Count - 1 otherwise. For example, 12 layers gives 8
                            // and 5 layers gives 4.
                            MapControl.Map.Map.Layers.Insert((MapControl.Map.Map.Layers.Count > 8 ? 8 : MapControl.Map.Map.Layers.Count - 1), featureLayerTemp);
                        }
                        else
                        {
                            if (!featureLayerTemp.Enabled)
                                featureLayerTemp.Enabled = true;
                        }

                        // Only when a label column was found does ThemeManager copy label sources
                        // from the boundary layer alias to the theme layer, with "Label" as the
                        // third argument.
                        if (!string.IsNullOrEmpty(labelCaption))
                        {
                            ThemeManager.Instance.CopyLabelSources(layerAlias, featureLayerTemp.Alias, "Label");
                        }

                        // An empty active filter, or a boundary modifier with no theme, gives the
                        // theme layer the outline from CreateStateStyles for every area type.
                        // ThemeManager's layer and theme are cleared. With theming on, the layer
                        // goes to ThemeManager with IsNewAssessmentmap set to 1. Otherwise
                        // ThemeManager is just cleared.
                        if ((featureStyleModifier != null && !ThemeManager.Instance.ApplyTheme ) || isActiveFilterEmpty)
                        {
                            //this composite style has been modified for NM - [*] - Assessment Percentage Background
                            CompositeStyle cStyle = (featureOverrideStyleModifier == null) ? null : new CompositeStyle(featureOverrideStyleModifier.Style.AreaStyle,
                                                    featureOverrideStyleModifier.Style.LineStyle,
                                                    featureOverrideStyleModifier.Style.TextStyle,
                                                    featureOverrideStyleModifier.Style.SymbolStyle);

                            cStyle = new CompositeStyle(CreateStateStyles(), null, null, null);
                            featureOverrideStyleModifier = new FeatureOverrideStyleModifier(layerAlias, cStyle);

                            featureLayerTemp.Modifiers.Append(featureOverrideStyleModifier);

                            ThemeManager.Instance.ApplyThemeLayer = null;
                            ThemeManager.Instance.GetTheme = null;

                        }
                        else if (ThemeManager.Instance.ApplyTheme)
                        {
                            ThemeManager.Instance.ApplyThemeLayer = featureLayerTemp;
                            ThemeManager.Instance.IsNewAssessmentmap = 1;                            
                            ThemeManager.Instance.GetModifyRangedThemeDlg();
                        }
                        else
                        {
                            ThemeManager.Instance.ApplyThemeLayer = null;
                            ThemeManager.Instance.GetTheme = null;
                        }
                    }
                    else
                    {
                        //Display Change #6 - NM. Showing Information Message when a value is NULL (no record in databases)
                        if (ThemeManager.Instance.ApplyTheme)
                        {

                            // Unlike the three-argument overload, the message is collected under
                            // key 1 in the control's thematicsNotFoundMessage instead of being
                            // shown at once.
                            ThemeManager.Instance.MapControl.thematicsNotFoundMessage.Add(1, "Thematic Shading data is not available for the specified map.");
                        }


                        // The empty theme table is closed so the next call recreates it.
                        tableTemp.Close();

                   }

                    miConnection.Close();
                    miCommand.Dispose();

                    MIConnection mIConnection1 = new MIConnection();
                    miCommand = mIConnection1.CreateCommand();

                    if (mIConnection1.State != ConnectionState.Open)
                    {
                        mIConnection1.Open();
                    }

                    // Adds or re-enables the cbank2 layer when there were matches, and closes
                    // cbank2 otherwise.
                    CreateCBank2Layer(cosmaticTableTemp1, iResultFeatureCollection);

                    if (iResultFeatureCollection != null)
                    {
                        iResultFeatureCollection.Close();
                    }

                    mIConnection1.Close();
                    miCommand.Dispose();

                    miCommand2.Dispose();
                    miCommand3.Dispose();

                    // The ADO.NET table is released last, after every command that joins it has
                    // run.
                    Session.Current.Catalog.CloseTable(adoDataTable.Alias);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }



        /// <summary>
        /// This method will add a cosmetic layer for a new feature
        /// </summary>
        /// <param name="cosmaticTempTable"></param>
        /// <param name="iResultFC"></param>
        private void CreateCBank2Layer(Table cosmaticTempTable, IResultSetFeatureCollection iResultFC)
        {
            // With a non-empty result set, makes sure a layer named after the cosmetic table sits
            // at fixed index 2, or enables it if it is hidden. With a null or empty result set,
            // the table is closed so the next ShowArea call recreates it through
            // CreateMemoryTable.
            if (iResultFC != null && iResultFC.Count > 0)
            {
                FeatureLayer featureLayerTemp = MapControl.Map.Map.Layers[cosmaticTempTable.Alias] as FeatureLayer;
                string featureLayerTempAlias = cosmaticTempTable.Alias;

                MapControl.WaitForResponse();

                if (featureLayerTemp == null || !MapControl.Map.Map.Layers.Contains(featureLayerTemp))
                {
                    featureLayerTemp = new FeatureLayer(cosmaticTempTable, featureLayerTempAlias);
                    MapControl.Map.Map.Layers.Insert(2, featureLayerTemp);
                }                
                else
                {
                    if (!featureLayerTemp.Enabled) 
                        featureLayerTemp.Enabled = true;
                }
            }
            else
            {
                cosmaticTempTable.Close();
            }
        }

        /// <summary>
        /// This method will return which layer has to be applied on the map, based on census year and activity year of all areas.
        /// </summary>
        /// <param name="areaType">areatype</param>
        /// <returns>layer</returns>
        private string GetLayerBasedOnCensusYearAndActivityYear(AreaType areaType)
        {
            // Tract and County use GetLayerAlias for the default years when the last and default
            // activity years match, or when they move from before 2004 to 2004 or later. Any other
            // difference reuses LastLayerAlias unless it is empty. For example, last 2010 and
            // default 2008 reuses LastLayerAlias. Every other area type always calls
            // GetLayerAlias.
            string layerAlias = string.Empty;
            if (AreaType.Tract == areaType || AreaType.County == areaType)
            {
                if (MapControl.LastActivityYear != MapControl.DefaultActivityYear)
                {
                    if (MapControl.LastActivityYear < 2004 && MapControl.DefaultActivityYear >= 2004)
                    {
                        //Previous Activity Year maps are applied on the last activity year.
                        layerAlias = ThemeManager.Instance.GetLayerAlias(areaType, MapControl.DefaultCensusYear, MapControl.DefaultActivityYear);
                    }
                    else
                    {
                        layerAlias = ThemeManager.Instance.LastLayerAlias;
                        if (string.IsNullOrEmpty(layerAlias))
                        {
                            layerAlias = ThemeManager.Instance.GetLayerAlias(areaType, MapControl.DefaultCensusYear, MapControl.DefaultActivityYear);
                        }
                    }
                }
                else
                {
                    layerAlias = ThemeManager.Instance.GetLayerAlias(areaType, MapControl.DefaultCensusYear, MapControl.DefaultActivityYear);
                }
            }
            else
            {
                //display all the years for state.
                layerAlias = ThemeManager.Instance.GetLayerAlias(areaType, MapControl.DefaultCensusYear, MapControl.DefaultActivityYear);
            }
            return layerAlias;
        }
        
        /// <summary>
        /// Sets the three MSA command texts without assessment; nothing is executed here. The
        /// parameter named cosmaticTable receives the theme table, and cosmaticTableTemp receives
        /// cbank2. The join needs both FIPS_55 and State to match.
        /// </summary>
        private void ShowAreaMSAAssessmentOFF(string layerAlias, Table cosmaticTable, string labelCaption, Table cosmaticTableTemp, TableInfoAdoNet adoDataTable, MICommand miCommand0,MICommand miCommand2,MICommand miCommand3)
        {
            // Name comes from the DataTable's FIPS_55 and MapData from Fld68. The column order
            // Name, MapData, Label, Obj, Mi_Style follows the Name, MapData, Label, geometry,
            // style layout, which is what lets the inserts match by position.
            miCommand0.CommandText = "SELECT " + adoDataTable.Alias + ".FIPS_55 Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                +layerAlias+".Obj,"+layerAlias+ ".Mi_Style"+
                "  FROM  " + adoDataTable.Alias + "," + layerAlias + " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and "
                + layerAlias + ".State=" + adoDataTable.Alias + ".State";

            miCommand2.CommandText =
                       "insert into  " + cosmaticTable.Alias + "   SELECT " + adoDataTable.Alias + ".FIPS_55 Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                       + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
               "  FROM  " + adoDataTable.Alias + "," + layerAlias + " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and "
               + layerAlias + ".State=" + adoDataTable.Alias + ".State";

            miCommand3.CommandText =
                       "insert into  " + cosmaticTableTemp.Alias + "   SELECT " + adoDataTable.Alias + ".FIPS_55 Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                       + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
               "  FROM  " + adoDataTable.Alias + "," + layerAlias + " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and "
               + layerAlias + ".State=" + adoDataTable.Alias + ".State";

        }
        /// <summary>
        /// Tract version of the OFF texts: the same columns as MSA, joined on FIPS_55 alone.
        /// </summary>
        private void ShowAreaTractAssessmentOFF(string layerAlias, Table cosmaticTable, string labelCaption, Table cosmaticTableTemp, TableInfoAdoNet adoDataTable, MICommand miCommand0,MICommand miCommand2, MICommand miCommand3)
        {
            miCommand0.CommandText = "SELECT " + adoDataTable.Alias + ".FIPS_55 Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                 + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
         "  FROM  " + adoDataTable.Alias + "," + layerAlias + " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55";

            miCommand2.CommandText =
                         "insert into  " + cosmaticTable.Alias + "   SELECT " + adoDataTable.Alias + ".FIPS_55 Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                         + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
                 "  FROM  " + adoDataTable.Alias + "," + layerAlias + " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55";

            miCommand3.CommandText =
                         "insert into  " + cosmaticTableTemp.Alias + "   SELECT " + adoDataTable.Alias + ".FIPS_55 Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                         + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
                 "  FROM  " + adoDataTable.Alias + "," + layerAlias + " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55";

        }
        /// <summary>
        /// County version: Name comes from the boundary layer's Name column instead of the
        /// DataTable's FIPS_55, so labels show the area name.
        /// </summary>
        private void ShowAreaCountyAssessmentOFF(string layerAlias, Table cosmaticTable, string labelCaption, Table cosmaticTableTemp, TableInfoAdoNet adoDataTable, MICommand miCommand0, MICommand miCommand2, MICommand miCommand3)
        {
            miCommand0.CommandText = "SELECT " + layerAlias + ".Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                 + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
         "  FROM  " + adoDataTable.Alias + "," + layerAlias + " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55";

            miCommand2.CommandText =
                         "insert into  " + cosmaticTable.Alias + "   SELECT " + layerAlias + ".Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                         + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
                 "  FROM  " + adoDataTable.Alias + "," + layerAlias + " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55";

            miCommand3.CommandText =
                "insert into  " + cosmaticTableTemp.Alias + "   SELECT " + layerAlias + ".Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
        "  FROM  " + adoDataTable.Alias + "," + layerAlias + " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55";

        }
        /// <summary>
        /// State version: Name comes from the layer's State_abr column, joined on FIPS_55 only.
        /// </summary>
        private void ShowAreaStateAssessmentOFF(string layerAlias, Table cosmaticTable, string labelCaption, Table cosmaticTableTemp, TableInfoAdoNet adoDataTable, MICommand miCommand0, MICommand miCommand2, MICommand miCommand3)
        {
            miCommand0.CommandText = "SELECT " + layerAlias + ".State_abr Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                 + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
         "  FROM  " + adoDataTable.Alias + "," + layerAlias + " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55";

            miCommand2.CommandText =
                         "insert into  " + cosmaticTable.Alias + "  SELECT " + layerAlias + ".State_abr Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                         + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
                 "  FROM  " + adoDataTable.Alias + "," + layerAlias + " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55";

            miCommand3.CommandText =
                        "insert into  " + cosmaticTableTemp.Alias + "  SELECT " + layerAlias + ".State_abr Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                        + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
                "  FROM  " + adoDataTable.Alias + "," + layerAlias + " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55";

        }

        private void ShowAreaMSAAssessmentOn(string layerAlias, Table cosmaticTable, string labelCaption, Table cosmaticTableTemp, TableInfoAdoNet adoDataTable, MICommand miCommand0, MICommand miCommand2, MICommand miCommand3)
        {
            miCommand0.CommandText = "SELECT " + adoDataTable.Alias + ".FIPS_55 Name," + layerAlias+ ".Obj," + layerAlias + ".Mi_Style,"
                + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label" +
              " FROM " + adoDataTable.Alias + "," + layerAlias +
             " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and "
             + layerAlias + ".State=" + adoDataTable.Alias + ".State and MI_Intersects(obj,@MiFeature) = 'true'";

            miCommand2.CommandText = "insert into  " + cosmaticTable.Alias + "  SELECT " + adoDataTable.Alias + ".FIPS_55 Name," + adoDataTable.Alias + ".Fld68 MapData," +
                layerAlias + "." + labelCaption + " Label, "
                + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
         "  FROM " + adoDataTable.Alias + "," + layerAlias +
        " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and "
        + layerAlias + ".State=" + adoDataTable.Alias + ".State and MI_Intersects(obj,@MiFeature) = 'true'";

            miCommand3.CommandText = "insert into  " + cosmaticTableTemp.Alias + "  SELECT " + adoDataTable.Alias + ".FIPS_55 Name," + adoDataTable.Alias + ".Fld68 MapData," +
                layerAlias + "." + labelCaption + " Label, "
                + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
         "  FROM " + adoDataTable.Alias + "," + layerAlias +
        " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and "
        + layerAlias + ".State=" + adoDataTable.Alias + ".State and MI_Intersects(obj,@MiFeature) = 'true'";

        }
        /// <summary>
        /// Tract with assessment: FIPS_55 join plus the MI_Intersects filter. Name and MapData come
        /// from the DataTable.
        /// </summary>
        private void ShowAreaTractAssessmentOn(string layerAlias, Table cosmaticTable, string labelCaption, Table cosmaticTableTemp, TableInfoAdoNet adoDataTable, MICommand miCommand0,MICommand miCommand2, MICommand miCommand3)
        {

            miCommand0.CommandText = "SELECT " + adoDataTable.Alias + ".FIPS_55 Name," + layerAlias + ".Obj," + layerAlias + ".Mi_Style," + adoDataTable.Alias + ".Fld68 MapData," +
                layerAlias + "." + labelCaption + " Label" +
         "  FROM  " + adoDataTable.Alias + "," + layerAlias +
        " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and MI_Intersects(obj,@MiFeature) = 'true'";

            miCommand2.CommandText =
                            "insert into  " + cosmaticTable.Alias + "   SELECT " + adoDataTable.Alias + ".FIPS_55 Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                            + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
                    "   FROM " + adoDataTable.Alias + "," + layerAlias +
                   " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and MI_Intersects(obj,@MiFeature) = 'true'";

            miCommand3.CommandText =
                           "insert into  " + cosmaticTableTemp.Alias + "   SELECT " + adoDataTable.Alias + ".FIPS_55 Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                           + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
                   "   FROM " + adoDataTable.Alias + "," + layerAlias +
                  " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and MI_Intersects(obj,@MiFeature) = 'true'";

        }
        /// <summary>
        /// County with assessment: Name is taken from the boundary layer's Name column, with the
        /// intersection filter added to each text.
        /// </summary>
        private void ShowAreaCountyAssessmentOn(string layerAlias, Table cosmaticTable, string labelCaption, Table cosmaticTableTemp, TableInfoAdoNet adoDataTable, MICommand miCommand0, MICommand miCommand2, MICommand miCommand3)
        {
            miCommand0.CommandText = "SELECT " + layerAlias + ".Name," + layerAlias + ".Obj," + layerAlias + ".Mi_Style," + adoDataTable.Alias + ".Fld68 MapData," +
                layerAlias + "." + labelCaption + " Label" +
        " FROM " + adoDataTable.Alias + "," + layerAlias +
       " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and MI_Intersects(obj,@MiFeature) = 'true'";

            miCommand2.CommandText =
                     "insert into  " + cosmaticTable.Alias + "   SELECT " + layerAlias + ".Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                     + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
             "   FROM " + adoDataTable.Alias + "," + layerAlias +
            " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and MI_Intersects(obj,@MiFeature) = 'true'";

            miCommand3.CommandText =
                    "insert into  " + cosmaticTableTemp.Alias + "   SELECT " + layerAlias + ".Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                    + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
            "   FROM " + adoDataTable.Alias + "," + layerAlias +
           " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and MI_Intersects(obj,@MiFeature) = 'true'";

        }
        /// <summary>
        /// State with assessment: Name is the layer's State_abr, filtered by intersection with the
        /// buffered outline.
        /// </summary>
        private void ShowAreaStateAssessmentOn(string layerAlias, Table cosmaticTable, string labelCaption, Table cosmaticTableTemp, TableInfoAdoNet adoDataTable, MICommand miCommand0, MICommand miCommand2, MICommand miCommand3)
        {
            miCommand0.CommandText = "SELECT " + layerAlias + ".State_abr Name,"+adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                 + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
         "  FROM " + adoDataTable.Alias + "," + layerAlias +
        " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and MI_Intersects(obj,@MiFeature) = 'true'";

            miCommand2.CommandText =
                     "insert into  " + cosmaticTable.Alias + "   SELECT " + layerAlias + ".State_abr Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                     + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
             "  FROM " + adoDataTable.Alias + "," + layerAlias +
            " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and MI_Intersects(obj,@MiFeature) = 'true'";

            miCommand3.CommandText =
                      "insert into  " + cosmaticTableTemp.Alias + "   SELECT " + layerAlias + ".State_abr Name," + adoDataTable.Alias + ".Fld68 MapData," + layerAlias + "." + labelCaption + " Label, "
                      + layerAlias + ".Obj," + layerAlias + ".Mi_Style" +
              "  FROM " + adoDataTable.Alias + "," + layerAlias +
             " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55 and MI_Intersects(obj,@MiFeature) = 'true'";

        }
        /// <summary>
        /// This Method Will Create the Temporary Layer on Current Map.
        /// </summary>
        /// <param name="tableAlias">Alias Name of the Table</param>
        /// <param name="tableName">Name of the Table to be assigned</param>
        /// <returns>Temporary Table Created</returns>
        public Table CreateMemoryTable(string tableAlias, string tableName, bool isTemVisiable, out bool closeTable)
        {
            // Returns a usable table for the alias and reports through closeTable whether it was
            // recreated. With no table, one is created. If the theme flag and activity year are
            // unchanged, a table whose description equals the alias is emptied. One whose
            // description lacks tableName is rebuilt, and one whose description contains tableName
            // is returned with its rows intact. A changed flag or year always rebuilds.
            Table reTable = Session.Current.Catalog.GetTable(tableAlias);
           
            bool isClose = false;
            try
            {
                Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                if (reTable != null)
                {
                    // Both conditions compare against state from earlier calls. LastApplyTheme is
                    // written in the finally below, and the activity years come from the map
                    // control.
                    if (ThemeManager.Instance.LastApplyTheme == isTemVisiable && MapControl.LastActivityYear == MapControl.DefaultActivityYear)
                    {
                        // The description is set at creation to the alias when theming is on, and
                        // to tableName otherwise. So a table created while theming is on is
                        // emptied here on the next call with the same flags.
                        if (reTable.TableInfo.Description.Equals(tableAlias))
                        {
                         
                            try
                            {
                                // A failed Clear is handled and logged, and the uncleared table is
                                // still returned.
                                reTable.Clear();
                            }
                            catch (Exception ex)
                            {
                                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                            }
                        }
                        else if (!reTable.TableInfo.Description.Contains(tableName))
                        {
                            // The range legend theme is cleaned before every rebuild or fresh
                            // creation, and isClose tells callers that layers built on the old
                            // table cannot be reused.
                            ThemeManager.Instance.CleanRangeLegendTheme();
                            isClose = true;
                            reTable.Close();
                            TableInfoNative nativeTableInfo = CreateInfoNativeTable(tableAlias, ThemeManager.Instance.ApplyTheme ? tableAlias : tableName);

                            reTable = Session.Current.Catalog.CreateTable(nativeTableInfo);
                        }
                    }
                    else
                    {
                        ThemeManager.Instance.CleanRangeLegendTheme();

                        isClose = true;
                        reTable.Close();
                        TableInfoNative nativeTableInfo = CreateInfoNativeTable(tableAlias, ThemeManager.Instance.ApplyTheme ? tableAlias : tableName);

                        reTable = Session.Current.Catalog.CreateTable(nativeTableInfo);
                    }
                }
                else
                {
                    ThemeManager.Instance.CleanRangeLegendTheme();

                    isClose = true;

                    TableInfoNative nativeTableInfo = CreateInfoNativeTable(tableAlias, ThemeManager.Instance.ApplyTheme ? tableAlias : tableName);

                    reTable = Session.Current.Catalog.CreateTable(nativeTableInfo);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // Runs even when creation fails, so the next call always compares against the
                // latest requested flag.
                ThemeManager.Instance.LastApplyTheme = isTemVisiable;
            }

            // Callers that see true build a new FeatureLayer instead of enabling an existing one.
            closeTable = isClose;
            return reTable;
        }

        /// <summary>
        /// This method will create TableInfoNative object with specified columns
        /// </summary>
        /// <param name="tableAlias">Alias Name of the Table</param>
        /// <param name="tableName">Name of the Table to be assigned</param>
        /// <returns>Table Info Native</returns>
        public TableInfoNative CreateInfoNativeTable(string tableAlias, string tableName)
        {
            // Builds a temporary native table with Name (indexed string, 254), MapData (indexed
            // double), Label (indexed string, 254), a geometry column in the display coordinate
            // system, and a style column. The insert-select commands depend on this column order.
            TableInfoNative nativeTableInfo = new TableInfoNative(tableAlias);
            nativeTableInfo.Temporary = true;
            nativeTableInfo.Description = tableName;
            nativeTableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("Name", 254));
            nativeTableInfo.Columns.Add(ColumnFactory.CreateIndexedDoubleColumn("MapData"));
            nativeTableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("Label", 254));
            nativeTableInfo.Columns.Add(ColumnFactory.CreateFeatureGeometryColumn(((FeatureViewer)MapControl.Map.Map).GetDisplayCoordSys()));
            nativeTableInfo.Columns.Add(ColumnFactory.CreateStyleColumn());
            return nativeTableInfo;
        }


        public Table MapInfoTableInfoMemTable(string tableAlias, string tableName, bool isTemVisiable)
        {
            // If the table exists, isTemVisiable is true and its description equals the alias, the
            // table is returned as it is. In that case every feature of LANVARIODataLabelLayer is
            // read into a local list and that label table is cleared. Otherwise the table is
            // closed and rebuilt as a memory table, or created when it is absent.
            Table reTable = Session.Current.Catalog.GetTable(tableAlias);
            if (reTable != null)
            {
                if (isTemVisiable && reTable.TableInfo.Description.Equals(tableAlias))
                {
                    IResultSetFeatureCollection iResultFC = null;
                    try
                    {
                        ArrayList keyArray = new ArrayList();

                        Table tableLabel = Session.Current.Catalog.GetTable("LANVARIODataLabelLayer");
                        SearchInfo searchInfo = MapInfo.Data.SearchInfoFactory.SearchAll();
                        searchInfo.QueryDefinition.SetColumns(new string[] { "*" });
                        iResultFC = Session.Current.Catalog.Search(tableLabel.Alias, searchInfo);

                        // Each feature of the search result is added to keyArray, which lives only
                        // inside this block.
                        Array.ForEach(iResultFC.OfType<Feature>().ToArray(),
                                     new Action<Feature>(tabFeature => { keyArray.Add(tabFeature); }));

                        if (tableLabel != null)
                        {
                            tableLabel.Clear();
                        }
                    }
                    catch (Exception ex)
                    {
                        ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                    }
                    finally
                    {
                        if (iResultFC != null)
                        {
                            // The search result is closed whether or not reading or clearing
                            // threw.
                            iResultFC.Close();
                        }
                    }
                }
                else
                {
                    reTable.Close();
                    // The alias is passed as both arguments, so the new table's description equals
                    // the alias. The next call with isTemVisiable true therefore takes the first
                    // branch.
                    TableInfoMemTable memTable = CreateMemoryNativeTable(tableAlias, tableAlias);
                    reTable = Session.Current.Catalog.CreateTable(memTable);

                }
            }
            else
            {
                TableInfoMemTable memTable = CreateMemoryNativeTable(tableAlias, tableAlias);
                reTable = Session.Current.Catalog.CreateTable(memTable);
            }
            return reTable;
        }

        /// <summary>
        /// This method will create TableInfoMemTable object with specified columns
        /// </summary>
        /// <param name="tableAlias">Alias Name of the Table</param>
        /// <param name="tableName">Name of the Table to be assigned</param>
        /// <returns>Table Info Mem Table</returns>
        public TableInfoMemTable CreateMemoryNativeTable(string tableAlias, string tableName)
        {
            // Memory table with Name, MapData, geometry and style columns. It has no Label column,
            // so its layout differs from the native tables that the ShowArea insert commands fill.
            TableInfoMemTable memTable = new TableInfoMemTable(tableAlias);
            memTable.Description = tableName;
            memTable.Columns.Add(ColumnFactory.CreateIndexedStringColumn("Name", 254));
            memTable.Columns.Add(ColumnFactory.CreateIndexedDoubleColumn("MapData"));
            memTable.Columns.Add(ColumnFactory.CreateFeatureGeometryColumn(((FeatureViewer)MapControl.Map.Map).GetDisplayCoordSys()));
            memTable.Columns.Add(ColumnFactory.CreateStyleColumn());
            return memTable;
        }

        /// <summary>
        /// This method will delete all the selected labels
        /// </summary>
        /// <param name="point">Clicked Point</param>
        /// <param name="layerAlias">Layer Alias Name</param>
        public void DeleteSelectedLabel(Point point, string layerAlias)
        {
            // Finds features of the layerAlias table near the clicked point and deletes them by
            // key. The point's X and Y are passed as a DPoint in the map's display coordinate
            // system, with 7 as the final SearchNearest argument.
            Table table = Session.Current.Catalog.GetTable(layerAlias);
            List<Key> keyArray = new List<Key>();
            bool isMultiFeatureSelected = false;
            try
            {
                SearchInfo searchInfo = MapInfo.Data.SearchInfoFactory.SearchNearest(MapControl.Map.Map,
                    new DPoint(point.X, point.Y), ((FeatureViewer)MapControl.Map.Map).GetDisplayCoordSys(), 7);

                // isMultiFeatureSelected records whether more than one feature was found, and
                // every found feature's key is collected for deletion.
                IResultSetFeatureCollection iResultFC = Session.Current.Catalog.Search(layerAlias, searchInfo);
                IFeatureEnumerator enumerator = iResultFC.GetFeatureEnumerator();
                if (iResultFC != null && iResultFC.Count > 1)
                {
                    isMultiFeatureSelected = true;
                }
                foreach (Feature feature in enumerator)
                {
                    keyArray.Add(feature.Key);
                }
            }
            catch (MIException ex)
            {
                // Only MIException is caught here. Any other exception still runs the finally
                // block and then propagates to the caller.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                if (keyArray != null)
                {
                    // Deletion runs in the finally, so keys collected before a failure are still
                    // deleted one by one.
                    foreach (Key key in keyArray)
                    {
                        table.DeleteFeature(key);
                    }
                }
            }
        }

        /// <summary>
        /// This method will create the area style used for state boundaries.
        /// </summary>
        public AreaStyle CreateStateStyles()
        {
            // Builds the area style used as the outline override: a 1-pixel black line of pattern
            // 2 with a fill of pattern 2. It returns null if construction throws.
            AreaStyle mAreaStyle = null;
            try
            {
                Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                    double lineWidth = 1.00;
                    int lineType = 2;
                    System.Drawing.Color lineStyle = System.Drawing.Color.Black;
                    int patType = 2;
                    System.Drawing.Color areaBack = System.Drawing.Color.Transparent;
                    // The 2.55 factor scales a 0 to 100 value onto the 0 to 255 alpha range. 0 ×
                    // 2.55 gives alpha 0, so the fill is fully transparent and only the outline
                    // shows; 100 would give 255.
                    System.Drawing.Color fillColor = System.Drawing.Color.FromArgb(Convert.ToInt32(0 * 2.55), areaBack);

                    // The line style is cloned before it is placed in the area style, and it is
                    // cast to BaseLineStyle as the constructor expects.
                    mAreaStyle = new AreaStyle((BaseLineStyle)new SimpleLineStyle(new LineWidth(lineWidth, LineWidthUnit.Pixel), lineType, lineStyle).Clone(),
                                                        new SimpleInterior(patType, fillColor));
            }

            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return mAreaStyle;
        }

        #region IDisposable Members

        private bool disposed = false;

        /// <summary>
        /// Standard dispose pattern. SuppressFinalize is called after cleanup, although no
        /// finalizer is declared in this class.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            // The disposed flag makes repeated calls do nothing. The only managed cleanup is
            // clearing _source.
            if (!this.disposed)
            {
                if (disposing)
                {
                    _source.Clear();
                }
            }

            // Set even for a call with disposing false, so a later Dispose(true) would not clear
            // _source.
            disposed = true;
        }

        #endregion
    }
}
