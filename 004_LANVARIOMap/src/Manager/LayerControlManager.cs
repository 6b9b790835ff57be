/*
 * Builds a tri-state layer tree for a MapInfo map control and pushes the user's tree and dialog
 * choices back onto the map's layers. GetMapLayerList first reinserts default layers missing from
 * the live map. It then passes one feature-and-raster filter to a chain of Add* methods, each
 * appending a group node (points, lines, boundaries, misc, custom coordinates, branches, themes,
 * premium mapping) to the list it returns. ShowHideAllLayers walks that tree again and calls
 * ShowHideLayer for each node, using the node's Tag as the layer alias. ShowLayerOptionsDialog
 * edits a cloned map and queues accepted LayerOptions, which ApplyModifiedLayerOptions later
 * writes onto the live layers and ClearModifiedLayerOptions discards.
 */
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Mapping;
using MapInfo.Mapping.Thematics;
using MapInfo.Persistence;
using MapInfo.Styles;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Color = System.Drawing.Color;
using MapInfo.Tools;
using System.Windows.Forms.VisualStyles;

namespace LANVARIO.Map.Manager
{
    /// <summary>
    /// Holds the map control, a LayerManager bound to that control's map, and the queue of
    /// layer-option edits that are waiting to be applied. The tree methods read the live map on
    /// every call, so they reflect its state at call time and cache no layer lists between calls.
    /// </summary>
    public class LayerControlManager : IDisposable
    {
        #region Private members

        /// <summary>
        /// For modified layer options.
        /// </summary>
        private List<LayerOptions> _modifiedLayerOptionsList;
        /// <summary>
        /// Map loaded from the workspace file in AddLayerToMapControl. It is looked up in the
        /// session MapFactory by alias on every restore, and created and loaded only when that
        /// lookup finds nothing, so the workspace is read once per session.
        /// </summary>
        private MapInfo.Mapping.Map _defaultMap = null;

        /// <summary>
        /// Map control.
        /// </summary>
        private MapControl _MapControl = null;

        /// <summary>
        /// disposed.
        /// </summary>
        private bool disposed = false;

        /// <summary>
        /// Layer manager.
        /// </summary>
        private LayerManager _layerManager = null;
        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the map control.
        /// </summary>
        public MapControl MapControl
        {
            get { return _MapControl; }
            // The constructor reads this property right away to build the LayerManager. Assigning
            // a different control later does not rebind _layerManager, which keeps the map it was
            // built with.
            set { _MapControl = value; }
        }
        #endregion


        #region Public methods

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="Map">Parent map control.</param>
        public LayerControlManager(MapControl Map)
        {
            // The control passed in must already hold a map, because the next statement
            // dereferences Map.Map; a null control throws here, before any field but this one is
            // set.
            this.MapControl = Map;
            // LayerManager works on the live map by default. ShowLayerOptionsDialog points it at a
            // cloned map while the dialog is open and sets it back to the live map afterwards.
            _layerManager = new LayerManager(this.MapControl.Map.Map);
            // Starts empty; entries are added only when the options dialog closes with OK, and are
            // removed only by ClearModifiedLayerOptions.
            _modifiedLayerOptionsList = new List<LayerOptions>();
        }
        /// <summary>
        /// Gets the list of map layers to populate the layer control.
        /// </summary>
        /// <returns>A collection of TriStateTreeNode objects.</returns>
        public List<TriStateTreeNode> GetMapLayerList()
        {

            // Logs method entry as the declaring type and method signature obtained by reflection;
            // each public Add* method and ShowHideAllLayers log the same way.
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));


            // Result list of top-level group nodes. If the scan in this method throws, no Add*
            // call runs and an empty list is returned; each Add* method catches its own errors, so
            // one failing group does not stop the groups after it.
            List<TriStateTreeNode> ListLayerControlTreeNodes = new List<TriStateTreeNode>();

            // Declared outside the try block so the finally block can clear and close the search
            // result even when an exception interrupts the scan.
            IResultSetFeatureCollection featureCollection = null;

            try
            {


                // One filter limits every enumeration here and in the Add* methods to feature and
                // raster layers; label layers are reached separately through their own Label-type
                // filter.
                IMapLayerFilter filter = MapLayerFilterFactory.FilterByLayerType(new LayerType[] { LayerType.Feature, LayerType.Raster });

                int layersCount = this.MapControl.Map.Map.Layers.Count;

                GeometryColumn geocol = null;
                FeatureLayer fl = null;
                // Group nodes are created before the scan so the scan can set their Checked state.
                // Their children are added later by AddPointLayers, AddLineLayers,
                // AddBoundaryLayers and AddUserDefinedFeatureAndDataLabelLayers. IsContainer marks
                // each one as a heading.
                TriStateTreeNode PointsNode = new TriStateTreeNode("Points");
                PointsNode.Tag = "Points";
                PointsNode.ForeColor = Color.Blue;
                PointsNode.ToolTipText = "Points";
                PointsNode.Text = "Points";
                PointsNode.IsContainer = true;

                TriStateTreeNode LinesNode = new TriStateTreeNode("Lines");
                LinesNode.Tag = "Lines";
                LinesNode.ForeColor = Color.Blue;
                LinesNode.ToolTipText = "Lines";
                LinesNode.Text = "Lines";
                LinesNode.IsContainer = true;

                TriStateTreeNode BoundariesNode = new TriStateTreeNode("Boundaries");
                BoundariesNode.Tag = "Boundaries";
                BoundariesNode.ForeColor = Color.Blue;
                BoundariesNode.ToolTipText = "Boundaries";
                BoundariesNode.Text = "Boundaries";
                BoundariesNode.IsContainer = true;

                // Misc groups the user defined features and the data labels; unlike the geometry
                // groups, its checked state comes from row counts, visibility and label sources.
                TriStateTreeNode MiscNode = new TriStateTreeNode("Misc");//Misc
                MiscNode.Tag = "Misc";
                MiscNode.ForeColor = Color.Blue;
                MiscNode.ToolTipText = "Misc";
                MiscNode.Text = "Misc";
                MiscNode.IsContainer = true;

                // The flags only keep each group from being set more than once. Nothing in the
                // scan unchecks a geometry group, so one matching layer is enough to leave it
                // checked.
                bool isPointNodeChecked = false;
                bool isLineNodeChecked = false;
                bool isBoundryNodeChecked = false;

                // A group is checked when at least one enabled, non-excluded layer of its geometry
                // type exists. For example, one enabled polygon layer and two disabled point
                // layers leave Boundaries checked and Points unchecked.
                foreach (IMapLayer mapLayeritem in this.MapControl.Map.Map.Layers.GetMapLayerEnumerator(filter))
                {
                    fl = mapLayeritem as FeatureLayer;
                    // The excluded aliases are working or overlay layers that appear under other
                    // groups or not at all. The Add* methods use the same exclusion list but drop
                    // the Enabled test, because they also list disabled layers as unchecked
                    // children.
                    if (fl != null && fl.Alias != "User Defined Features" && fl.Alias != "LANVARIOThemeLayer" &&
                        fl.Alias != "DataLabelInfoTips" && fl.Alias != "LANVARIOTempPlotAnAddress" && fl.Alias != "Selected_Area"
                        && fl.Alias != "cbank2" && fl.Alias != "Branches" && fl.Enabled)
                    {
                        // The geometry column is taken to be column 0 of the layer's table. If
                        // that column is not a GeometryColumn, the layer is left out of the
                        // geometry groups.
                        geocol = fl.Table.TableInfo.Columns[0] as GeometryColumn;
                        if (geocol != null)
                        {
                            // The predominant geometry type is compared by its enum name, so
                            // "Point" and "MultiPoint" both count as points, "Curve" and
                            // "MultiCurve" as lines, and "Polygon" and "MultiPolygon" as
                            // boundaries.
                            if (geocol.PredominantGeometryType.ToString() == "Point" || geocol.PredominantGeometryType.ToString() == "MultiPoint")
                            {
                                if (!isPointNodeChecked)
                                {
                                    PointsNode.Checked = true;
                                    isPointNodeChecked = true;
                                }
                            }
                            // Because a layer has a single predominant type, at most one of the
                            // point, line and polygon tests can match for it, even though the
                            // point test is not chained with else.
                            if (geocol.PredominantGeometryType.ToString() == "MultiCurve" || geocol.PredominantGeometryType.ToString() == "Curve")
                            {
                                if (!isLineNodeChecked)
                                {
                                    LinesNode.Checked = true;
                                    isLineNodeChecked = true;
                                }
                            }
                            else if (geocol.PredominantGeometryType.ToString() == "Polygon" || geocol.PredominantGeometryType.ToString() == "MultiPolygon")
                            {

                                if (!isBoundryNodeChecked)
                                {
                                    BoundariesNode.Checked = true;
                                    isBoundryNodeChecked = true;
                                }

                            }
                        }
                    }

                    // Misc is checked for user defined features only when the layer is visible and
                    // its table holds at least one row; all rows and columns are searched just to
                    // obtain that count.
                    if (fl != null && fl.Alias == "User Defined Features")
                    {
                        var userDefTable = MapInfo.Engine.Session.Current.Catalog.GetTable("User Defined Features");
                        SearchInfo info = SearchInfoFactory.SearchAll();
                        info.QueryDefinition.SetColumns("*");
                        // Each match reassigns featureCollection, and the finally block releases
                        // whatever it holds at the end.
                        featureCollection = MapInfo.Engine.Session.Current.Catalog.Search(userDefTable.Alias, info);

                        if (featureCollection.Count > 0 && fl.IsVisible)
                        {
                            MiscNode.Checked = true;
                        }

                    }

                }
                // This label pass runs after the feature scan and can override it. For the data
                // label layer, a disabled layer sets Misc unchecked even if user defined features
                // had checked it.
                LabelLayer labelLayer = null;
                MapLayerEnumerator mle = MapControl.Map.Map.Layers.GetMapLayerEnumerator(MapInfo.Mapping.MapLayerFilterFactory.FilterByLayerType(new LayerType[] { LayerType.Label }));

                while (mle.MoveNext())
                {
                    labelLayer = mle.Current as LabelLayer;
                    // The label layer is matched by its trimmed Name, not by Alias, and feature
                    // layers are never matched here.
                    if (labelLayer != null && labelLayer.Name.Trim() == "LANVARIODataLabelLayer")
                    {
                        if (labelLayer.Enabled)
                        {
                            for (int index = 0; index < labelLayer.Sources.Count; index++)
                            {
                                // Misc ends up checked if any source whose name contains
                                // "LabelSorce" has label visibility on, and unchecked if such
                                // sources exist but all are off. For example, with "LabelSorce1"
                                // off and "LabelSorce2" on, the first pass unchecks Misc, the
                                // second checks it and breaks. With no such sources the earlier
                                // state stays.
                                if (labelLayer.Sources[index].Name.Contains("LabelSorce"))
                                {

                                    if (labelLayer.Sources[index].DefaultLabelProperties.Visibility.Enabled)
                                    {
                                        MiscNode.Checked = true;
                                        break;
                                    }
                                    else
                                        MiscNode.Checked = false;
                                }
                            }
                        }
                        else
                        {
                            MiscNode.Checked = false;
                        }
                    }
                }

                // Missing default layers are restored before any child nodes are built, so
                // restored layers, which are inserted disabled, show up in the tree as unchecked
                // children.
                AddMissingLayerToMapControlLayersCollection();
                // The call order fixes the order of the top-level groups: Points, Lines,
                // Boundaries, Misc, Custom Coordinates, Branches, Themes, then Premium Mapping.
                // Every group except Premium Mapping is added even when it has no children.
                AddPointLayers(ListLayerControlTreeNodes, PointsNode, filter);
                AddLineLayers(ListLayerControlTreeNodes, LinesNode, filter);
                AddBoundaryLayers(ListLayerControlTreeNodes, BoundariesNode, filter);
                AddUserDefinedFeatureAndDataLabelLayers(ListLayerControlTreeNodes, MiscNode, filter);
                AddCustomCoordinateLayers(ListLayerControlTreeNodes, filter);
                AddBranchesLayer(ListLayerControlTreeNodes, filter);
                AddThemeLayers(ListLayerControlTreeNodes, filter);
                AddPremiumMappingBranchLocationBufferLayer(ListLayerControlTreeNodes, filter);

            }
            catch (Exception ex)
            {
                // The outcome, whether logged, swallowed or rethrown, is set by the
                // "ExceptionPolicy" configuration, which is not part of this class.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // Clears and closes the last user-defined-features search result so its cursor is
                // not left open after the scan.
                if (featureCollection != null)
                {
                    featureCollection.Clear();
                    featureCollection.Close();
                }
            }

            return ListLayerControlTreeNodes;
        }


        /// <summary>
        /// Find the position of a layer with alias as the given alias name.
        /// </summary>
        /// <param name="layerAlias"></param>
        /// <returns></returns>
        private int GetLayerPositionFromMapLayers(string layerAlias)
        {

            // Matches aliases case-insensitively by upper-casing both sides and returns the first
            // match's index, or -1. For example, with live aliases ["Roads", "States"], "states"
            // gives 1 and "Rivers" gives -1.
            int currentMapControlLayerCount = this.MapControl.Map.Map.Layers.Count;
            for (int mapLayerNo = 0; mapLayerNo < currentMapControlLayerCount; mapLayerNo++)
            {
                if (this.MapControl.Map.Map.Layers[mapLayerNo].Alias.ToUpper() == layerAlias.ToUpper())
                    return mapLayerNo;
            }
            return -1;
        }

        /// <summary>
        /// Recover any missing layers in existing MapControl.Map.Map.Layers
        /// </summary>
        private void AddMissingLayerToMapControlLayersCollection()
        {
            // Reset for each missing layer in the loop below, so a value from one restore never
            // carries into the next.
            int insertPositionIndex = 0;


            // MapState.DefaultMapLayer1 is the reference list of default layers in their intended
            // order. Each default layer absent from the live map is reinserted just after the live
            // position of the default layer that precedes it.
            int mapLayerCount = LANVARIO.Map.Entities.MapState.DefaultMapLayer1.Count;
            for (int i = 0; i < mapLayerCount; i++)
            {
                IMapLayer defaultMapLayer = LANVARIO.Map.Entities.MapState.DefaultMapLayer1[i];
                // Looks the default layer up by alias only; a live layer with the same alias
                // counts as present even if it points at a different table.
                int currentMapLayerIndexNo = GetLayerPositionFromMapLayers(defaultMapLayer.Alias);

                if (currentMapLayerIndexNo < 0) // implies not found
                {
                    // For example, with defaults [A, B, C] and live layers [A, C], B is missing at
                    // i = 1. Its predecessor A is at live index 0, so B goes in at 1, giving [A,
                    // B, C]. Since the loop runs forward, a layer restored earlier in this loop is
                    // found when the next missing layer looks up its predecessor.
                    if (i - 1 >= 0) // Implies that insert position exists (which is one previous to current lost[default] layer);
                    {
                        //Get the previous lost layer (index)

                        IMapLayer lostMapLayer_previousLayer = LANVARIO.Map.Entities.MapState.DefaultMapLayer1[i - 1];

                        // Get the corresponding index of that layer in currently available layers
                        insertPositionIndex = GetLayerPositionFromMapLayers(lostMapLayer_previousLayer.Alias);
                    }
                    else
                    {
                        // A missing first default layer has no predecessor; -1 plus 1 places it at
                        // index 0. The same happens when the predecessor is itself still absent,
                        // for instance because its table file could not be found.
                        insertPositionIndex = -1;
                    }

                    // The +1 turns "position of the previous layer" into "insert right after it".
                    AddLayerToMapControl(defaultMapLayer.Alias, defaultMapLayer.Name, insertPositionIndex + 1);
                }
            }
        }

        /// <summary>
        /// This is reader based on layer alias name
        /// </summary>
        /// <param name="layerAliasName"></param>
        /// <param name="layerName"></param>
        /// <param name="insertPosition"></param>
        private void AddLayerToMapControl(string layerAliasName, string layerName, int insertPosition)
        {
            try
            {
                Table temptable = null;
                FeatureLayer lyr = null;
                // The alias doubles as the file name: the table is expected at the map data path
                // plus a separator plus the alias plus ".tab".
                string tablePath = this.MapControl.MapDataPath + System.IO.Path.DirectorySeparatorChar + layerAliasName + ".tab";
                // With no table file the restore stops here after logging, and the caller moves on
                // to the next default layer.
                if (!File.Exists(tablePath))
                {
                    Logger.Write(string.Format("{0}.{1}.{2}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod(), "Message: table file does not exist, tableName = " + tablePath));
                    return;
                }
                // An already open catalog table with this alias is reused, and the file is opened
                // only when the catalog has none.
                temptable = MapInfo.Engine.Session.Current.Catalog.GetTable(layerAliasName);
                if (temptable == null)
                {

                    temptable = Session.Current.Catalog.OpenTable(tablePath, layerAliasName);
                }

                // Direct cast: a non-feature layer holding this alias raises InvalidCastException,
                // which the catch below logs.
                lyr = (FeatureLayer)this.MapControl.Map.Map.Layers[layerAliasName];

                if (lyr == null)
                {

                    // The restored layer starts disabled, so it is present in the tree and the map
                    // but hidden until the user checks it.
                    lyr = new FeatureLayer(temptable, layerName, layerAliasName);
                    lyr.Enabled = false;

                    if (lyr != null)
                    {

                        this.MapControl.Map.Map.Layers.Insert(insertPosition, lyr);
                        // The workspace map is kept in the session MapFactory under a fixed alias,
                        // so after the first restore in a session it is found here and the
                        // workspace file is not loaded again.
                        _defaultMap = Session.Current.MapFactory["DefaultMapAliasFromWorkspaceFile"];
                        if (_defaultMap == null)
                        {

                            _defaultMap = Session.Current.MapFactory.CreateEmptyMap("DefaultMapNameFromWorkspaceFile", "DefaultMapAliasFromWorkspaceFile", new Size(400, 400));
                            // Builds an empty 400 by 400 map and loads WKFS.mws from the map data
                            // path into it; only that workspace's layers and styles are used, as a
                            // template.
                            WorkSpaceLoader loader = new WorkSpaceLoader(this.MapControl.MapDataPath + "\\WKFS.mws");
                            loader.Load(_defaultMap);

                        }

                        // The workspace layer with the same alias supplies style modifiers, which
                        // are appended to the restored layer so it draws with the workspace
                        // styling. If the workspace has no feature layer with that alias, the type
                        // test fails and no modifiers are copied.
                        IMapLayer defaultMapLayer = _defaultMap.Layers[layerAliasName];
                        if (defaultMapLayer is FeatureLayer)
                        {
                            FeatureLayer filterdLayer = (FeatureLayer)defaultMapLayer;

                            if (filterdLayer.Modifiers != null && filterdLayer.Modifiers.Count > 0)
                            {
                                foreach (FeatureStyleModifier temp in filterdLayer.Modifiers)
                                {
                                    lyr.Modifiers.Append(temp);

                                }
                            }
                        }

                    }
                }

                // This label step runs whether the feature layer was newly created or already
                // present, and it adds a hidden source for the table to each label layer named
                // "Labels".
                LabelLayer theLabelLayer;

                MapLayerEnumerator mapLayerEnumerator = this.MapControl.Map.Map.Layers.GetMapLayerEnumerator(MapInfo.Mapping.MapLayerFilterFactory.FilterByLayerType(new LayerType[] { LayerType.Label }));

                while (mapLayerEnumerator.MoveNext())
                {
                    theLabelLayer = mapLayerEnumerator.Current as LabelLayer;
                    if (theLabelLayer != null && theLabelLayer.Name == "Labels")
                    {

                        // The source is inserted at index 0 with label visibility off, so
                        // restoring a layer never shows labels until the user turns them on.
                        LabelSource source = new LabelSource(temptable, layerName, layerAliasName);
                        source.DefaultLabelProperties.Visibility.Enabled = false;
                        theLabelLayer.Sources.Insert(0, source);
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures here are only logged with the layer alias, not passed to
                // ExceptionPolicy, so a failed restore stays out of view and GetMapLayerList
                // carries on.
                Logger.Write(string.Format("{0}.{1}.{2}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod(), "Message = " + ex.Message + ", stackTrace = " + ex.StackTrace + "layerName = " + layerAliasName));
            }
        }
        /// <summary>
        /// Adds Point Layers
        /// </summary>
        public void AddPointLayers(List<TriStateTreeNode> ListLayerControlTreeNodes, TriStateTreeNode PointsNode, IMapLayerFilter filter)
        {

            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            try
            {
                TriStateTreeNode ptNode = null;
                GeometryColumn geocol = null;
                FeatureLayer fl = null;

                string layername = null;

                // One child per point layer, in the order the layer collection enumerates them.
                // Unlike the scan in GetMapLayerList, disabled layers are included too and appear
                // unchecked.
                foreach (IMapLayer mapLayeritem in this.MapControl.Map.Map.Layers.GetMapLayerEnumerator(filter))
                {
                    fl = mapLayeritem as FeatureLayer;
                    if (fl != null && fl.Alias != "User Defined Features" && fl.Alias != "LANVARIOThemeLayer" &&
                        fl.Alias != "DataLabelInfoTips" && fl.Alias != "LANVARIOTempPlotAnAddress" && fl.Alias != "Selected_Area"
                        && fl.Alias != "cbank2" && fl.Alias != "Branches")
                    {
                        geocol = fl.Table.TableInfo.Columns[0] as GeometryColumn;
                        if (geocol != null)
                        {
                            if (geocol.PredominantGeometryType.ToString() == "Point" || geocol.PredominantGeometryType.ToString() == "MultiPoint")
                            {
                                // Text and tooltip come from the trimmed layer Name, while Tag
                                // holds the trimmed Alias. ShowHideAllLayers passes the Tag to
                                // ShowHideLayer, so the Tag must stay the alias.
                                layername = fl.Name.Trim();
                                ptNode = new TriStateTreeNode(layername);
                                ptNode.Tag = fl.Alias.Trim();
                                ptNode.ForeColor = Color.Blue;
                                ptNode.ToolTipText = layername;
                                ptNode.Text = layername;
                                if (fl.Enabled)
                                {
                                    ptNode.Checked = true;
                                }
                                PointsNode.Nodes.Add(ptNode);
                            }
                        }
                    }
                }

                // The Points group is added even when no point layer exists, leaving an empty
                // heading.
                ListLayerControlTreeNodes.Add(PointsNode);

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Adds Line Layers
        /// </summary>
        public void AddLineLayers(List<TriStateTreeNode> ListLayerControlTreeNodes, TriStateTreeNode LinesNode, IMapLayerFilter filter)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            try
            {
                TriStateTreeNode curveNode = null;

                GeometryColumn geocol = null;
                FeatureLayer fl = null;
                string layername = null;

                // Same pass as AddPointLayers, selecting layers whose predominant geometry is
                // Curve or MultiCurve.
                foreach (IMapLayer mapLayeritem in this.MapControl.Map.Map.Layers.GetMapLayerEnumerator(filter))
                {
                    fl = mapLayeritem as FeatureLayer;
                    if (fl != null && fl.Alias != "User Defined Features" && fl.Alias != "LANVARIOThemeLayer" &&
                        fl.Alias != "DataLabelInfoTips" && fl.Alias != "LANVARIOTempPlotAnAddress" && fl.Alias != "Selected_Area"
                        && fl.Alias != "cbank2" && fl.Alias != "Branches")
                    {
                        geocol = fl.Table.TableInfo.Columns[0] as GeometryColumn;
                        if (geocol != null)
                        {

                            // Layer nodes get Name for display and Alias as Tag, and are checked
                            // from Enabled, as for points.
                            if (geocol.PredominantGeometryType.ToString() == "MultiCurve" || geocol.PredominantGeometryType.ToString() == "Curve")
                            {
                                layername = fl.Name.Trim();
                                curveNode = new TriStateTreeNode(layername);
                                curveNode.Tag = fl.Alias.Trim();
                                curveNode.ForeColor = Color.Blue;
                                curveNode.ToolTipText = layername;
                                curveNode.Text = layername;
                                if (fl.Enabled)
                                {
                                    curveNode.Checked = true;
                                }
                                LinesNode.Nodes.Add(curveNode);
                            }
                        }
                    }
                }
                // Added even when empty, like the Points group.
                ListLayerControlTreeNodes.Add(LinesNode);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Adds Boundary Layers
        /// </summary>
        public void AddBoundaryLayers(List<TriStateTreeNode> ListLayerControlTreeNodes, TriStateTreeNode BoundariesNode, IMapLayerFilter filter)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            try
            {
                TriStateTreeNode plnNode = null;

                GeometryColumn geocol = null;
                FeatureLayer fl = null;
                string layername = null;

                // Same pass as AddPointLayers, selecting Polygon and MultiPolygon layers.
                foreach (IMapLayer mapLayeritem in this.MapControl.Map.Map.Layers.GetMapLayerEnumerator(filter))
                {
                    fl = mapLayeritem as FeatureLayer;
                    if (fl != null && fl.Alias != "User Defined Features" && fl.Alias != "LANVARIOThemeLayer" &&
                        fl.Alias != "DataLabelInfoTips" && fl.Alias != "LANVARIOTempPlotAnAddress" && fl.Alias != "Selected_Area"
                        && fl.Alias != "cbank2" && fl.Alias != "Branches")
                    {
                        geocol = fl.Table.TableInfo.Columns[0] as GeometryColumn;
                        if (geocol != null)
                        {
                            if (geocol.PredominantGeometryType.ToString() == "Polygon" || geocol.PredominantGeometryType.ToString() == "MultiPolygon")
                            {
                                layername = fl.Name.Trim();
                                plnNode = new TriStateTreeNode(layername);
                                plnNode.Tag = fl.Alias.Trim();
                                // Boundary children are marked as containers, which point and line
                                // children are not.
                                plnNode.IsContainer = true;
                                plnNode.ForeColor = Color.Blue;
                                plnNode.ToolTipText = layername;
                                plnNode.Text = layername;
                                if (fl.Enabled)
                                {
                                    plnNode.Checked = true;
                                }
                                BoundariesNode.Nodes.Add(plnNode);
                            }
                        }
                    }
                }
                // Added even when empty, like the other geometry groups.
                ListLayerControlTreeNodes.Add(BoundariesNode);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Adds User Defined Feature And Data Labels Layers
        /// </summary>
        public void AddUserDefinedFeatureAndDataLabelLayers(List<TriStateTreeNode> ListLayerControlTreeNodes, TriStateTreeNode MiscNode, IMapLayerFilter filter)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            try
            {
                TriStateTreeNode udfNode = null;
                FeatureLayer udfLayer = null;
                string dtLayerAlias = null;
                LabelLayer dataLabelLayer = null;
                MapInfo.Mapping.MapLayerEnumerator mapLayerEnumerator = null;

                //User Defined Features
                udfLayer = (FeatureLayer)MapControl.Map.Map.Layers["User Defined Features"];
                // The layer is fetched by alias and cast directly; when it is missing the user
                // defined features child is skipped, but data labels are still examined.
                if (udfLayer != null)
                {

                    // A child is added only when the user table has at least one row, so an empty
                    // table gives no node even though the layer exists.
                    var userDefTable = MapInfo.Engine.Session.Current.Catalog.GetTable("User Defined Features");
                    SearchInfo info = SearchInfoFactory.SearchAll();
                    info.QueryDefinition.SetColumns("*");
                    IResultSetFeatureCollection fc = MapInfo.Engine.Session.Current.Catalog.Search(userDefTable.Alias, info);


                    if (fc.Count > 0)
                    {
                        udfNode = new TriStateTreeNode("User Defined Features");
                        udfNode.Tag = "User Defined Features";
                        udfNode.ForeColor = Color.Blue;
                        udfNode.ToolTipText = "User Defined Features";
                        udfNode.Text = "User Defined Features";
                        {
                            MiscNode.Nodes.Add(udfNode);
                        }
                        // Checked from IsVisible rather than Enabled, matching the test
                        // GetMapLayerList uses for the Misc group.
                        if (udfLayer.IsVisible)
                        {
                            udfNode.Checked = true;
                        }
                    }
                }

                //Data Labels
                dataLabelLayer = null;
                // Data labels get at most one "Data Labels" child, created while reading the first
                // source of an enabled data label layer. A disabled layer, or one with no sources,
                // adds no child.
                mapLayerEnumerator = this.MapControl.Map.Map.Layers.GetMapLayerEnumerator(MapInfo.Mapping.MapLayerFilterFactory.FilterByLayerType(new LayerType[] { LayerType.Label }));

                while (mapLayerEnumerator.MoveNext())
                {
                    dataLabelLayer = mapLayerEnumerator.Current as LabelLayer;
                    if (dataLabelLayer != null)
                    {
                        dtLayerAlias = dataLabelLayer.Name.Trim();
                        if (dtLayerAlias == "LANVARIODataLabelLayer")
                        {
                            if (dataLabelLayer.Enabled)
                            {
                                for (int index = 0; index < dataLabelLayer.Sources.Count; index++)

                                {
                                    // The node is created on the first pass so it exists before
                                    // any source sets its check state. Its Tag is the label layer
                                    // name, which ShowHideLayer treats as a special case.
                                    if (index == 0)
                                    {
                                        udfNode = new TriStateTreeNode(dtLayerAlias);
                                        udfNode.Tag = dtLayerAlias;
                                        udfNode.ForeColor = Color.Blue;
                                        udfNode.ToolTipText = dtLayerAlias;
                                        udfNode.Text = "Data Labels";
                                        {
                                            MiscNode.Nodes.Add(udfNode);
                                        }
                                    }

                                    // Same rule as for Misc in GetMapLayerList: checked if any
                                    // "LabelSorce" source has visibility on, and unchecked when
                                    // the matching sources are all off.
                                    if (dataLabelLayer.Sources[index].Name.Contains("LabelSorce"))
                                    {

                                        if (dataLabelLayer.Sources[index].DefaultLabelProperties.Visibility.Enabled)
                                        {
                                            udfNode.Checked = true;
                                            break;
                                        }
                                        else
                                            udfNode.Checked = false;
                                    }
                                }
                            }
                            else
                            {
                                udfNode = null;
                            }
                        }

                    }
                }
                // Misc is added even when neither child was created.
                ListLayerControlTreeNodes.Add(MiscNode);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Adds Custom Coordinate Layers
        /// </summary>
        public void AddCustomCoordinateLayers(List<TriStateTreeNode> ListLayerControlTreeNodes, IMapLayerFilter filter)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            try
            {
                TriStateTreeNode udfNode = null;
                FeatureLayer udfLayer = null;

                string dtLayerAlias = null;

                // The group has three children: "Add New File" and "Add Current File" action
                // nodes, and an "Add Existing Files" container that lists the other custom
                // coordinate layers.
                TriStateTreeNode CCNode = new TriStateTreeNode("Custom Coordinates");
                CCNode.Tag = "Custom Coordinates";
                CCNode.ForeColor = Color.Blue;
                CCNode.ToolTipText = "Custom Coordinates";
                CCNode.Text = "Custom Coordinates";
                CCNode.IsContainer = true;


                // Action nodes hide their checkbox, so they act as commands; their Tag values are
                // not layer aliases, so ShowHideLayer finds no layer for them.
                udfNode = new TriStateTreeNode("Add File");
                udfNode.Tag = "Add File";
                udfNode.ForeColor = Color.Blue;
                udfNode.ToolTipText = "Add New File";
                udfNode.Text = "Add New File";
                udfNode.CheckboxVisible = false;
                CCNode.Nodes.Add(udfNode);

                udfNode = new TriStateTreeNode("Current File");
                udfNode.Tag = "Current File";
                udfNode.ForeColor = Color.Blue;
                udfNode.ToolTipText = "Add Current File";
                udfNode.Text = "Add Current File";
                udfNode.CheckboxVisible = false;
                // The current file's layer alias is "CustCoordLayer_" plus the file name after
                // trimming trailing spaces and removing special characters. For example, if the
                // cleaned name is "Sites", the alias is "CustCoordLayer_Sites".
                string layerAliasName = LANVARIO.Map.MapControl.GetCurrentLARFileName();
                string tempName = AddCustomCoordinateFile.RemoveSpecialCharacters(layerAliasName.TrimEnd());
                string timeScaleLayerAlias = "CustCoordLayer_" + tempName;
                FeatureLayer fl = this.MapControl.Map.Map.Layers[timeScaleLayerAlias] as FeatureLayer;
                if (fl != null)
                {

                    // Under "Add Current File" the child shows the raw file name but carries the
                    // layer alias as its Tag.
                    TriStateTreeNode fileTriStateTreeNode = new TriStateTreeNode(layerAliasName);
                    fileTriStateTreeNode.Tag = fl.Alias.Trim();
                    fileTriStateTreeNode.ForeColor = Color.Blue;
                    fileTriStateTreeNode.ToolTipText = layerAliasName;
                    fileTriStateTreeNode.Text = layerAliasName;
                    udfNode.Nodes.Add(fileTriStateTreeNode);

                    if (fl.Enabled)
                    {
                        fileTriStateTreeNode.Checked = true;
                        // When the current file layer is enabled, the Custom Coordinates group is
                        // set to Indeterminate so it shows a partial selection.
                        CCNode.SetCheckedState(CheckState.Indeterminate);
                    }
                }

                CCNode.Nodes.Add(udfNode);

                // for Existing files in custom coordinate folder.
                {

                    udfNode = new TriStateTreeNode("Existing Files");
                    udfNode.Tag = "Existing Files";
                    udfNode.ForeColor = Color.Blue;
                    udfNode.ToolTipText = "Add Existing Files";
                    udfNode.Text = "Add Existing Files";
                    udfNode.IsContainer = true;

                    // The placeholder keeps the container expandable. After the list is built it
                    // is removed if any existing layer was found, or relabelled "None Exist" if
                    // none was.
                    TriStateTreeNode dummyTriStateTreeNode = new TriStateTreeNode("Loading. Please wait...");
                    dummyTriStateTreeNode.Tag = "dummy";
                    dummyTriStateTreeNode.CheckboxVisible = false;
                    dummyTriStateTreeNode.Collapse();
                    udfNode.Nodes.Add(dummyTriStateTreeNode);
                    udfNode.Collapse();
                    CCNode.Nodes.Add(udfNode);
                    CCNode.Collapse();

                    #region 02042015

                    // Each entry is the layer Name plus "T" or "F" for its Enabled state, so a
                    // single sorted list of strings carries both; for example an enabled layer
                    // named Sites becomes "SitesT".
                    ArrayList definedLayersList = new ArrayList();

                    TriStateTreeNode customCordinateNode;

                    foreach (IMapLayer mapLayeritem in this.MapControl.Map.Map.Layers.GetMapLayerEnumerator(filter))
                    {
                        fl = mapLayeritem as FeatureLayer;
                        // Picks layers whose alias starts with the 15-character "CustCoordLayer_"
                        // prefix and is longer than 16 characters, so at least two characters
                        // follow the prefix. The current file layer is skipped because it is
                        // listed under "Add Current File". For example, "CustCoordLayer_A" is 16
                        // characters and is skipped.
                        if (fl != null && timeScaleLayerAlias != fl.Alias && fl.Alias.Length > 16 && fl.Alias.Substring(0, 15) == "CustCoordLayer_")
                        {
                            dtLayerAlias = fl.Name.Trim();

                            if (fl.Enabled)
                            {
                                definedLayersList.Add(dtLayerAlias + "T");
                            }
                            else
                            {
                                definedLayersList.Add(dtLayerAlias + "F");
                            }
                        }
                    }

                    // The sort uses the whole string, flag included, so nodes appear in
                    // alphabetical name order.
                    definedLayersList.Sort();

                    int liCount = 0;
                    foreach (string definedLayerHeader_tempElem in definedLayersList)
                    {
                        dtLayerAlias = definedLayerHeader_tempElem.ToString();
                        // The last character is the flag and the rest is the name: "SitesT" gives
                        // the name "Sites" and the flag "T".
                        string dtLayeraliasChecked = dtLayerAlias.Substring(dtLayerAlias.Length - 1, 1);
                        dtLayerAlias = dtLayerAlias.Substring(0, dtLayerAlias.Length - 1);
                        customCordinateNode = new TriStateTreeNode(dtLayerAlias);
                        // The Tag is rebuilt as the prefix plus the layer Name, which works as an
                        // alias only when the layer's Name equals its alias without the prefix;
                        // ShowHideAllLayers passes this Tag to ShowHideLayer.
                        customCordinateNode.Tag = "CustCoordLayer_" + dtLayerAlias;
                        customCordinateNode.IsContainer = true;
                        customCordinateNode.ForeColor = Color.Blue;
                        customCordinateNode.ToolTipText = dtLayerAlias;
                        customCordinateNode.Text = dtLayerAlias;
                        udfNode.Nodes.Add(customCordinateNode);

                        if (dtLayeraliasChecked == "T")
                        {
                            customCordinateNode.Checked = true;
                        }

                        liCount++;
                    }

                    #endregion 02042015



                    // Finds the "Existing Files" container to settle the placeholder. The break
                    // right after Remove ends the enumeration of the collection that was just
                    // changed.
                    foreach (TriStateTreeNode item in CCNode.Nodes)
                    {
                        if (item.Tag.ToString() == "Existing Files")
                        {
                            foreach (TriStateTreeNode dummy in item.Nodes)
                            {
                                if (dummy.Tag.ToString() == "dummy")
                                {
                                    if (definedLayersList.Count > 0)
                                    {
                                        item.Nodes.Remove(dummy);
                                    }
                                    else
                                    {
                                        dummy.Text = "None Exist";
                                    }
                                    break;
                                }
                            }
                        }
                    }

                    // The group is collapsed again after the children are added and is added to
                    // the result last.
                    CCNode.Collapse();
                    ListLayerControlTreeNodes.Add(CCNode);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Adds Branches Layer
        /// </summary>
        public void AddBranchesLayer(List<TriStateTreeNode> ListLayerControlTreeNodes, IMapLayerFilter filter)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            try
            {
                TriStateTreeNode curveNode = null;

                bool isBranchesLayerExist = false;

                // Only an enabled layer with alias "Branches" counts; a disabled Branches layer is
                // treated the same as a missing one.
                foreach (IMapLayer mapLayeritem in this.MapControl.Map.Map.Layers.GetMapLayerEnumerator(filter))
                {
                    if (mapLayeritem != null && mapLayeritem.Alias == "Branches" && mapLayeritem.Enabled)
                    {
                        isBranchesLayerExist = true;
                        break;
                    }
                }

                // Branches is a group with a single "Add Branches" child. Both are checked when an
                // enabled Branches layer exists, and both are unchecked otherwise.
                TriStateTreeNode BoundariesNode = new TriStateTreeNode("Branches");
                BoundariesNode.Tag = "Branches";
                BoundariesNode.ForeColor = Color.Blue;
                BoundariesNode.ToolTipText = "Branches";
                BoundariesNode.Text = "Branches";
                BoundariesNode.IsContainer = true;


                curveNode = new TriStateTreeNode("Add Branches");
                curveNode.Tag = "Add Branches";
                curveNode.ForeColor = Color.Blue;
                curveNode.ToolTipText = "Add Branches";
                curveNode.Text = "Add Branches";

                if (isBranchesLayerExist)
                {
                    curveNode.Checked = true;
                }

                BoundariesNode.Nodes.Add(curveNode);

                if (isBranchesLayerExist)
                {
                    BoundariesNode.Checked = true;
                }

                // Added whether or not the Branches layer exists, so the "Add Branches" command is
                // always offered.
                ListLayerControlTreeNodes.Add(BoundariesNode);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Adds Theme Layers
        /// </summary>
        public void AddThemeLayers(List<TriStateTreeNode> ListLayerControlTreeNodes, IMapLayerFilter filter)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));


            try
            {
                TriStateTreeNode udfNode = null;
                FeatureLayer udfLayer = null;

                // The Themes group lists at most four children: thematic shading, thematic
                // overlay, dot density and pie chart, each present only when its layer exists.
                TriStateTreeNode PointsNode = new TriStateTreeNode("Themes");
                PointsNode.Tag = "Themes";
                PointsNode.ForeColor = Color.Blue;
                PointsNode.ToolTipText = "Themes";
                PointsNode.Text = "Themes";
                PointsNode.IsContainer = true;

                FeatureStyleModifierFilterFactory.FilterByType(typeof(RangedTheme));
                // Thematic shading needs the theme layer, ThemeManager's ApplyTheme flag, a
                // current theme, and at least one row in the theme table; failing any one of these
                // leaves the child out.
                udfLayer = (FeatureLayer)MapControl.Map.Map.Layers["LANVARIOThemeLayer"];
                if (udfLayer != null && ThemeManager.Instance.ApplyTheme && ThemeManager.Instance.GetTheme != null)
                {
                    var userDefTable = MapInfo.Engine.Session.Current.Catalog.GetTable("LANVARIOThemeLayer");
                    SearchInfo info = SearchInfoFactory.SearchAll();
                    info.QueryDefinition.SetColumns("*");
                    IResultSetFeatureCollection fc = MapInfo.Engine.Session.Current.Catalog.Search(userDefTable.Alias, info);

                    if (fc.Count > 0)
                    {
                        udfNode = new TriStateTreeNode("LANVARIOThemeLayer");
                        udfNode.Tag = "LANVARIOThemeLayer";
                        udfNode.ForeColor = Color.Blue;
                        udfNode.ToolTipText = "Thematic Shading";
                        udfNode.Text = "Thematic Shading";
                        PointsNode.Nodes.Add(udfNode);
                        if (udfLayer.IsVisible)
                        {
                            udfNode.Checked = true;
                        }
                    }
                }


                // The overlay and dot density children need only their layer to exist with at
                // least one row; their check state comes from IsVisible.
                udfLayer = (FeatureLayer)MapControl.Map.Map.Layers["LANVARIOTempThematicOverlayLayer"];
                if (udfLayer != null)
                {
                    var userDefTable = MapInfo.Engine.Session.Current.Catalog.GetTable("LANVARIOTempThematicOverlayLayer");
                    SearchInfo info = SearchInfoFactory.SearchAll();
                    info.QueryDefinition.SetColumns("*");
                    IResultSetFeatureCollection fc = MapInfo.Engine.Session.Current.Catalog.Search(userDefTable.Alias, info);

                    if (fc.Count > 0)
                    {
                        udfNode = new TriStateTreeNode("LANVARIOTempThematicOverlayLayer");
                        udfNode.Tag = "LANVARIOTempThematicOverlayLayer";
                        udfNode.ForeColor = Color.Blue;
                        udfNode.ToolTipText = "Thematic Overlay";
                        udfNode.Text = "Thematic Overlay";
                        PointsNode.Nodes.Add(udfNode);
                        if (udfLayer.IsVisible)
                        {
                            udfNode.Checked = true;
                        }
                    }
                }
                udfLayer = (FeatureLayer)MapControl.Map.Map.Layers["LANVARIOTempDotDensityLayer"];
                if (udfLayer != null)
                {
                    var userDefTable = MapInfo.Engine.Session.Current.Catalog.GetTable("LANVARIOTempDotDensityLayer");
                    SearchInfo info = SearchInfoFactory.SearchAll();
                    info.QueryDefinition.SetColumns("*");
                    IResultSetFeatureCollection fc = MapInfo.Engine.Session.Current.Catalog.Search(userDefTable.Alias, info);

                    if (fc.Count > 0)
                    {
                        udfNode = new TriStateTreeNode("LANVARIOTempDotDensityLayer");
                        udfNode.Tag = "LANVARIOTempDotDensityLayer";
                        udfNode.ForeColor = Color.Blue;
                        udfNode.ToolTipText = "Dot Density";
                        udfNode.Text = "Dot Density";
                        PointsNode.Nodes.Add(udfNode);
                        if (udfLayer.IsVisible)
                        {
                            udfNode.Checked = true;
                        }
                    }
                }

                //Pie Chart theme layer
                MapInfo.Mapping.ObjectThemeLayer otl = MapControl.Map.Map.Layers["PieTheme"] as MapInfo.Mapping.ObjectThemeLayer;
                // The pie chart is an ObjectThemeLayer rather than a feature layer, so no table
                // rows are counted; ShowHideLayer handles this layer type in a branch of its own.
                if (otl != null)
                {
                    udfNode = new TriStateTreeNode("PieTheme");
                    udfNode.Tag = "PieTheme";
                    udfNode.ForeColor = Color.Blue;
                    udfNode.ToolTipText = "Pie Chart";
                    udfNode.Text = "Pie Chart";
                    PointsNode.Nodes.Add(udfNode);
                    if (otl.IsVisible)
                    {
                        udfNode.Checked = true;
                    }
                }

                // Added even when empty, like the other fixed groups.
                ListLayerControlTreeNodes.Add(PointsNode);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// For Premium Mapping Territory Mapping and Custom Report
        /// </summary>
        public void AddPremiumMappingBranchLocationBufferLayer(List<TriStateTreeNode> ListLayerControlTreeNodes, IMapLayerFilter filter)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));


            try
            {
                // The Premium Mapping group is built only for users whose
                // CurrentUser.IsPremimumMapLicensned flag is set.
                if (this.MapControl.CurrentUser.IsPremimumMapLicensned)
                {

                    // Unlike the fixed groups, the whole Premium Mapping group is left out when
                    // the BranchLocationMapRadius feature layer is missing.
                    FeatureLayer fl = this.MapControl.Map.Map.Layers["BranchLocationMapRadius"] as FeatureLayer;
                    if (fl != null)
                    {
                        // The top-level node needs no Tag, because ShowHideAllLayers reads only
                        // the Tags of second- and third-level nodes.
                        TriStateTreeNode PMNode = new TriStateTreeNode("Premium Mapping");
                        PMNode.IsContainer = true;

                        // The "Branch Location" Tag tells ShowHideAllLayers to go down one more
                        // level and toggle the layer node beneath it.
                        TriStateTreeNode branchLocationNode = new TriStateTreeNode("Branch Location");
                        branchLocationNode.Tag = "Branch Location";
                        branchLocationNode.ForeColor = Color.Blue;
                        branchLocationNode.ToolTipText = "Branch Location";
                        branchLocationNode.Text = "Branch Location";
                        string layerAliasName = layerAliasName = fl.Name.Trim();
                        TriStateTreeNode fileTriStateTreeNode = new TriStateTreeNode(layerAliasName);
                        fileTriStateTreeNode.Tag = fl.Alias.Trim();
                        fileTriStateTreeNode.IsContainer = true;
                        fileTriStateTreeNode.ForeColor = Color.Blue;
                        fileTriStateTreeNode.ToolTipText = layerAliasName;
                        fileTriStateTreeNode.Text = layerAliasName;
                        branchLocationNode.Nodes.Add(fileTriStateTreeNode);

                        if (fl.Enabled)
                        {
                            fileTriStateTreeNode.Checked = true;
                        }
                        PMNode.Nodes.Add(branchLocationNode);
                        // Added last, after the Themes group.
                        ListLayerControlTreeNodes.Add(PMNode);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Shows or hides all layers.
        /// </summary>
        public void ShowHideAllLayers(TriStateTreeView LayerControlTree)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));


            try
            {
                // Three-level walk over arrays copied from the node collections: group nodes, then
                // their children, and for "Existing Files" and "Branch Location" also the
                // grandchildren. Every other child's Tag is itself taken as a layer alias.
                Array.ForEach(LayerControlTree.Nodes.OfType<TriStateTreeNode>().ToArray(), node =>
                {
                    Array.ForEach(node.Nodes.OfType<TriStateTreeNode>().ToArray(), childNode =>
                    {
                        if (childNode.Tag.ToString() == "Existing Files" || childNode.Tag.ToString() == "Branch Location")
                        {
                            Array.ForEach(childNode.Nodes.OfType<TriStateTreeNode>().ToArray(), childChildNode =>
                            {
                                // The grandchild's Tag is cleaned with RemoveSpecialCharacters
                                // before use, the same cleaning used to build the current file
                                // alias.
                                string tempName = AddCustomCoordinateFile.RemoveSpecialCharacters(childChildNode.Tag.ToString().TrimEnd());
                                ShowHideLayer(tempName, childChildNode.Checked);
                                string fileKey = string.Empty;

                                // Custom coordinate layers, detected by the same prefix-and-length
                                // test as in AddCustomCoordinateLayers, use the node Text as their
                                // key; unchecking one drops that key from
                                // Custom_coordinate_Branch.SelectedbranchFileList.
                                if (tempName.Length > 16 && tempName.Substring(0, 15) == "CustCoordLayer_")
                                {
                                    fileKey = childChildNode.Text;
                                }
                                if (!childChildNode.Checked && !string.IsNullOrEmpty(fileKey))
                                {
                                    if (LANVARIO.Map.Controls.Custom_coordinate_Branch.SelectedbranchFileList.ContainsKey(fileKey))
                                        LANVARIO.Map.Controls.Custom_coordinate_Branch.SelectedbranchFileList.Remove(fileKey);
                                }
                                // The branch location dialog refresh event is raised once for each
                                // grandchild visited, whether it is checked or not.
                                var refreshEventArgs = new RefreshedPMMBranchLocationEventArgs();
                                this.MapControl.OnRefreshPMMBranchLocationDialog(refreshEventArgs);

                            });
                        }
                        else
                        {
                            // Tags that name no layer, such as "Add File", "Current File" or "Add
                            // Branches", reach ShowHideLayer's failed lookup and change no layer;
                            // those nodes are handled by the checks further down.
                            ShowHideLayer(childNode.Tag.ToString(), childNode.Checked);

                            // The cbank2 layer follows the two thematic layers. Checking shading
                            // shows cbank2. Unchecking it hides cbank2 when the overlay layer is
                            // missing, is disabled, or is found in the layer collection by
                            // IndexOf.
                            if (childNode.Tag.ToString().ToUpper() == ("LANVARIOThemeLayer").ToUpper())
                            {
                                if (!childNode.Checked)
                                {
                                    var theMap = this.MapControl.Map.Map;
                                    if (theMap != null)
                                    {

                                        IMapLayer overlayLayer = theMap.Layers["LANVARIOTempThematicOverlayLayer"];
                                        if (overlayLayer != null)
                                        {
                                            if (!(overlayLayer as FeatureLayer).Enabled)
                                            {
                                                ShowHideLayer("cbank2", childNode.Checked);
                                            }
                                            else
                                            {
                                                if (this.MapControl.Map.Map.Layers.IndexOf(overlayLayer) >= 0)
                                                {
                                                    ShowHideLayer("cbank2", childNode.Checked);
                                                }
                                            }
                                        }
                                        else
                                        {
                                            ShowHideLayer("cbank2", childNode.Checked);
                                        }
                                    }
                                }
                                else
                                {
                                    ShowHideLayer("cbank2", childNode.Checked);
                                }
                            }
                            else if (childNode.Tag.ToString().ToUpper() == ("LANVARIOTempThematicOverlayLayer").ToUpper())
                            {
                                // Unchecking the overlay hides cbank2 only when the theme layer is
                                // missing or disabled. Shading is processed before the overlay, so
                                // with shading checked and the overlay unchecked, the theme layer
                                // is already enabled and cbank2 stays shown.
                                if (!childNode.Checked)
                                {
                                    var theMap = this.MapControl.Map.Map;
                                    if (theMap != null)
                                    {

                                        IMapLayer thematLayer = theMap.Layers["LANVARIOThemeLayer"];
                                        if (thematLayer != null)
                                        {
                                            if (!(thematLayer as FeatureLayer).Enabled)
                                            {
                                                ShowHideLayer("cbank2", childNode.Checked);
                                            }
                                        }
                                        else
                                        {
                                            ShowHideLayer("cbank2", childNode.Checked);
                                        }
                                    }
                                }
                                else
                                {
                                    ShowHideLayer("cbank2", childNode.Checked);
                                }
                            }
                        }
                        // The current file layer is toggled from its single child's checkbox,
                        // using the alias built by the same recipe as in
                        // AddCustomCoordinateLayers; nothing happens when that layer does not
                        // exist.
                        if (childNode.Tag.ToString() == "Current File")
                        {
                            string layerAliasName = LANVARIO.Map.Controls.AddCustomCoordinateFile.RemoveSpecialCharacters(LANVARIO.Map.MapControl.GetCurrentLARFileName().TrimEnd());
                            string timeScaleLayerAlias = "CustCoordLayer_" + layerAliasName;

                            FeatureLayer CurrentFilelayer = this.MapControl.Map.Map.Layers[timeScaleLayerAlias] as FeatureLayer;

                            Array.ForEach(childNode.Nodes.OfType<TriStateTreeNode>().ToArray(), childChildNode =>
                            {
                                if (CurrentFilelayer != null)
                                {
                                    ShowHideLayer(timeScaleLayerAlias, childChildNode.Checked);
                                }
                            });
                        }
                        // "Add Branches" is a command Tag rather than an alias, so the Branches
                        // layer is toggled here by name, and only if it exists as a feature layer.
                        if (childNode.Tag.ToString() == "Add Branches")
                        {
                            FeatureLayer layer = this.MapControl.Map.Map.Layers["Branches"] as FeatureLayer;
                            if (layer != null)
                            {
                                ShowHideLayer("Branches", childNode.Checked);
                            }

                        }
                    });
                });
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Shows/hides the given named layer.
        /// </summary>
        /// <param name="layerName">Layer alias.</param>
        /// <param name="isShow">Show/hide.</param>
        public void ShowHideLayer(string layerName, bool isShow)
        {
            {
                try
                {
                    // Waits on the control before any layer change, and again after an Enabled
                    // change further down.
                    this.MapControl.WaitForResponse();

                    // With no map loaded nothing is changed and no error is raised.
                    if (this.MapControl.Map.Map == null)
                    {
                        return;
                    }

                    // The data label layer is a label layer, so the visibility of its sources is
                    // set here. The general lookup afterwards does not toggle it, because it is
                    // neither a FeatureLayer nor an ObjectThemeLayer.
                    if (layerName == "LANVARIODataLabelLayer")
                    {
                        LabelLayer dataLabelLayer = null;
                        MapLayerEnumerator mapLayerEnumerator = this.MapControl.Map.Map.Layers.GetMapLayerEnumerator(MapInfo.Mapping.MapLayerFilterFactory.FilterByLayerType(new LayerType[] { LayerType.Label }));

                        while (mapLayerEnumerator.MoveNext())
                        {
                            dataLabelLayer = mapLayerEnumerator.Current as LabelLayer;
                            if (dataLabelLayer.Name == "LANVARIODataLabelLayer" && dataLabelLayer != null)
                            {
                                if (isShow)
                                {

                                    // Showing restores each "LabelSorce" source from the saved
                                    // CustomLabelHelper flags: names containing "1", "2" or "3"
                                    // take the first, second or third flag. For example, flags
                                    // (true, false, true) turn sources 1 and 3 on and 2 off. If
                                    // all three flags are false nothing changes, so no labels
                                    // appear.
                                    if (CustomLabelHelper.Instance.IsFirstlabelVisible || CustomLabelHelper.Instance.IsSecondlabelVisible || CustomLabelHelper.Instance.IsThirdlabelVisible)
                                    {
                                        foreach (LabelSource source in dataLabelLayer.Sources)
                                        {
                                            if (source.Name.Contains("LabelSorce"))
                                            {
                                                if (source.Name.Contains("1"))
                                                {
                                                    source.DefaultLabelProperties.Visibility.Enabled = CustomLabelHelper.Instance.IsFirstlabelVisible;
                                                }
                                                if (source.Name.Contains("2"))
                                                {
                                                    source.DefaultLabelProperties.Visibility.Enabled = CustomLabelHelper.Instance.IsSecondlabelVisible;
                                                }
                                                if (source.Name.Contains("3"))
                                                {
                                                    source.DefaultLabelProperties.Visibility.Enabled = CustomLabelHelper.Instance.IsThirdlabelVisible;
                                                }

                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    // Hiding turns off every "LabelSorce" source and clears all
                                    // three saved flags, so a later show changes nothing until
                                    // those flags are set again.
                                    foreach (LabelSource source in dataLabelLayer.Sources)
                                    {
                                        if (source.Name.Contains("LabelSorce"))
                                        {
                                            source.DefaultLabelProperties.Visibility.Enabled = isShow;
                                        }
                                    }

                                    CustomLabelHelper.Instance.IsFirstlabelVisible = false;
                                    CustomLabelHelper.Instance.IsSecondlabelVisible = false;
                                    CustomLabelHelper.Instance.IsThirdlabelVisible = false;
                                }
                            }
                        }
                    }

                    // General path: the layer is looked up by alias, and an unknown alias returns
                    // here without any change.
                    IMapLayer theLayer = this.MapControl.Map.Map.Layers[layerName];
                    if (theLayer == null)
                        return;
                    if (theLayer is FeatureLayer)
                    {
                        FeatureLayer theFeatureLayerLar = (FeatureLayer)this.MapControl.Map.Map.Layers[layerName];
                        // Runs only on a real change of Enabled. When hiding, the source in
                        // "Labels" whose name equals the alias, compared case-insensitively, has
                        // its visibility turned off and its modifiers cleared.
                        if (theFeatureLayerLar.Enabled != isShow)
                        {
                            theFeatureLayerLar.Enabled = isShow;
                            LabelLayer theLabelLayer = this._layerManager.GetLabelLayer("Labels", false);
                            if (theLabelLayer != null)
                            {
                                for (int ti = 0; ti < theLabelLayer.Sources.Count; ti++)
                                {
                                    if (String.Compare(theLabelLayer.Sources[ti].Name, layerName, true) == 0 && isShow == false)
                                    {
                                        theLabelLayer.Sources[ti].DefaultLabelProperties.Visibility.Enabled = false;
                                        theLabelLayer.Sources[ti].Modifiers.Clear();
                                        break;
                                    }
                                }
                            }
                            this.MapControl.WaitForResponse();
                        }

                        // Whenever showing, even if the layer was already enabled, the layer's
                        // source in "Labels" is enabled, except for the working and overlay
                        // aliases listed, which get no source change.
                        if (isShow)
                        {
                            LabelLayer theLabelLayer = this._layerManager.GetLabelLayer("Labels", false);
                            if (theLabelLayer != null)
                            {
                                if (theFeatureLayerLar.Enabled && theFeatureLayerLar.Alias != "User Defined Features" && theFeatureLayerLar.Alias != "LANVARIOTempThematicOverlayLayer" && theFeatureLayerLar.Alias != "LANVARIOTempDotDensityLayer" && theFeatureLayerLar.Alias != "LANVARIOTempPieLayer" && theFeatureLayerLar.Alias != "LANVARIOThemeLayer" && theFeatureLayerLar.Alias != "LANVARIOTempPlotAnAddress" && theFeatureLayerLar.Alias != "Selected_Area" && theFeatureLayerLar.Alias != "cbank2" && theFeatureLayerLar.Alias != "Outline" && theFeatureLayerLar.Alias != "Branches" && theFeatureLayerLar.Alias != "BranchLocationMapRadius")
                                {
                                    theLabelLayer.Sources[layerName].Enabled = true;
                                }
                            }
                        }
                    }
                    else if (theLayer is ObjectThemeLayer)
                    {
                        // For an object theme layer, the layer with alias "PieTheme", the only
                        // object theme layer the tree lists, is set to the requested state.
                        ObjectThemeLayer otl = this.MapControl.Map.Map.Layers["PieTheme"] as ObjectThemeLayer;
                        otl.Enabled = isShow;
                    }
                }
                catch (Exception ex)
                {
                    ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                }
            }
        }

        /// <summary>
        /// Shows the layer options dialog.
        /// </summary>
        /// <returns></returns>
        public bool ShowLayerOptionsDialog(string layerName, bool isChecked)
        {
            // The returned flag is true only when the dialog closes with OK; cancelling, a missing
            // feature layer and the data label checkbox mode all return false.
            bool isCancelClicked = false;

            // Make a clone of the map being rendered.
            MapInfo.Mapping.Map mapClone = (MapInfo.Mapping.Map)this.MapControl.Map.Map.Clone();

            // The layer is read from the clone, so anything the dialog does to the map leaves the
            // rendered map untouched.
            FeatureLayer fl = mapClone.Layers[layerName] as FeatureLayer;
            if (fl == null)
            {
                return false;
            }

            // Returns before LayerManager is repointed, so this early exit leaves nothing to
            // restore.
            if (ThemeManager.Instance.MapControl.isDataLabelCheckBox)
            {
                return false;
            }

            // While the dialog is open, the style and label source reads go to the clone; the live
            // map is set back on LayerManager before returning.
            _layerManager.Map = mapClone;

            // LayerOptions is built with the clone's zoom unit so the visible range is shown in
            // the map's current distance unit.
            LayerOptions layerOptions = new LayerOptions(mapClone.Zoom.Unit);
            layerOptions.LayerAlias = fl.Alias;
            layerOptions.LayerName = fl.Name;
            // LayerEnabled comes from the caller's checkbox state, not from the layer's own
            // Enabled flag.
            layerOptions.LayerEnabled = isChecked;
            layerOptions.VisibleRangeEnabled = fl.VisibleRangeEnabled;
            layerOptions.VisibleRange = fl.VisibleRange;
            layerOptions.LayerStyle = _layerManager.GetLayerStyle(fl);
            layerOptions.LabelSource = _layerManager.GetLabelSource(fl);

            LayerOptionsDialog dlg = new LayerOptionsDialog(mapClone);
            dlg.LayerOptions = layerOptions;
            dlg.ShowDialog();
            // Accepted options are queued rather than applied. Editing the same layer twice queues
            // two entries, which are applied in order, so the later one wins.
            if (dlg.DialogResult == DialogResult.OK)
            {
                // Modified Layer options are added to list.
                _modifiedLayerOptionsList.Add(dlg.LayerOptions);
                isCancelClicked = true;
            }

            // Restores the live map on LayerManager so later calls such as
            // ApplyModifiedLayerOptions read from and write to the rendered map.
            _layerManager.Map = this.MapControl.Map.Map;

            return isCancelClicked;
        }

        /// <summary>
        /// Clears the modified layer options.
        /// </summary>
        public void ClearModifiedLayerOptions()
        {
            // Callers use this to drop queued edits; without it, the next
            // ApplyModifiedLayerOptions applies the same edits again.
            if (_modifiedLayerOptionsList != null && _modifiedLayerOptionsList.Count > 0)
            {
                _modifiedLayerOptionsList.Clear();
            }
        }

        /// <summary>
        /// Applies the modified layer options to map.
        /// </summary>
        public void ApplyModifiedLayerOptions()
        {
            try
            {
                // Each queued entry is applied to the live layer found by its alias, and entries
                // whose layer no longer exists are skipped. The queue itself is not emptied here.
                if (_modifiedLayerOptionsList != null && _modifiedLayerOptionsList.Count > 0)
                {
                    LayerOptions layeroptions;
                    foreach (LayerOptions item in _modifiedLayerOptionsList)
                    {
                        layeroptions = item;
                        string layerAlias = layeroptions.LayerAlias;
                        // Looked up on the live map, not on the clone the dialog edited.
                        FeatureLayer featLayer = this.MapControl.Map.Map.Layers[layerAlias] as FeatureLayer;
                        if (featLayer != null)
                        {
                            // Set Layer Visibility
                            featLayer.VisibleRangeEnabled = layeroptions.VisibleRangeEnabled;
                            // Visible range settings are copied every time, even when they did not
                            // change.
                            featLayer.VisibleRange = layeroptions.VisibleRange;

                            // Set Layer Style
                            Style currStyle = this._layerManager.GetLayerStyle(featLayer);
                            // The style is replaced only when both styles exist and differ.
                            // Existing override styles are removed first, then one
                            // FeatureOverrideStyleModifier carrying the new style is appended.
                            if (currStyle != null && layeroptions.LayerStyle != null && !currStyle.Equals(layeroptions.LayerStyle))
                            {
                                this._layerManager.RemoveLayerOverrideStyles(featLayer);
                                FeatureStyleModifier fsm = new FeatureOverrideStyleModifier(null, new CompositeStyle(layeroptions.LayerStyle));
                                featLayer.Modifiers.Append(fsm);
                            }

                            // Set Label Options
                            LabelSource currLblSrc = this._layerManager.GetLabelSource(featLayer);
                            LabelSource newLblSrc = layeroptions.LabelSource;
                            // Label settings are copied field by field onto the live source rather
                            // than swapping in the dialog's source, and the text style is cloned
                            // so the two sources do not share one TextStyle object.
                            if (currLblSrc != null && newLblSrc != null && !currLblSrc.Equals(newLblSrc))
                            {
                                currLblSrc.Enabled = newLblSrc.Enabled;
                                currLblSrc.VisibleRangeEnabled = newLblSrc.VisibleRangeEnabled;
                                currLblSrc.VisibleRange = newLblSrc.VisibleRange;
                                currLblSrc.Maximum = newLblSrc.Maximum;
                                // A disabled layer always gets label visibility off, whatever the
                                // dialog chose.
                                if (featLayer.Enabled)
                                {
                                    currLblSrc.DefaultLabelProperties.Visibility.Enabled = newLblSrc.DefaultLabelProperties.Visibility.Enabled;
                                }
                                else
                                {
                                    currLblSrc.DefaultLabelProperties.Visibility.Enabled = false;
                                }
                                currLblSrc.DefaultLabelProperties.Visibility.VisibleRangeEnabled = newLblSrc.DefaultLabelProperties.Visibility.VisibleRangeEnabled;
                                currLblSrc.DefaultLabelProperties.Visibility.VisibleRange = newLblSrc.DefaultLabelProperties.Visibility.VisibleRange;
                                currLblSrc.DefaultLabelProperties.Visibility.AllowDuplicates = newLblSrc.DefaultLabelProperties.Visibility.AllowDuplicates;
                                currLblSrc.DefaultLabelProperties.Visibility.AllowOutOfView = newLblSrc.DefaultLabelProperties.Visibility.AllowOutOfView;
                                currLblSrc.DefaultLabelProperties.Visibility.AllowOverlap = newLblSrc.DefaultLabelProperties.Visibility.AllowOverlap;
                                currLblSrc.DefaultLabelProperties.Style = (TextStyle)newLblSrc.DefaultLabelProperties.Style.Clone();
                                currLblSrc.DefaultLabelProperties.CalloutLine.Use = newLblSrc.DefaultLabelProperties.CalloutLine.Use;
                                currLblSrc.DefaultLabelProperties.CalloutLine.Type = newLblSrc.DefaultLabelProperties.CalloutLine.Type;
                                currLblSrc.DefaultLabelProperties.Layout.Alignment = newLblSrc.DefaultLabelProperties.Layout.Alignment;
                                currLblSrc.DefaultLabelProperties.Layout.Angle = newLblSrc.DefaultLabelProperties.Layout.Angle;
                                currLblSrc.DefaultLabelProperties.Layout.MultiLine.Justification = newLblSrc.DefaultLabelProperties.Layout.MultiLine.Justification;
                                currLblSrc.DefaultLabelProperties.Layout.MultiLine.Spacing = newLblSrc.DefaultLabelProperties.Layout.MultiLine.Spacing;
                                currLblSrc.DefaultLabelProperties.Layout.Offset = newLblSrc.DefaultLabelProperties.Layout.Offset;
                                currLblSrc.DefaultLabelProperties.Layout.RelativeOrientation = newLblSrc.DefaultLabelProperties.Layout.RelativeOrientation;
                                currLblSrc.DefaultLabelProperties.Layout.UseRelativeOrientation = newLblSrc.DefaultLabelProperties.Layout.UseRelativeOrientation;
                            }

                            // For a feature layer, if there is exists a matching label source, the default visibility should be on only if label option is Auto.
                            // We shouldnt rely on the previous visibility settings at all.
                            LabelLayer labelLayer = this._layerManager.GetLabelLayer("Labels", false);
                            // For enabled layers whose source in "Labels" is named by the alias,
                            // the source is enabled and visibility is then set by LabelOption: on
                            // for Auto, off otherwise. This overwrites the visibility copied just
                            // above.
                            if (labelLayer != null)
                            {
                                if (featLayer.Enabled)
                                {
                                    if (labelLayer.Sources[featLayer.Alias] != null)
                                    {
                                        if (labelLayer.Sources[featLayer.Alias].DefaultLabelProperties != null)
                                        {
                                            labelLayer.Sources[featLayer.Alias].Enabled = true;
                                            if (layeroptions.LabelOption == LabelOption.Auto)
                                            {
                                                labelLayer.Sources[featLayer.Alias].DefaultLabelProperties.Visibility.Enabled = true;
                                            }
                                            else
                                            {
                                                labelLayer.Sources[featLayer.Alias].DefaultLabelProperties.Visibility.Enabled = false;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                    // The legend is reloaded once after all queued entries are applied, not after
                    // each one.
                    this.MapControl.LoadLegend();
                }
            }
            catch (Exception ex)
            {
                // An exception stops at the entry where it occurs; entries already applied keep
                // their changes and the legend is not reloaded.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        #endregion

        #region Disposing

        /// <summary>
        /// Dispose method
        /// </summary>
        public void Dispose()
        {
            // true == disposing.
            this.Dispose(true);

            // IMPORTANT - tells garbage collector that this has been disposed.
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// dispose
        /// </summary>
        /// <param name="disposing">Disposing flag.</param>
        private void Dispose(bool disposing)
        {
            // Only records that disposal happened; the map control, LayerManager and queued
            // options are not released here.
            this.disposed = true;
        }
        #endregion
    }
}
