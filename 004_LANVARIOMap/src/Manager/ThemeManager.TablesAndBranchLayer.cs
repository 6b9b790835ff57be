using System;
using System.Linq;
using System.Drawing;
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Mapping;
using MapInfo.Mapping.Thematics;
using System.Collections.Generic;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using MapInfo.Styles;

namespace LANVARIO.Map.Manager
{
    public partial class ThemeManager : IDisposable
    {
        #region - class fields

        /// <summary>
        /// BranchMapping: This represents the theme created on Branch Layer.
        /// </summary>
        public IndividualValueTheme BranchMappingTheme { get; set; }

        /// <summary>
        /// Represents Ranged Theme
        /// </summary>
        public RangedTheme BranchMappingRangedTheme { get; set; }

        #endregion -

        /// <summary>
        /// Creates an empty Memory tavle with a single column added based on the passed-in data.
        /// 1) The table exists, isTemVisiable = true and the table description equals the tableAlias
        ///     In this case the existing table will be cleared and returned. i.e not create a new MemTable
        /// 2) In other possible cases (except condition 1)
        ///     a) Table existed 
        ///         Close the table and a new mem table will be created and return the table. 
        ///     b) Table not Existed, A new temp mem table will be created and return the table.
        /// </summary>
        /// <param name="tableAlias">The alias name of memory table</param>
        /// <param name="isTemVisiable">boolean flag , to know whether the table is visible</param>
        /// <param name="column">The column name need to be added.</param>
        /// <param name="closeTable">out boolean flag , to know whether the table is close or not</param>
        /// <returns></returns>
        public Table CreateMemoryTable(string tableAlias, bool isTemVisiable, string column, out bool closeTable)
        {
            // The lookup is by alias, so any open table with this alias, whatever its origin, is
            // either reused or closed below.
            var table = Session.Current.Catalog.GetTable(tableAlias);
            var setClose = false;
            try
            {
                Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
                #region
                if (table != null)
                {
                    // An existing table is reused only when the caller asks for a visible table
                    // and its description still equals the alias. Any other existing table with
                    // this alias is closed and rebuilt with the single requested column.
                    if (isTemVisiable && table.TableInfo.Description.Equals(tableAlias))
                    {
                        try
                        {
                            // Clearing keeps the same table object, so layers already bound to it
                            // stay attached. A failure here is handled by the policy and the
                            // uncleared table is still returned.
                            table.Clear();
                        }
                        catch (Exception ex)
                        {
                            ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                        }
                    }
                    else
                    {
                        // The flag is set before the close and create calls. If either throws, the
                        // caller still sees true, and the returned table may be the closed one.
                        setClose = true;
                        table.Close();
                        TableInfoMemTable temLayerTableInfo = CreateInfoNativeTable(tableAlias, tableAlias, new string[] { column });
                        table = Session.Current.Catalog.CreateTable(temLayerTableInfo);
                    }
                }
                else
                {
                    setClose = true;
                    TableInfoMemTable temLayerTableInfo = CreateInfoNativeTable(tableAlias, tableAlias, new string[] { column });
                    table = Session.Current.Catalog.CreateTable(temLayerTableInfo);
                }
                #endregion
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            // closeTable is true whenever a new table was built. It is false only when an existing
            // table was reused, so the caller can tell a fresh table from a cleared one.
            closeTable = setClose;
            return table;
        }

        /// <summary>
        /// Creates an empty In memory (Native) table based on the passed in data
        /// </summary>
        /// <param name="tableAlias">Table Alias for the table being created</param>
        /// <param name="tableName">Table Name for the table being created</param>
        /// <param name="columns">Column names that need to be added to the table info `created</param>
        /// <returns>Table Info created in the in-memory table</returns>
        public TableInfoMemTable CreateInfoNativeTable(string tableAlias, string tableName, string[] columns)
        {
            // Column order is fixed: Name, then one indexed double per entry in columns, then
            // Label, geometry and style. For example, columns {"Pop"} gives Name, Pop, Label,
            // geometry, style.
            TableInfoMemTable tableInfo = new TableInfoMemTable(tableAlias);
            tableInfo.Temporary = true;
            tableInfo.Description = tableName;
            tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("Name", 254));
            // An empty columns array adds no double columns. A null array makes Array.ForEach
            // throw ArgumentNullException.
            Array.ForEach(columns, col => tableInfo.Columns.Add(ColumnFactory.CreateIndexedDoubleColumn(col)));
            tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("Label", 254));
            // The geometry uses the map's current display coordinate system, so features must be
            // in that system when inserted.
            tableInfo.Columns.Add(ColumnFactory.CreateFeatureGeometryColumn(this.MapControl.Map.Map.GetDisplayCoordSys()));
            tableInfo.Columns.Add(ColumnFactory.CreateStyleColumn());
            return tableInfo;
        }

        /// <summary>
        /// Creates an empty In memory (Native) table based on the passed in data
        /// </summary>
        /// <param name="tableAlias">Table Alias for the table being created</param>
        /// <param name="columns">Column names that need to be added to the table info `created</param>
        /// <param name="tableName">Table Name for the table being created</param>
        /// <returns>Table Info created in the in-memory table</returns>
        public TableInfoNative CreateInfoNativeTable(string tableAlias, string[] columns, string tableName)
        {
            // This overload differs only by parameter order. It builds a native table with no
            // Label column: Name, the double columns, geometry, style.
            TableInfoNative tableInfo = new TableInfoNative(tableAlias);
            tableInfo.Temporary = true;
            tableInfo.Description = tableName;
            tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("Name", 254));
            Array.ForEach(columns, col => tableInfo.Columns.Add(ColumnFactory.CreateIndexedDoubleColumn(col)));
            tableInfo.Columns.Add(ColumnFactory.CreateFeatureGeometryColumn(this.MapControl.Map.Map.GetDisplayCoordSys()));
            tableInfo.Columns.Add(ColumnFactory.CreateStyleColumn());
            return tableInfo;
        }

        /// <summary>
        /// Returns the layer name that should define the extent of the map. This is the first polygon
        /// feature layer on the map that is not one of the application's own working layers. If no such
        /// layer is found the default top boundary layer name is returned.
        /// </summary>
        /// <returns>Layer name that defines the maximum extend of the map</returns>
        public string GetTopBoundaryLayer()
        {
            // This default is returned when no layer qualifies or when an exception is handled
            // below.
            var topLayerName = this.MapControl.DefaultTopBoundaryLayerName;
            FeatureLayer layer = null;
            MapInfo.Data.GeometryColumn geometryColumn = null;
            var layerTypes = new LayerType[1];
            IMapLayerFilter layerFilter = null;
            try
            {
                Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
                #region
                layerTypes[0] = LayerType.Feature;
                layerFilter = MapLayerFilterFactory.FilterByLayerType(layerTypes);
                foreach (IMapLayer mapLayer in this.MapControl.Map.Map.Layers.GetMapLayerEnumerator(layerFilter))
                {
                    // The filter yields only feature layers, so this cast is expected to succeed.
                    layer = mapLayer as FeatureLayer;
                    // The application's own working layers are excluded so that only a real
                    // boundary layer can define the map extent.
                    if (
                        layer.Alias != "User Defined Features" &&
                        layer.Alias != "LANVARIOTempThematicOverlayLayer" &&
                        layer.Alias != "LANVARIOTempDotDensityLayer" &&
                        layer.Alias != "LANVARIOTempPieLayer" &&
                        layer.Alias != "LANVARIOThemeLayer" &&
                        layer.Alias != "LANVARIOTempPlotAnAddress" &&
                        layer.Alias != "Selected_Area" &&
                        layer.Alias != "cbank2" &&
                        layer.Alias != "Outline" &&
                        layer.Alias != "Branches")
                    {
                        // Only the first column is checked. A layer whose first column is not a
                        // geometry column is skipped even if it has geometry elsewhere.
                        geometryColumn = layer.Table.TableInfo.Columns[0] as MapInfo.Data.GeometryColumn;
                        if (geometryColumn == null) continue;

                        // Both Polygon and MultiPolygon qualify. Any other predominant type moves
                        // on to the next layer.
                        if (geometryColumn.PredominantGeometryType.ToString() != "Polygon")
                        {
                            if (geometryColumn.PredominantGeometryType.ToString() != "MultiPolygon")
                            {
                                continue;
                            }
                        }

                        // The first qualifying layer in enumeration order wins.
                        topLayerName = layer.Alias.Trim();
                        break;
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return topLayerName;
        }

        /// <summary>
        /// This reorders the known working layers to their fixed positions and returns each found
        /// layer's Enabled state, keyed by layer name.
        /// </summary>
        public Dictionary<string, bool> SwapLayerIndexOnMap()
        {
            // Key: Layer Name, value: Enabled or disabled
            Dictionary<string, bool> mapEnableLayer = new Dictionary<string, bool>();

            // An empty map resets the preference flag and the cached positions, so they are
            // rebuilt for the next map.
            if (this.MapControl.Map.Map.Layers.Count == 0)
            {
                this.LayerControlPrefrencesOn = false;
                layerIndexOnMap.Clear();
                return mapEnableLayer;
            }
            // Positions are cached only once, and only when the map has more than five layers. The
            // last two are computed from the layer count at that moment. For example, with 10
            // layers the overlay is cached as 8 and the theme layer as 9.
            if (layerIndexOnMap.Count == 0 && this.MapControl.Map.Map.Layers.Count > 5)
            {
                layerIndexOnMap.Clear();
                layerIndexOnMap.Add("User Defined Features", 0);
                layerIndexOnMap.Add("Selected_Area", 1);
                layerIndexOnMap.Add("LANVARIODataLabelLayer", 1);
                layerIndexOnMap.Add("cbank2", 2);
                layerIndexOnMap.Add("LANVARIOTempDotDensityLayer", 3);
                layerIndexOnMap.Add("PieTheme", 2);
                // These two cached values go stale when the count changes, which is why the moves
                // below recompute Count - 1 and Count - 2 at move time.
                layerIndexOnMap.Add("LANVARIOTempThematicOverlayLayer", this.MapControl.Map.Map.Layers.Count - 2);
                layerIndexOnMap.Add("LANVARIOThemeLayer", this.MapControl.Map.Map.Layers.Count - 1);
                layerIndexOnMap.Add("Branches", 1);
            }

            try
            {
                #region
                if (layerIndexOnMap.Count > 0)
                {
                    // The boundary layer is looked up once, before the loop, and is used as the
                    // target position for cbank2.
                    var bLayerName = GetTopBoundaryLayer();
                    if (string.IsNullOrEmpty(bLayerName))
                    {
                        bLayerName = this.MapControl.DefaultTopBoundaryLayerName;
                    }
                    foreach (string layerName in layerIndexOnMap.Keys)
                    {
                        IMapLayer mLayer = this.MapControl.Map.Map.Layers[layerName];
                        if (mLayer != null)
                        {
                            // When layer control preferences are on, the user's order is kept. No
                            // layer is moved and only the enabled states are collected.
                            if (!this.LayerControlPrefrencesOn)
                            {
                                if (layerName.ToUpper() == "LANVARIOThemeLayer".ToUpper())
                                {
                                    // The theme layer is moved to the last index, counted at the
                                    // time of the move.
                                    this.MapControl.Map.Map.Layers.Move(this.MapControl.Map.Map.Layers.IndexOf(mLayer), this.MapControl.Map.Map.Layers.Count - 1);
                                }
                                else if (layerName.ToUpper() == "LANVARIOTempThematicOverlayLayer".ToUpper())
                                {
                                    this.MapControl.Map.Map.Layers.Move(this.MapControl.Map.Map.Layers.IndexOf(mLayer), this.MapControl.Map.Map.Layers.Count - 2);
                                }
                                else if (layerName.ToUpper() == "cbank2".ToUpper())
                                {
                                    // The fallback index 2 is used when the boundary layer is not
                                    // on the map. Otherwise cbank2 takes the boundary layer's
                                    // current index.
                                    var index = 2;

                                    var topLayer = this.MapControl.Map.Map.Layers[bLayerName];

                                    if (topLayer != null)
                                    {
                                        index = this.MapControl.Map.Map.Layers.IndexOf(topLayer);
                                    }

                                    // Each move shifts the indices of the layers between the
                                    // source and the target. The final order therefore depends on
                                    // the order in which the keys are processed.
                                    this.MapControl.Map.Map.Layers.Move(this.MapControl.Map.Map.Layers.IndexOf(mLayer), index);
                                }
                                else
                                {
                                    this.MapControl.Map.Map.Layers.Move(this.MapControl.Map.Map.Layers.IndexOf(mLayer), layerIndexOnMap[layerName]);
                                }
                            }
                            mapEnableLayer.Add(layerName, mLayer.Enabled);
                        }
                        else if (layerName.Equals("PieTheme"))
                        {
                            // PieTheme is handled here because its lookup as a plain map layer
                            // returned null.
                            var pieThemeLayer = this.MapControl.Map.Map.Layers[layerName] as ObjectThemeLayer;
                            if (pieThemeLayer != null)
                            {
                                if (!this.LayerControlPrefrencesOn)
                                {
                                    if (layerName.ToUpper() == "LANVARIOThemeLayer".ToUpper())
                                    {
                                        this.MapControl.Map.Map.Layers.Move(this.MapControl.Map.Map.Layers.IndexOf(mLayer), this.MapControl.Map.Map.Layers.Count - 1);
                                    }
                                    else if (layerName.ToUpper() == "LANVARIOTempThematicOverlayLayer".ToUpper())
                                    {
                                        this.MapControl.Map.Map.Layers.Move(this.MapControl.Map.Map.Layers.IndexOf(mLayer), this.MapControl.Map.Map.Layers.Count - 2);
                                    }
                                    else if (layerName.ToUpper() == "cbank2".ToUpper())
                                    {
                                        var index = 2;
                                        var topLayer = this.MapControl.Map.Map.Layers[bLayerName];

                                        if (topLayer != null)
                                        {
                                            index = this.MapControl.Map.Map.Layers.IndexOf(topLayer);
                                        }

                                        // One is subtracted so the pie layer lands one position
                                        // above the boundary layer, but never below index 0.
                                        if (index > 0)
                                        {
                                            index--;
                                        }
                                        this.MapControl.Map.Map.Layers.Move(this.MapControl.Map.Map.Layers.IndexOf(mLayer), index);
                                    }
                                    else
                                    {
                                        this.MapControl.Map.Map.Layers.Move(this.MapControl.Map.Map.Layers.IndexOf(pieThemeLayer), layerIndexOnMap[layerName]);
                                    }
                                }
                                // Only a pie layer that was found is reported in the result.
                                mapEnableLayer.Add(layerName, pieThemeLayer.Enabled);
                            }
                        }
                    }
                }
                #endregion
            }
            catch
            {
            }

            // Any exception during reordering is swallowed, so the dictionary may hold only the
            // layers processed before the failure.
            return mapEnableLayer;
        }

        /// <summary>
        /// Debug helper function to find out different layer indicies.
        /// </summary>
        public void DebugMapLayers()
        {
            // The output goes to the console only, listing each layer's and each catalog table's
            // position, alias and name or description.
            int cnt = 0;
            Console.WriteLine(">>>>> Layers in the Map <<<<<<");
            foreach (IMapLayer layer in this.MapControl.Map.Map.Layers)
            {
                Console.WriteLine(cnt++ + ": Alias: " + layer.Alias + ", Name: " + layer.Name);
            }

            cnt = 0;
            Console.WriteLine(">>>>> Tables in the Catalog <<<<<<");
            foreach (Table table in Session.Current.Catalog)
            {
                Console.WriteLine(cnt++ + ": Alias: " + table.Alias + ", Desc: " + table.TableInfo.Description);
            }
        }

        /// <summary>
        /// BranchMapping: This method fills the BMWColorList and BMWDefaultColorList accourding to the default bank branch colour list.
        /// </summary>
        public void FillBMWArray()
        {
            // Both lists are replaced, not appended to, so calling this again does not duplicate
            // colours. If MapControl is null, both lists stay empty.
            this.BMWDefaultColorList = new List<System.Drawing.Color>();
            this.BMWColorList = new List<System.Drawing.Color>();           
            if (this.MapControl != null)
            {
                foreach (string colorIndex in this.MapControl.DefaultBankBranchColourList)
                {
                    // Each entry must be "R,G,B", for example "255,0,0" for red. Fewer than three
                    // parts throws IndexOutOfRangeException. Non-numeric parts throw
                    // FormatException, and values outside 0–255 make FromArgb throw.
                    string[] colorKeys = colorIndex.Split(',');

                    //Set BMWDefaultColorList
                    this.BMWDefaultColorList.Add(System.Drawing.Color.FromArgb(Convert.ToInt32(colorKeys[0]), Convert.ToInt32(colorKeys[1]), Convert.ToInt32(colorKeys[2])));

                    //Set BMWColorList
                    this.BMWColorList.Add(System.Drawing.Color.FromArgb(Convert.ToInt32(colorKeys[0]), Convert.ToInt32(colorKeys[1]), Convert.ToInt32(colorKeys[2])));
                }
            }
        }

        /// <summary>
        /// BranchMapping: This method returns a List of Style objects that will be set to the Individual theme
        /// to represent different colours of the BMW theme.
        /// </summary>
        /// <returns></returns>
        public List<BasePointStyle> SetSymbolStyles()
        {
            List<BasePointStyle> listBasePointStyle = null;
            try
            {
                listBasePointStyle = new List<BasePointStyle>();
                BasePointStyle basePointStyle = null;

                // The colour list is filled on first use and again after RemoveBranchLayer sets it
                // to null.
                if (Instance.BMWColorList == null)
                {
                    Instance.FillBMWArray();
                }
                for (int i = 0; i < Instance.BMWColorList.Count; i++)
                {
                    // The default style is cloned so that each colour gets its own style object
                    // and the default keeps its colour. The result has one style per colour, in
                    // the same order as the list.
                    basePointStyle = Instance.defaultBranchPointStyleToApply.Clone() as BasePointStyle;
                    basePointStyle.Color = Instance.BMWColorList[i];
                    listBasePointStyle.Add(basePointStyle);
                }

            }
            catch (Exception e)
            {
                // On failure the list built so far is returned, which may be empty or partly
                // filled.
                ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
            return listBasePointStyle;
        }

        /// <summary>
        /// BranchMapping: This method removes the mapped branch layer from the layer.
        /// </summary>
        public void RemoveBranchLayer()
        {
            var branchObjectLayer = this.MapControl.Map.Map.Layers["Branches"] as ObjectThemeLayer;
            if (branchObjectLayer != null)
            {
                // The layer is taken off the map before its table is cleared.
                this.MapControl.Map.Map.Layers.Remove(branchObjectLayer);
                branchObjectLayer.Theme.Table.Clear();
            }

            // The same alias is checked again as a feature layer, so the branch layer is removed
            // whichever kind it was added as.
            var branchFeatureLayer = this.MapControl.Map.Map.Layers["Branches"] as FeatureLayer;
            if (branchFeatureLayer != null)
            {
                this.MapControl.Map.Map.Layers.Remove(branchFeatureLayer);
                branchFeatureLayer.Table.Clear();
            }

            if (this.BMWColorList != null)
            {
                this.BMWColorList.Clear();
                // Setting the list to null, not just clearing it, makes SetSymbolStyles rebuild it
                // from the configured colours.
                this.BMWColorList = null;
            }
            // All branch mapping selections and data are reset so that the next mapping starts
            // empty.
            this.selectedInstitutes = string.Empty;
            this.selectedHoldingCompanies = string.Empty;
            this.selectedBranchInstitutionTable = null;
            this.branchMappingDataTable = null;

            if (this.colorForBankIndividualTheme != null)
            {
                this.colorForBankIndividualTheme.Clear();
                this.colorForBankIndividualTheme = null;
            }
        }

        /// <summary>
        /// BranchMapping: This will create the table to be use in theme layer creation for branch mapping.
        /// </summary>
        /// <param name="tableName"></param>
        /// <param name="tableAlias"></param>
        /// <returns></returns>
        private Table CreateBranchLayer(string tableName, string tableAlias)
        {
            // Any open table with this alias is closed first, so the catalog can create a new
            // table under the same alias.
            Table memLayerTable = Session.Current.Catalog.GetTable(tableAlias);
            if (memLayerTable != null)
            {
                memLayerTable.Close();
            }

            TableInfoMemTable tableInfo = new TableInfoMemTable(tableAlias);
            string labelValueBranchMapping = Instance.labelByValue;
            tableInfo.Description = tableName;

            //Create columns that are in the table
            tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn(labelValueBranchMapping, 254));
            // Each of these checks compares against the label column added first. When the label
            // column already has one of these names, that name is not added a second time.
            if (tableInfo.Columns[0].Alias != "Name")
            {
                tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("Name", 254));
            }
            tableInfo.Columns.Add(ColumnFactory.CreateIndexedDoubleColumn("Balance"));
            if (tableInfo.Columns[0].Alias != "H_Name")
            {
                tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("H_Name", 254));
            }
            if (tableInfo.Columns[0].Alias != "BranchName")
            {
                tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("BranchName", 254));
            }
            if (tableInfo.Columns[0].Alias != "BanktypeText")
            {
                tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("BanktypeText", 254));
            }
            // Type is the only integer column and is not indexed.
            tableInfo.Columns.Add(ColumnFactory.CreateIntColumn("Type"));

            //Create Geometry column
            tableInfo.Columns.Add(ColumnFactory.CreateFeatureGeometryColumn(Instance.MapControl.Map.Map.GetDisplayCoordSys()));
            tableInfo.Columns.Add(ColumnFactory.CreateStyleColumn());

            memLayerTable = Session.Current.Catalog.CreateTable(tableInfo);
            return memLayerTable;
        }
    }
}
