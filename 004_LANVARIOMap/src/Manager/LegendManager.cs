/*
 * Builds MapInfo legend frames for the layers and thematic overlays on a map control, and draws
 * each frame into a bitmap that goes to one of the application's legend controls. Most builders
 * follow the same path. They read the map's layers or the themes and display settings held by
 * ThemeManager.Instance, assemble rows or a theme frame, remove any frame in the given Legend that
 * has the same alias, and add the new one. Then they draw the frame at the origin of a bitmap
 * sized to it. The layer builders empty the whole legend and control first, while the overlay,
 * pie, dot density and branch builders replace only frames under their own aliases, so callers can
 * run them one after another on one shared Legend. Apart from a disposed flag, the only state kept
 * is the map control passed to the constructor, which Dispose drops.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Mapping.Legends;
using MapInfo.Mapping.Thematics;
using MapInfo.Styles;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using Font = MapInfo.Styles.Font;
using Point = System.Drawing.Point;
using Rectangle = System.Drawing.Rectangle;

namespace LANVARIO.Map.Manager {
    /// <summary>
    /// Each public builder takes the Legend to work on and, where it fills a control, the control
    /// to fill, and keeps neither after returning. Frames are found by alias, so two builders that
    /// use the same alias share one slot in the legend. Builders wrapped in try blocks hand
    /// exceptions to the Enterprise Library policy named "ExceptionPolicy" and report failure as a
    /// null legend or a false result. The pie and dot density builders have no such block, so their
    /// exceptions reach the caller.
    /// </summary>
    public class LegendManager : IDisposable {


        #region Globals

        /// <summary>
        /// Set by Dispose(bool) on its first run. It only guards the clearing of the map control
        /// reference, and none of the builders check it.
        /// </summary>
        private bool _disposed = false;

        #endregion

        #region Property
        /// <summary>
        /// Property for map control object
        /// </summary>
        private MapControl _mapControl { get; set; }

        #endregion

        #region Constructor

        /// <summary>
        /// Constructor The Legend Manager
        /// </summary>
        /// <param name="Map">MapControl</param>
        public LegendManager(MapControl Map) {
            // Every builder that reads the map reaches it through _mapControl.Map.Map, so the
            // control passed here must keep its map for as long as the manager is used. After
            // Dispose the reference is null, and those builders then throw or, where they catch,
            // report failure.
            _mapControl = Map;
        }
        #endregion
        #region Public Methods


        #region private Methods

        /// <summary>
        /// Retrieve the alias.
        /// </summary>
        /// <param name="_themeName">Theme name.</param>
        /// <returns>Theme alias.</returns>
        private string GetUniqeAlias(string _themeName) {
            // Logs the reflected type and the method signature joined by a dot, e.g.
            // "LANVARIO.Map.Manager.LegendManager.System.String GetUniqeAlias(System.String)". The
            // same trace line opens several other methods here.
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            // The alias is the input with "Alias" appended, so "ShowTheme" yields
            // "ShowThemeAlias". The same input always yields the same alias.
            return _themeName + "Alias";
        }
        /// <summary>
        /// Create the state styles.
        /// </summary>
        /// <returns>Area style</returns>
        public AreaStyle CreateStateStyles() {
            // Starts as null so that a failure inside the try returns null rather than a
            // half-built style. Both layer builders pass the result straight into a CompositeStyle
            // as its area part, so they receive that null too.
            AreaStyle areaStyle = null;
            try {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                double lineWidth = 3;
                LineWidthUnit lineWidthUnit = LineWidthUnit.Pixel;
                int lineStyle = 2;
                Color color = Color.Black;
                int interiorstyle = 2;
                Color BackColor = Color.Transparent;
                // Turns a percentage into an alpha value on the 0 to 255 scale. A value of 0 gives
                // alpha 0, so the fill is fully transparent and only the outline shows. A value of
                // 50 would give Convert.ToInt32(127.5) = 128, because Convert rounds halves to the
                // even integer.
                int Transparency = Convert.ToInt32((double)0 * 2.55);
                // Color.FromArgb keeps the red, green and blue of BackColor and replaces only its
                // alpha with the computed value.
                var color2 = Color.FromArgb(Transparency, BackColor);
                // The line style is cloned and cast to BaseLineStyle, which the AreaStyle
                // constructor takes as the border. The SimpleInterior carries the transparent
                // colour as the fill.
                areaStyle = new AreaStyle((BaseLineStyle)(new SimpleLineStyle(new LineWidth(lineWidth, lineWidthUnit), lineStyle, color).Clone()), new SimpleInterior(interiorstyle, color2));
            }
            catch (Exception ex) {
                // After the policy runs, the method still returns whatever areaStyle holds, which
                // is null if the constructor call did not complete.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return areaStyle;
        }

        /// <summary>
        /// Create the legend
        /// </summary>
        /// <param name="theme">Theme</param>
        /// <returns>Legend Object</returns>
        public Legend CreateLegend(MapInfo.Mapping.Thematics.ITheme theme) {
            Legend legend = null;
            try {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                // Each call creates a fresh legend on the map's Legends collection with a size of
                // 5 by 5. No format is assigned here, so the legend keeps whatever format the
                // collection gives a new legend.
                legend = _mapControl.Map.Map.Legends.CreateLegend(new System.Drawing.Size(5, 5));
                // The theme frame is built directly from the given theme, named "VehicleTheme" and
                // aliased "ShowThemeAlias" through GetUniqeAlias. Because the legend is new, no
                // earlier frame with that alias has to be removed before it is appended.
                ThemeLegendFrame themeLegendFrame = LegendFrameFactory.CreateThemeLegendFrame("VehicleTheme", GetUniqeAlias("ShowTheme"), theme);
                legend.Frames.Append(themeLegendFrame);
            }
            catch (Exception ex) {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            // Null when the legend could not be created. If the failure came after creation, the
            // legend is returned without the frame.
            return legend;
        }

        /// <summary>
        /// Create the legend.
        /// </summary>
        /// <param name="legend">Legend</param>
        /// <param name="legendControl">Custom Legend</param>
        /// <returns>Legend</returns>
        public Legend CreateLegend(MapInfo.Mapping.Legends.Legend legend, LANVARIOLegendControl legendControl) {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            try {
                // Find only layers which are FeatureLayers or gridlayers
                IMapLayerFilter mapLayerfilter = MapLayerFilterFactory.FilterByLayerType(new MapInfo.Mapping.LayerType[] { global::MapInfo.Mapping.LayerType.Feature, global::MapInfo.Mapping.LayerType.Grid });
                // A legend that already has a Frames collection is reused, and only its frames are
                // emptied, so the caller's format and position stay in place. Otherwise a new 200
                // by 200 legend is created with automatic frame positions and legend size, centred
                // frames, two frames per row and no padding between them.
                if ((legend == null) || (legend.Frames == null)) {
                    legend = _mapControl.Map.Map.Legends.CreateLegend(new System.Drawing.Size(200, 200));
                    legend.Format = new global::MapInfo.Mapping.Legends.LegendFormat();
                    legend.Format.AutoPositionFrames = true;
                    legend.Format.AutoSizeLegend = true;
                    legend.Format.FrameAlignment = LegendFrameAlignment.Centre;
                    legend.Format.FramesPerRow = 2;
                    legend.Format.HorizontalFramePadding = 0;
                    legend.Format.VerticalFramePadding = 0;
                }
                else {
                    legend.Frames.Clear();
                }
                // NoOfLayers counts the layers that produced an item. IsLayerExist is declared
                // once, before the layer loop, and is set when a frame was replaced in place.
                int NoOfLayers = 0;
                Font legendFooterFont = new Font("Arial", 11);
                legendFooterFont.FontWeight = FontWeight.Normal;
                legendFooterFont.FontFaceStyle = FontFaceStyle.Italic;
                // 8-point Arial at normal weight, applied below as the row text style of each
                // layer frame.
                Font legenformat = new Font("Arial", 8);
                legenformat.FontWeight = FontWeight.Normal;
                bool IsLayerExist = false;

                // Without a map the legend is set to null, so the caller gets null even if it
                // passed in a reusable legend. With a map, the control is emptied before any item
                // is added, so items from an earlier run never remain.
                if (_mapControl.Map.Map != null) {
                    legendControl.Clear();
                    //loop through each layer in the mapcontrol's map and get the style of that layer using which create legend frame
                    foreach (IMapLayer layer in _mapControl.Map.Map.Layers.GetMapLayerEnumerator(mapLayerfilter)) {
                        // The inner try keeps one failing layer from stopping the loop. Its
                        // exception goes to the policy and the next layer is tried, so the result
                        // can lack some layers.
                        try {
                            // A layer that is not a FeatureLayer gives null and fails the first
                            // test below. Grid-type layers reach the style code only as
                            // FeatureLayer instances.
                            FeatureLayer flayer = layer as FeatureLayer;
                            // These aliases are kept out of the layer legend.
                            // "LANVARIOTempThematicOverlayLayer" and "Branches" are the layers
                            // read by the overlay and branch legend builders, so they would
                            // otherwise appear twice.
                            if ((flayer != null) && flayer.IsVisible &&
                                (flayer.Alias != "User Defined Features") &&
                                (flayer.Alias != "LANVARIOTempThematicOverlayLayer") &&
                                (flayer.Alias != "Selected_Area") &&
                                (flayer.Alias != "LANVARIOTempPlotAnAddress") &&
                                (flayer.Alias != "DataLabelInfoTips") &&
                                (flayer.Alias != "cbank2") &&
                                (flayer.Alias != "Branches")) {

                                // A layer aliased exactly "LANVARIOThemeLayer" is listed only when
                                // its Name equals its alias. Every other alias passes this test.
                                if ((flayer.Alias != "LANVARIOThemeLayer") ||
                                (flayer.Alias == flayer.Name)) {
                                    // Get the Lanvario theme layer and Dynamic layer style to display in legend 
                                    Style querystyle = null;
                                    // customStyle is the only output of the branches below. When
                                    // none of them finds a style it stays null, and the layer then
                                    // gets no frame and no item.
                                    CompositeStyle customStyle = null;
                                    FeatureStyleModifier style = null;
                                    FeatureOverrideStyleModifier styleOverride = null;
                                    // Looked up by the layer alias and read only in the grid
                                    // branch. If the catalog has no table under that alias,
                                    // wksTable.Alias throws there and the per-layer catch skips
                                    // the layer.
                                    Table wksTable = Session.Current.Catalog.GetTable(flayer.Alias);

                                    // The branches form one else-if chain, so at most one runs,
                                    // and their order matters. The state theme layer comes first,
                                    // then any layer with modifiers, and only layers without
                                    // modifiers reach the table queries. For example, a theme
                                    // layer whose description is "State" lowers to "state" and
                                    // gets the CreateStateStyles outline even if it also has
                                    // modifiers.
                                    if ((customStyle == null) &&
                                        (flayer.Alias == "LANVARIOThemeLayer") &&
                                        flayer.Table.TableInfo.Description.ToLower().Equals("state")) {
                                        customStyle = new CompositeStyle(CreateStateStyles(), null, null, null);
                                    }
                                    else if ((flayer != null) && (flayer.Modifiers.Count > 0)) {
                                        // Only the first modifier is examined, and only when it is
                                        // a FeatureOverrideStyleModifier. A layer whose first
                                        // modifier is of another kind ends with no style and no
                                        // item, even if a later modifier overrides its style.
                                        style = flayer.Modifiers[0];

                                        if (style != null) {
                                            styleOverride = style as FeatureOverrideStyleModifier;
                                        }

                                        if (styleOverride != null) {
                                            // Takes the area, line, text and symbol parts of the
                                            // override style into a new CompositeStyle. Any grid
                                            // or raster part is left out.
                                            customStyle = new CompositeStyle(styleOverride.Style.AreaStyle, styleOverride.Style.LineStyle, styleOverride.Style.TextStyle, styleOverride.Style.SymbolStyle);
                                        }
                                    }
                                    else if ((customStyle == null) && !flayer.Alias.Contains("LANVARIOThemeLayer") && (flayer.Type != LayerType.Grid)) {
                                        // Reached only by layers without modifiers that are not
                                        // grid layers and whose alias does not contain
                                        // "LANVARIOThemeLayer". The search runs on the layer's
                                        // table alias, fetches only the MI_Style column, and lets
                                        // the first returned feature's style stand for the whole
                                        // layer.
                                        SearchInfo searchInfo = SearchInfoFactory.SearchAll();
                                        searchInfo.QueryDefinition.SetColumns(new string[] { "MI_Style" });
                                        IResultSetFeatureCollection ifc =
                                                Session.Current.Catalog.Search(flayer.Table.Alias, searchInfo);
                                        // An empty result leaves querystyle null, and it is still
                                        // wrapped in a CompositeStyle, so the layer still gets an
                                        // item. The result set is closed once the style has been
                                        // read.
                                        if (ifc.Count > 0) {
                                            querystyle = ifc[0].Style;
                                        }
                                        customStyle = new CompositeStyle(querystyle);
                                        ifc.Close();
                                    }
                                    else if ((customStyle == null) && !flayer.Alias.Contains("LANVARIOThemeLayer") && (flayer.Type == LayerType.Grid)) {
                                        // Grid layers are read through an MI SQL connection.
                                        // ExecuteScalar returns the first column of the first row,
                                        // and the "as Style" cast gives null when that value is
                                        // not a Style. The table name comes from the catalog table
                                        // found by the layer alias.
                                        MIConnection mcon = new MIConnection();
                                        MICommand mcmd = mcon.CreateCommand();
                                        mcmd.CommandText = "Select MI_Style from " + wksTable.Alias;
                                        mcon.Open();
                                        querystyle = mcmd.ExecuteScalar() as Style;
                                        mcmd.Dispose();
                                        mcon.Close();
                                        customStyle = new CompositeStyle(querystyle);
                                    }
                                    // Custom legend frame to hold the each row
                                    if (customStyle != null) {
                                        // Each layer frame holds exactly one row, and the row text
                                        // is empty, so the layer's name appears only as the frame
                                        // title.
                                        CustomLegendFrameRow[] customLegendRows = new CustomLegendFrameRow[1];
                                        // Only the first column is checked for geometry. When it
                                        // is some other column, the cast gives null and the layer
                                        // is typed as text below.
                                        GeometryColumn geometryColumn = flayer.Table.TableInfo.Columns[0] as GeometryColumn;

                                        // The title is also the frame alias below, so two layers
                                        // whose names come out the same from ToTitleCase compete
                                        // for one frame slot.
                                        string title = ToTitleCase(flayer.Name);

                                        // The comparison ignores case. A theme layer whose table
                                        // description does not itself start with
                                        // "LANVARIOThemeLayer" is titled by its lower-cased
                                        // description. For example, "STATE" becomes "state" after
                                        // ToTitleCase.
                                        if (flayer.Alias.StartsWith("LANVARIOThemeLayer", true, System.Globalization.CultureInfo.CurrentCulture) &&
                                            !(flayer.Table.TableInfo.Description.StartsWith("LANVARIOThemeLayer", true, System.Globalization.CultureInfo.CurrentCulture))) {
                                            title = ToTitleCase(flayer.Table.TableInfo.Description.ToLower());
                                        }
                                        // gType starts as Point, but every branch below assigns
                                        // it. The predominant geometry type is compared by its
                                        // enum name. Point and MultiPoint give Point, Curve and
                                        // MultiCurve give Line, Polygon and MultiPolygon give
                                        // MultiPolygon, and any other type or a missing geometry
                                        // column gives Text. Every branch builds the same row, so
                                        // only gType differs, and it travels on as the bitmap's
                                        // Tag and into the item.
                                        GeometryType gType = GeometryType.Point;
                                        if (geometryColumn != null) {
                                            if (geometryColumn.PredominantGeometryType.ToString() == "Point" || geometryColumn.PredominantGeometryType.ToString() == "MultiPoint") {
                                                customLegendRows[0] = new CustomLegendFrameRow(customStyle, string.Empty);
                                                gType = GeometryType.Point;
                                            }
                                            else if (geometryColumn.PredominantGeometryType.ToString() == "MultiCurve" || geometryColumn.PredominantGeometryType.ToString() == "Curve") {
                                                customLegendRows[0] = new CustomLegendFrameRow(customStyle, string.Empty);
                                                gType = GeometryType.Line;
                                            }
                                            else if (geometryColumn.PredominantGeometryType.ToString() == "Polygon" || geometryColumn.PredominantGeometryType.ToString() == "MultiPolygon") {
                                                customLegendRows[0] = new CustomLegendFrameRow(customStyle, string.Empty);
                                                gType = GeometryType.MultiPolygon;
                                            }
                                            else {
                                                customLegendRows[0] = new CustomLegendFrameRow(customStyle, string.Empty);
                                                gType = GeometryType.Text;
                                            }
                                        }
                                        else {
                                            customLegendRows[0] = new CustomLegendFrameRow(customStyle, string.Empty);
                                            gType = GeometryType.Text;
                                        }
                                        // Named "CustomLegend_" plus the title, with the title
                                        // itself as the alias. A layer titled "Rivers" gives the
                                        // name "CustomLegend_Rivers" and the alias "Rivers", and
                                        // the alias search below compares titles.
                                        LegendFrame legendfram = LegendFrameFactory.CreateCustomLegendFrame("CustomLegend_" + title, title, customLegendRows);

                                        int indx = 0;
                                        // A frame that already carries the same alias is removed
                                        // and the new one inserted at that index, so the legend
                                        // keeps its order. The flag set here stops the Append
                                        // below from adding a second copy.
                                        for (indx = 0; indx < legend.Frames.Count; indx++) {
                                            if (legend.Frames[indx].Alias == legendfram.Alias) {
                                                legend.Frames.RemoveAt(indx);
                                                legend.Frames.Insert(indx, legendfram);
                                                IsLayerExist = true;
                                                break;
                                            }
                                        }
                                        if (!IsLayerExist) {
                                            legend.Frames.Append(legendfram);
                                        }
                                        // The row font is set after the frame joins the legend.
                                        // Recalculate runs after that and before Width and Height
                                        // are read to size the bitmap.
                                        legendfram.RowTextStyle = legenformat;
                                        legend.Recalculate();

                                        Point pt = new Point(0, 0);
                                        // The bitmap is exactly the frame's size, and the frame is
                                        // drawn at the origin into a rectangle of the same size.
                                        // Tag carries gType so that whoever receives the image can
                                        // tell which geometry kind it shows.
                                        Image legendImage = new Bitmap(legendfram.Width, legendfram.Height);
                                        legendImage.Tag = gType;
                                        Graphics g = Graphics.FromImage(legendImage);
                                        Rectangle rect = new Rectangle();
                                        rect.Width = legendfram.Width;
                                        rect.Height = legendfram.Height;
                                        legendfram.Draw(g, rect, pt);
                                        // The item is keyed by the layer alias with surrounding
                                        // white space removed, and it carries the title and
                                        // geometry type along with the image.
                                        legendControl.Add(new LanvarioSideLegendItem(legendImage, flayer.Alias.Trim(),title,gType));
                                        NoOfLayers++;
                                    }
                                }
                            }
                        }
                        catch (Exception ex) {
                            ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                        }
                    }
                }
                else {
                    legend = null;
                }
            }
            catch (Exception ex) {
                // An exception outside the per-layer loop, for example while creating or clearing
                // the legend, goes to the policy. The method then returns the legend as it stood
                // at that point, which may be null.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return legend;
        }

        /// <summary>
        /// Same layer scan as the LANVARIOLegendControl overload, for the side panel control, with
        /// four differences. The control's legendframe list is cleared with the frames, and
        /// non-grid styles come from LayerManager.GetLayerStyle. An existing frame also matches
        /// when its upper-cased alias equals the new one, and the control's width follows the
        /// widest item.
        /// </summary>
        public Legend CreateLegend(MapInfo.Mapping.Legends.Legend legend, LanvarioSideLegendControl legendControl) {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            try {
                // Find only layers which are FeatureLayers or gridlayers
                IMapLayerFilter mapLayerfilter = MapLayerFilterFactory.FilterByLayerType(new MapInfo.Mapping.LayerType[] { global::MapInfo.Mapping.LayerType.Feature, global::MapInfo.Mapping.LayerType.Grid });
                if ((legend == null) || (legend.Frames == null)) {
                    legend = _mapControl.Map.Map.Legends.CreateLegend(new System.Drawing.Size(200, 200));
                    legend.Format = new global::MapInfo.Mapping.Legends.LegendFormat();
                    legend.Format.AutoPositionFrames = true;
                    legend.Format.AutoSizeLegend = true;
                    legend.Format.FrameAlignment = LegendFrameAlignment.Centre;
                    legend.Format.FramesPerRow = 2;
                    legend.Format.HorizontalFramePadding = 0;
                    legend.Format.VerticalFramePadding = 0;
                }
                else {
                    legend.Frames.Clear();
                    // legendframe is cleared only when an existing legend is reused. With a new
                    // legend the list is left as it was.
                    legendControl.legendframe.Clear();
                }
                int NoOfLayers = 0;
                // Width is reset to 0 and raised below to each wider item, so it ends at the
                // widest image. For items 120, 180 and 150 wide it ends at 180.
                legendControl.Width = 0;
                Font legendFooterFont = new Font("Arial", 11);
                legendFooterFont.FontWeight = FontWeight.Normal;
                legendFooterFont.FontFaceStyle = FontFaceStyle.Italic;
                Font legenformat = new Font("Arial", 8);
                legenformat.FontWeight = FontWeight.Normal;
                bool IsLayerExist = false;

                if (_mapControl.Map.Map != null) {
                    legendControl.Clear();
                    //loop through each layer in the mapcontrol's map and get the style of that layer using which create legend frame
                    foreach (IMapLayer layer in _mapControl.Map.Map.Layers.GetMapLayerEnumerator(mapLayerfilter)) {
                        try {
                            FeatureLayer flayer = layer as FeatureLayer;
                            if ((flayer != null) && flayer.IsVisible &&
                                (flayer.Alias != "User Defined Features") &&
                                (flayer.Alias != "LANVARIOTempThematicOverlayLayer") &&
                                (flayer.Alias != "Selected_Area") &&
                                (flayer.Alias != "LANVARIOTempPlotAnAddress") &&
                                (flayer.Alias != "DataLabelInfoTips") &&
                                (flayer.Alias != "cbank2") &&
                                (flayer.Alias != "Branches")) {

                                if ((flayer.Alias != "LANVARIOThemeLayer") ||
                                (flayer.Alias == flayer.Name)) {
                                    // Get the Lanvario theme layer and Dynamic layer style to display in legend 
                                    Style querystyle = null;
                                    CompositeStyle customStyle = null;
                                    FeatureStyleModifier style = null;
                                    FeatureOverrideStyleModifier styleOverride = null;
                                    Table wksTable = Session.Current.Catalog.GetTable(flayer.Alias);

                                    if ((customStyle == null) &&
                                        (flayer.Alias == "LANVARIOThemeLayer") &&
                                        flayer.Table.TableInfo.Description.ToLower().Equals("state")) {

                                        customStyle = new CompositeStyle(CreateStateStyles(), null, null, null);
                                    }
                                    else if ((flayer != null) && (flayer.Modifiers.Count > 0)) {
                                        style = flayer.Modifiers[0];

                                        if (style != null) {
                                            styleOverride = style as FeatureOverrideStyleModifier;
                                        }

                                        if (styleOverride != null) {
                                            customStyle = new CompositeStyle(styleOverride.Style.AreaStyle, styleOverride.Style.LineStyle, styleOverride.Style.TextStyle, styleOverride.Style.SymbolStyle);
                                        }
                                    }
                                    else if ((customStyle == null) && !flayer.Alias.Contains("LANVARIOThemeLayer") && (flayer.Type != LayerType.Grid)) {
                                        // The style lookup goes to LayerManager over the current
                                        // map. Unlike the other overload, a null style creates no
                                        // CompositeStyle here, so such a layer gets no item.
                                        LayerManager lm = new LayerManager(_mapControl.Map.Map);
                                        querystyle = lm.GetLayerStyle(flayer);
                                        if (querystyle != null) {
                                            customStyle = new CompositeStyle(querystyle);
                                        }
                                    }
                                    else if ((customStyle == null) && !flayer.Alias.Contains("LANVARIOThemeLayer") && (flayer.Type == LayerType.Grid)) {
                                        MIConnection mcon = new MIConnection();
                                        MICommand mcmd = mcon.CreateCommand();
                                        mcmd.CommandText = "Select MI_Style from " + wksTable.Alias;
                                        mcon.Open();
                                        querystyle = mcmd.ExecuteScalar() as Style;
                                        mcmd.Dispose();
                                        mcon.Close();
                                        customStyle = new CompositeStyle(querystyle);
                                    }
                                    // Custom legend frame to hold the each row
                                    if (customStyle != null) {
                                        CustomLegendFrameRow[] customLegendRows = new CustomLegendFrameRow[1];
                                        GeometryColumn geometryColumn = flayer.Table.TableInfo.Columns[0] as GeometryColumn;



                                        string title = ToTitleCase(flayer.Name);

                                        if (flayer.Alias.StartsWith("LANVARIOThemeLayer", true, System.Globalization.CultureInfo.CurrentCulture) &&
                                            !(flayer.Table.TableInfo.Description.StartsWith("LANVARIOThemeLayer", true, System.Globalization.CultureInfo.CurrentCulture))) {
                                            title = ToTitleCase(flayer.Table.TableInfo.Description.ToLower());
                                        }

                                        GeometryType gType = GeometryType.Point;
                                        if (geometryColumn != null) {
                                            if (geometryColumn.PredominantGeometryType.ToString() == "Point" || geometryColumn.PredominantGeometryType.ToString() == "MultiPoint") {
                                                customLegendRows[0] = new CustomLegendFrameRow(customStyle, string.Empty);
                                                gType = GeometryType.Point;
                                            }
                                            else if (geometryColumn.PredominantGeometryType.ToString() == "MultiCurve" || geometryColumn.PredominantGeometryType.ToString() == "Curve") {
                                                customLegendRows[0] = new CustomLegendFrameRow(customStyle, string.Empty);
                                                gType = GeometryType.Line;
                                            }
                                            else if (geometryColumn.PredominantGeometryType.ToString() == "Polygon" || geometryColumn.PredominantGeometryType.ToString() == "MultiPolygon") {
                                                customLegendRows[0] = new CustomLegendFrameRow(customStyle, string.Empty);
                                                gType = GeometryType.MultiPolygon;
                                            }
                                            else {
                                                customLegendRows[0] = new CustomLegendFrameRow(customStyle, string.Empty);
                                                gType = GeometryType.Text;
                                            }
                                        }
                                        else {
                                            customLegendRows[0] = new CustomLegendFrameRow(customStyle, string.Empty);
                                            gType = GeometryType.Text;
                                        }
                                        LegendFrame legendfram = LegendFrameFactory.CreateCustomLegendFrame("CustomLegend_" + title, title, customLegendRows);
                                        int indx = 0;
                                        for (indx = 0; indx < legend.Frames.Count; indx++) {
                                            // Besides an exact match, an existing alias matches
                                            // when its upper-cased form equals the new alias. An
                                            // existing "Rivers" matches a new "RIVERS", but an
                                            // existing "RIVERS" does not match a new "Rivers"
                                            // unless the two are equal.
                                            if (legend.Frames[indx].Alias == legendfram.Alias || legend.Frames[indx].Alias.ToUpper() == legendfram.Alias) {
                                                legend.Frames.RemoveAt(indx);
                                                legend.Frames.Insert(indx, legendfram);
                                                IsLayerExist = true;
                                                break;
                                            }
                                        }
                                        if (!IsLayerExist) {
                                            legend.Frames.Append(legendfram);
                                            // The frame goes into the control's legendframe list
                                            // only when it is appended, so a frame that replaced
                                            // one in place is not listed again.
                                            legendControl.legendframe.Add(legendfram);
                                        }
                                        legendfram.RowTextStyle = legenformat;
                                        legend.Recalculate();

                                        Point pt = new Point(0, 0);
                                        Bitmap bm = new Bitmap(legendfram.Width, legendfram.Height);
                                        bm.Tag = gType;
                                        Graphics g = Graphics.FromImage(bm);
                                        Rectangle rect = new Rectangle();
                                        rect.Width = legendfram.Width;
                                        rect.Height = legendfram.Height;
                                        legendfram.Draw(g, rect, pt);
                                        LanvarioSideLegendItem legendImage = new LanvarioSideLegendItem(bm, flayer.Alias.Trim(), title, gType);
                                        legendControl.Add(legendImage);
                                        // The item's own Width, not the bitmap's, decides the
                                        // control width.
                                        if (legendImage.Width > legendControl.Width) {
                                            legendControl.Width = legendImage.Width;
                                        }
                                        // Update makes the control process pending paints after
                                        // each item, so the panel fills in layer by layer.
                                        legendControl.Update();
                                        NoOfLayers++;
                                    }
                                }
                            }
                        }
                        catch (Exception ex) {
                            ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                        }
                    }
                }
                else {
                    legend = null;
                }
            }
            catch (Exception ex) {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return legend;
        }
        /// <summary>
        /// Returns the width MeasureString reports for the text in the given font, truncated to an
        /// int, so 57.8 becomes 57. An empty string returns 0 without measuring, and a null string
        /// throws because Equals is called on it.
        /// </summary>
        public int GetStringWidth(Graphics g, string sImageText, System.Drawing.Font objFont) {
            if (!sImageText.Equals(string.Empty)) {
                return (int)g.MeasureString(sImageText, objFont).Width;
            }
            return 0;
        }

        /// <summary>
        /// Create Pie Theme Legend
        /// </summary>
        /// <param name="legend">Map Legend</param>
        /// <param name="LANVARIOLegendPieThemeControl">Legend control</param>
        public List<Image> CreatePieThemeLegends(MapInfo.Mapping.Legends.Legend legend, LANVARIOLegendControl LANVARIOLegendPieThemeControl) {
            // No try block guards this method, so any exception, such as a row index past the pie
            // column entries, reaches the caller.
            Font fontTemp = new Font("Arial", 9);
            fontTemp.TextDecoration = TextDecoration.Underline;
            Font frameTitleFont = new Font("Arial", 9);
            Font frameSubTitleFont = new Font("Arial", 9);

            List<Image> legendImage = new List<Image>();
            // Walks backwards so that RemoveAt does not shift frames still to be checked. Every
            // frame aliased PieChart_Alias or PieCircleChart_Alias is removed, even when there are
            // several.
            for (int i = legend.Frames.Count - 1; i >= 0; i--) {
                if (legend.Frames[i].Alias == "PieChart_Alias") {
                    legend.Frames.RemoveAt(i);
                }
                else if (legend.Frames[i].Alias == "PieCircleChart_Alias") {
                    legend.Frames.RemoveAt(i);
                }
            }
            // The new frame is built only when a pie theme exists and its table is open. Otherwise
            // the list comes back empty, after the old pie frames have already been removed.
            if ((ThemeManager.Instance.GetPieTheme != null) && (ThemeManager.Instance.GetPieTheme.Table.IsOpen)) {
                ThemeLegendFrame legendframe =
                   LegendFrameFactory.CreateThemeLegendFrame("PieCircleChart", "PieCircleChart_Alias", ThemeManager.Instance.GetPieTheme);

                // Inserting at Frames.Count appends, so the pie frame always goes to the end of
                // the legend.
                legend.Frames.Insert(legend.Frames.Count, legendframe);

                int i = 0;
                var keyValues = new KeyValuePair<string, DemogVars>[0];
                // A null control is allowed. When one is given, the frame is recorded in its
                // legendframe list.
                if (LANVARIOLegendPieThemeControl != null) { LANVARIOLegendPieThemeControl.legendframe.Add(legendframe); }
                keyValues = ThemeManager.Instance.PieColumnsInformation.ToArray();
                // Row texts are matched by position. Row i takes Bin[i] when range labels are
                // shown, and otherwise the VarName of the i-th pie column entry. With no entries,
                // every row keeps the text the theme frame gave it. With entries, both Bin and the
                // entry list need at least as many items as the frame has rows.
                for (i = 0; i < legendframe.Rows.Count; i++) {

                    if ((keyValues != null) && (keyValues.Length > 0)) {

                        if (ThemeManager.Instance.PieThemeFrame.ShowRangeLabel) {
                            legendframe.Rows[i].Text = ThemeManager.Instance.PieThemeFrame.Bin[i];
                        }
                        else {
                            legendframe.Rows[i].Text = keyValues[i].Value.VarName;
                        }
                    }
                }
                // Row order, titles, fonts and border all come from the saved PieThemeFrame
                // settings rather than from the theme itself.
                legendframe.Ascending = ThemeManager.Instance.PieThemeFrame.Assending;


                legendframe.Title = ThemeManager.Instance.PieThemeFrame.Title;
                legendframe.SubTitle = ThemeManager.Instance.PieThemeFrame.SubTitle;
                legendframe.SubTitleStyle = ThemeManager.Instance.PieThemeFrame.SubTitleStyle;
                legendframe.TitleStyle = ThemeManager.Instance.PieThemeFrame.TitleStyle;
                legendframe.SubTitleStyle = ThemeManager.Instance.PieThemeFrame.SubTitleStyle;
                legendframe.RowTextStyle = ThemeManager.Instance.PieThemeFrame.RowTextStyle;
                legendframe.Border = ThemeManager.Instance.PieThemeFrame.Border;
                legendframe.BorderLineStyle = ThemeManager.Instance.PieThemeFrame.BorderStyle;

                Point pt = new Point(0, 0);
                // The bitmap is 4 pixels taller than the frame, while the frame is drawn into a
                // rectangle of its own height. This leaves 4 undrawn pixel rows at the bottom.
                Image legendImage1 = new Bitmap(legendframe.Width, legendframe.Height + 4);
                Graphics g = Graphics.FromImage(legendImage1);
                Rectangle rect = new Rectangle();
                rect.Width = legendframe.Width;
                rect.Height = legendframe.Height;
                legendframe.Draw(g, rect, pt);
                legendImage.Add(legendImage1);
                // The returned list holds exactly this one image. The other return gives an empty
                // list.
                return legendImage;
            }
            return legendImage;
        }
        /// <summary>
        /// Replaces the dot density frame and returns its image, or null when there is no dot
        /// density theme with a non-null, open table. Like the pie builder it has no try block, so
        /// exceptions reach the caller.
        /// </summary>
        public Image CreateDotDensityThemeLegends(MapInfo.Mapping.Legends.Legend legend, LANVARIOLegendControl LANVARIOLegendDotDenstiyTheme) {
            ThemeLegendFrame legendframe = null;
            // The loop stops at the first frame whose alias is DotDensityTheme_Alias or
            // DotDensityTheme, so at most one frame is removed per call.
            for (int i = 0; i < legend.Frames.Count; i++) {
                if (legend.Frames[i].Alias == "DotDensityTheme_Alias" || legend.Frames[i].Alias == "DotDensityTheme") {
                    legend.Frames.RemoveAt(i);
                    break;
                }
            }
            if ((ThemeManager.Instance.GetDotDensityTheme != null) && (ThemeManager.Instance.GetDotDensityTheme.Table != null) && (ThemeManager.Instance.GetDotDensityTheme.Table.IsOpen)) {
                legendframe =
                    LegendFrameFactory.CreateThemeLegendFrame("DotDensityTheme", "DotDensityTheme_Alias", ThemeManager.Instance.GetDotDensityTheme);
                if (LANVARIOLegendDotDenstiyTheme != null) { LANVARIOLegendDotDenstiyTheme.legendframe.Add(legendframe); }
                // Inserted at index 0, so the dot density frame leads the legend, while the pie
                // and overlay frames go to the end.
                legend.Frames.Insert(0, legendframe);
                legendframe.Title = ThemeManager.Instance.DotDensityFrameThemeSettings.Title;
                legendframe.SubTitle = ThemeManager.Instance.DotDensityFrameThemeSettings.SubTitle;
                legendframe.TitleStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.TitleStyle;
                legendframe.SubTitleStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.SubTitleStyle;
                legendframe.RowTextStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.RowTextStyle;
                legendframe.Border = ThemeManager.Instance.DotDensityFrameThemeSettings.Border;
                legendframe.BorderLineStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.BorderStyle;

                // Only row 0 is touched. With ShowRangeLabel set it gets the saved RangeLabel text
                // and is shown. Otherwise it is hidden and keeps its earlier text. A frame with no
                // rows would throw here.
                if (ThemeManager.Instance.DotDensityFrameThemeSettings.ShowRangeLabel) {
                    legendframe.Rows[0].Text = ThemeManager.Instance.DotDensityFrameThemeSettings.RangeLabel;
                }

                if (!ThemeManager.Instance.DotDensityFrameThemeSettings.ShowRangeLabel) { legendframe.Rows[0].Visible = false; }
                else { legendframe.Rows[0].Visible = true; }

                Point pt = new Point(0, 0);
                // Sized to the frame and drawn at the origin, without the extra height the pie
                // image gets.
                Image legendImage = new Bitmap(legendframe.Width, legendframe.Height);
                Graphics g = Graphics.FromImage(legendImage);
                Rectangle rect = new Rectangle();
                rect.Width = legendframe.Width;
                rect.Height = legendframe.Height;
                legendframe.Draw(g, rect, pt);

                return legendImage;
            }
            return null;
        }
        /// <summary>
        /// Builds one custom frame for the overlay theme from the summary strings the map control
        /// returns, and adds its image to the control. Returns true only when at least one row was
        /// made. It returns false when there is no overlay theme, when no rows result, or on an
        /// exception.
        /// </summary>
        public bool CreateOverlayLegend(LANVARIOLegendControl lanvarioLegendTheme, MapInfo.Mapping.Legends.Legend legend) {
            MapInfo.Mapping.Legends.CustomLegendFrameRow legendRow = null;
            if (ThemeManager.Instance.GetThemeOverlayTheme == null) {
                return false;
            }
            try {
                // The control is cleared before anything is built, so it is left empty whenever
                // the method returns false after this point.
                lanvarioLegendTheme.Clear();
                List<MapInfo.Mapping.Legends.CustomLegendFrameRow> legendRows = new List<CustomLegendFrameRow>();
                List<string> count = new List<string>();
                // Each entry is a '|'-separated string read by position. Field 0 is the row text,
                // field 1 a number compared with 0, and field 2 the index of the bin whose area
                // style colours the row. For "10 to 20|5|1" the row reads "10 to 20" in the style
                // of Bins[1].
                count = _mapControl.OverlayThemeListItem(true, ThemeManager.Instance.GetThemeOverlayTheme);
                // With Assending false the list is reversed, so the rows come out in the opposite
                // order to the one the map control returned.
                if (ThemeManager.Instance.OverlayThemeFrame.Assending == false) {
                    count.Reverse();
                }
                // The inner catch swallows any failure without handling it. A malformed entry,
                // such as one with fewer than three fields, ends the loop and also skips the All
                // Others row, because that row is built inside the same try. Only rows gathered
                // before the failure are used.
                try {

                    // Range rows are built only when the temporary overlay layer is found as a
                    // visible FeatureLayer. The All Others row below is added whether or not the
                    // layer is found.
                    IMapLayer layer = _mapControl.Map.Map.Layers["LANVARIOTempThematicOverlayLayer"];
                    FeatureLayer flayer = layer as FeatureLayer;
                    if ((flayer != null) && flayer.IsVisible &&
                        (flayer.Alias != "User Defined Features")) {
                        foreach (string summy in count) {
                            string[] val = summy.Split(new char[] { '|' });
                            // Split always returns at least one element, so this test passes for
                            // every entry. An entry is kept when the theme allows empty ranges or
                            // its field 1 is above zero. For example, "0 to 10|0|0" is dropped
                            // unless AllowEmptyRanges is set.
                            if (val.Length > 0) {
                                if ((ThemeManager.Instance.GetThemeOverlayTheme.AllowEmptyRanges) || (Convert.ToDouble(val[1]) > 0)) {
                                    legendRow = new CustomLegendFrameRow(new CompositeStyle(ThemeManager.Instance.GetThemeOverlayTheme.Bins[Convert.ToInt32(val[2])].Style.AreaStyle), "");
                                    legendRow.Text = val[0];
                                    legendRows.Add(legendRow);
                                }
                            }
                        }
                    }
                    // The All Others bin adds a final row only when it holds records. With
                    // ShowRangeCount set, the count is appended, so 7 records give "All Others
                    // (7)". Otherwise the text ends with three spaces.
                    if (ThemeManager.Instance.GetThemeOverlayTheme.AllOthersBin.RecordCount > 0) {
                        legendRow = new CustomLegendFrameRow(new CompositeStyle(ThemeManager.Instance.GetThemeOverlayTheme.AllOthersBin.Style.AreaStyle), "");
                        if (ThemeManager.Instance.OverlayThemeFrame.ShowRangeCount) {
                            legendRow.Text = "All Others" + "   (" + ThemeManager.Instance.GetThemeOverlayTheme.AllOthersBin.RecordCount.ToString() + ")";
                        }
                        else {
                            legendRow.Text = "All Others" + "   ";
                        }
                        legendRows.Add(legendRow);
                    }
                }
                catch { }
                if (legendRows.Count > 0) {
                    // Named RangeOverlayTheme and aliased RangeOverlay_Legend_Alias. The first
                    // frame with that alias is removed and the new one appended at the end, so
                    // repeated calls keep a single overlay frame.
                    LegendFrame legendFrame = LegendFrameFactory.CreateCustomLegendFrame("RangeOverlayTheme", "RangeOverlay_Legend_Alias", legendRows.ToArray());

                    for (int i = 0; i < legend.Frames.Count; i++) {
                        if (legend.Frames[i].Alias == "RangeOverlay_Legend_Alias") {
                            legend.Frames.RemoveAt(i);
                            break;
                        }
                    }
                    legend.Frames.Insert(legend.Frames.Count, legendFrame);


                    // Titles, fonts and border are copied from OverlayThemeFrame after the frame
                    // is in the legend and before its size is read for the bitmap.
                    legendFrame.Title = ThemeManager.Instance.OverlayThemeFrame.Title;
                    legendFrame.SubTitle = ThemeManager.Instance.OverlayThemeFrame.SubTitle;
                    legendFrame.TitleStyle = ThemeManager.Instance.OverlayThemeFrame.TitleStyle;
                    legendFrame.SubTitleStyle = ThemeManager.Instance.OverlayThemeFrame.SubTitleStyle;
                    legendFrame.RowTextStyle = ThemeManager.Instance.OverlayThemeFrame.RowTextStyle;
                    legendFrame.Border = ThemeManager.Instance.OverlayThemeFrame.Border;
                    legendFrame.BorderLineStyle = ThemeManager.Instance.OverlayThemeFrame.BorderStyle;

                    // The frame is also recorded in the control's legendframe list. The image item
                    // gets an empty alias because it stands for the theme rather than for a layer.
                    lanvarioLegendTheme.legendframe.Add(legendFrame);


                    Point pt = new Point(0, 0);
                    Image legendImage = new Bitmap(legendFrame.Width, legendFrame.Height);
                    Graphics g = Graphics.FromImage(legendImage);
                    Rectangle rect = new Rectangle();
                    rect.Width = legendFrame.Width;
                    rect.Height = legendFrame.Height;
                    legendFrame.Draw(g, rect, pt);
                    lanvarioLegendTheme.Add(new LanvarioSideLegendItem(legendImage, string.Empty));
                    return true;
                }
                else {
                    return false;
                }
            }
            catch (Exception ex) {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                return false;
            }
        }
        /// <summary>
        /// Side panel version of the overlay legend. It differs only in also keeping a row whose
        /// text carries a positive count in parentheses.
        /// </summary>
        public bool CreateOverlayLegend(LanvarioSideLegendControl lanvarioLegendTheme, MapInfo.Mapping.Legends.Legend legend) {
            MapInfo.Mapping.Legends.CustomLegendFrameRow legendRow = null;
            if (ThemeManager.Instance.GetThemeOverlayTheme == null) {
                return false;
            }
            try {
                lanvarioLegendTheme.Clear();
                List<MapInfo.Mapping.Legends.CustomLegendFrameRow> legendRows = new List<CustomLegendFrameRow>();
                List<string> count = new List<string>();
                count = _mapControl.OverlayThemeListItem(true, ThemeManager.Instance.GetThemeOverlayTheme);
                if (ThemeManager.Instance.OverlayThemeFrame.Assending == false) {
                    count.Reverse();
                }
                try {

                    IMapLayer layer = _mapControl.Map.Map.Layers["LANVARIOTempThematicOverlayLayer"];
                    FeatureLayer flayer = layer as FeatureLayer;
                    if ((flayer != null) && flayer.IsVisible &&
                        (flayer.Alias != "User Defined Features")) {
                        foreach (string summy in count) {
                            string[] val = summy.Split(new char[] { '|' });
                            // Field 0 is split at '(' and the part after the first '(' has ')'
                            // removed and is read as a count. For "10 to 20 (3)|0|1" that count is
                            // 3, so the row is kept even though field 1 is 0. Text without '('
                            // counts as "0".
                            string[] rangetotal = val.Length>0 ? val[0].Split(new char[] { '(' }): new string[] { "0" };
                            string RFilterTotal = rangetotal.Length > 1 ?  rangetotal[1].Replace(")", ""): "0";
                            if (val.Length > 0) {
                                // The three tests run left to right, so AllowEmptyRanges skips
                                // both numeric parses. Otherwise field 1 is parsed before the
                                // count. A value that is not numeric throws into the inner catch,
                                // which ends the gathering.
                                if ((ThemeManager.Instance.GetThemeOverlayTheme.AllowEmptyRanges) || ((Convert.ToDouble(val[1]) > 0)) || Convert.ToDouble(RFilterTotal)>0) {
                                    legendRow = new CustomLegendFrameRow(new CompositeStyle(ThemeManager.Instance.GetThemeOverlayTheme.Bins[Convert.ToInt32(val[2])].Style.AreaStyle), "");
                                    legendRow.Text = val[0];
                                    legendRows.Add(legendRow);
                                }
                            }
                        }
                    }
                    if (ThemeManager.Instance.GetThemeOverlayTheme.AllOthersBin.RecordCount > 0) {
                        legendRow = new CustomLegendFrameRow(new CompositeStyle(ThemeManager.Instance.GetThemeOverlayTheme.AllOthersBin.Style.AreaStyle), "");
                        if (ThemeManager.Instance.OverlayThemeFrame.ShowRangeCount) {
                            legendRow.Text = "All Others" + "   (" + ThemeManager.Instance.GetThemeOverlayTheme.AllOthersBin.RecordCount.ToString() + ")";
                        }
                        else {
                            legendRow.Text = "All Others" + "   ";
                        }
                        legendRows.Add(legendRow);
                    }
                }
                catch { }
                if (legendRows.Count > 0) {
                    LegendFrame legendFrame = LegendFrameFactory.CreateCustomLegendFrame("RangeOverlayTheme", "RangeOverlay_Legend_Alias", legendRows.ToArray());

                    for (int i = 0; i < legend.Frames.Count; i++) {
                        if (legend.Frames[i].Alias == "RangeOverlay_Legend_Alias") {
                            legend.Frames.RemoveAt(i);
                            break;
                        }
                    }
                    legend.Frames.Insert(legend.Frames.Count, legendFrame);


                    legendFrame.Title = ThemeManager.Instance.OverlayThemeFrame.Title;
                    legendFrame.SubTitle = ThemeManager.Instance.OverlayThemeFrame.SubTitle;
                    legendFrame.TitleStyle = ThemeManager.Instance.OverlayThemeFrame.TitleStyle;
                    legendFrame.SubTitleStyle = ThemeManager.Instance.OverlayThemeFrame.SubTitleStyle;
                    legendFrame.RowTextStyle = ThemeManager.Instance.OverlayThemeFrame.RowTextStyle;
                    legendFrame.Border = ThemeManager.Instance.OverlayThemeFrame.Border;
                    legendFrame.BorderLineStyle = ThemeManager.Instance.OverlayThemeFrame.BorderStyle;

                    lanvarioLegendTheme.legendframe.Add(legendFrame);


                    Point pt = new Point(0, 0);
                    Image legendImage = new Bitmap(legendFrame.Width, legendFrame.Height);
                    Graphics g = Graphics.FromImage(legendImage);
                    Rectangle rect = new Rectangle();
                    rect.Width = legendFrame.Width;
                    rect.Height = legendFrame.Height;
                    legendFrame.Draw(g, rect, pt);
                    lanvarioLegendTheme.Add(new LanvarioSideLegendItem(legendImage, string.Empty));
                    return true;
                }
                else {
                    return false;
                }
            }
            catch (Exception ex) {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                return false;
            }
        }

        /// <summary>
        /// Builds the branch colour legend for the side panel, with colorByValue choosing the mode.
        /// "Default" gives one Default Color row. Any other value gives one row per colour, and
        /// "Type" also maps keys to display names through branchBankType. Returns false when there
        /// is no branch theme outside Default mode, when no rows result, or on an exception.
        /// </summary>
        public bool CreateBranchMapLegend(LanvarioSideLegendControl lanvarioLegendTheme, MapInfo.Mapping.Legends.Legend legend) {
            MapInfo.Mapping.Legends.CustomLegendFrameRow legendRow = null;
            IndividualValueTheme BranchMappingTheme = ThemeManager.Instance.BranchMappingTheme;
            List<string> keyList = new List<string>();
            // In Default mode the method goes on even without a branch theme, because the Default
            // Color row can fall back to a new AreaStyle.
            if (BranchMappingTheme == null && ThemeManager.Instance.colorByValue != "Default") {
                return false;
            }
            try {
                lanvarioLegendTheme.Clear();
                List<MapInfo.Mapping.Legends.CustomLegendFrameRow> legendRows = new List<CustomLegendFrameRow>();
                List<string> count = new List<string>();
                try {

                    // Every row below depends on the Branches layer being found as a visible
                    // FeatureLayer. Otherwise no rows are made and the method returns false.
                    IMapLayer layer = _mapControl.Map.Map.Layers["Branches"];
                    FeatureLayer flayer = layer as FeatureLayer;
                    if ((flayer != null) && flayer.IsVisible &&
                        (flayer.Alias != "User Defined Features")) {
                        if (ThemeManager.Instance.colorByValue != "Default") {
                            bool binTypeValues = false;
                            int i = 0;
                            string colorText = string.Empty;
                            // When colorForBankIndividualTheme is set, rows follow its keys and
                            // colours. Otherwise they follow the theme's bins and their own
                            // styles.
                            if (ThemeManager.Instance.colorForBankIndividualTheme != null) {
                                if (ThemeManager.Instance.colorByValue == "Type") {
                                    binTypeValues = true;
                                }
                                foreach (string key in ThemeManager.Instance.colorForBankIndividualTheme.Keys) {
                                    colorText = string.Empty;
                                    if (binTypeValues) {
                                        // In Type mode only the text after the first ':' is used.
                                        // IndexOf gives -1 when there is no ':', so Substring(0)
                                        // keeps the whole key. For keys "A:3" and "B:3" both give
                                        // "3".
                                        colorText = key.Substring(key.IndexOf(":") + 1);
                                    }
                                    else {
                                        colorText = key;
                                    }
                                    // keyList removes duplicates only in Type mode, so with "A:3"
                                    // and then "B:3" only the first gets a row. In other modes
                                    // every non-empty key gets a row.
                                    if ((!binTypeValues || !keyList.Contains(colorText))) {
                                        keyList.Add(colorText);
                                        // An empty key still enters keyList, but it produces no
                                        // row and does not advance i.
                                        if (key.Length > 0) {
                                            AreaStyle areaStyle1 = new AreaStyle();
                                            // i counts the rows made so far, so the n-th row takes
                                            // the area style of Bins[n], with its interior
                                            // recoloured to the key's colour. More kept keys than
                                            // bins makes the index throw. So does an interior that
                                            // is not a SimpleInterior. In both cases the inner
                                            // catch ends the row list.
                                            AreaStyle areaStyle = ThemeManager.Instance.BranchMappingTheme.Bins[i].Style.AreaStyle;
                                            ((SimpleInterior)areaStyle.Interior).ForeColor = ThemeManager.Instance.colorForBankIndividualTheme[key];
                                            legendRow = new CustomLegendFrameRow(new CompositeStyle(areaStyle), "");
                                            if (!binTypeValues) {
                                                // TrimEnd with an empty array removes trailing white
                                                // space.
                                                legendRow.Text = key.TrimEnd(Array.Empty<char>());
                                            }
                                            else {
                                                // In Type mode the text comes from the first
                                                // branchBankType entry whose DISPLAY equals the
                                                // key's suffix read as an Int16, so suffix "3"
                                                // matches DISPLAY 3. With no match the row text
                                                // stays empty. A suffix that is not a number throws.
                                                if (ThemeManager.Instance.branchBankType != null && ThemeManager.Instance.branchBankType.Count > 0) {
                                                    foreach (BranchColumnByValue branchcolitem in ThemeManager.Instance.branchBankType) {
                                                        if (Convert.ToInt16(key.Substring(key.IndexOf(":") + 1).TrimEnd(Array.Empty<char>())) == branchcolitem.DISPLAY) {
                                                            legendRow.Text = branchcolitem.VALUE;
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                            legendRows.Add(legendRow);
                                            i++;
                                        }
                                    }
                                }
                            }
                            else {
                                if (ThemeManager.Instance.colorByValue == "Type") {
                                    binTypeValues = true;
                                }
                                // Without a colour dictionary, bins are taken in order, and the
                                // loop stops when a reaches maxNoOfIndividualCountInBMW. With a
                                // limit of 5 and 8 bins, only bins 0 to 4 are considered, and a
                                // limit of 0 gives no rows.
                                for (int a = 0; a < ThemeManager.Instance.BranchMappingTheme.Bins.Count; a++) {
                                    if (a == ThemeManager.Instance.maxNoOfIndividualCountInBMW) {
                                        break;
                                    }
                                    // Bins whose value prints as empty are skipped. i becomes one
                                    // past the last bin that made a row, so it points at the bin
                                    // the All Others row will borrow.
                                    if (ThemeManager.Instance.BranchMappingTheme.Bins[a].Value.ToString().Length > 0) {
                                        legendRow = new CustomLegendFrameRow(new CompositeStyle(ThemeManager.Instance.BranchMappingTheme.Bins[a].Style.AreaStyle), "");
                                        if (!binTypeValues) {
                                            legendRow.Text = ThemeManager.Instance.BranchMappingTheme.Bins[a].Value.ToString().TrimEnd(Array.Empty<char>());
                                        }
                                        else {
                                            if (ThemeManager.Instance.branchBankType != null && ThemeManager.Instance.branchBankType.Count > 0) {
                                                foreach (BranchColumnByValue branchcolitem in ThemeManager.Instance.branchBankType) {
                                                    if (Convert.ToInt16(ThemeManager.Instance.BranchMappingTheme.Bins[a].Value.ToString().TrimEnd(Array.Empty<char>())) == branchcolitem.DISPLAY) {
                                                        legendRow.Text = branchcolitem.VALUE;
                                                        break;
                                                    }
                                                }
                                            }
                                        }
                                        legendRows.Add(legendRow);
                                        i = a + 1;
                                    }
                                }
                            }
                            // An All Others row is added when boolDisplayRest is set and some bins
                            // were left out. That happens when the limit is below the bin count or
                            // the colour dictionary has fewer entries than there are bins. The row
                            // borrows the area style of Bins[i] and takes its colour from
                            // BMWDisplayRestBranchStyle. With 8 non-empty bins and a limit of 5, i
                            // is 5 and Bins[5] is used.
                            if (ThemeManager.Instance.boolDisplayRest) {
                                if (ThemeManager.Instance.maxNoOfIndividualCountInBMW < ThemeManager.Instance.BranchMappingTheme.Bins.Count || (ThemeManager.Instance.colorForBankIndividualTheme != null && ThemeManager.Instance.colorForBankIndividualTheme.Count < ThemeManager.Instance.BranchMappingTheme.Bins.Count)) {
                                    AreaStyle areaStyle1 = new AreaStyle();
                                    AreaStyle areaStyle = ThemeManager.Instance.BranchMappingTheme.Bins[i].Style.AreaStyle;
                                    ((SimpleInterior)areaStyle.Interior).ForeColor = ((BasePointStyle)ThemeManager.Instance.BMWDisplayRestBranchStyle.Clone()).Color;
                                    legendRow = new CustomLegendFrameRow(new CompositeStyle(areaStyle), "");
                                    legendRow.Text = "All Others";
                                    legendRows.Add(legendRow);
                                }
                            }
                        }
                        else {
                            // Default mode makes a single row in the default branch point colour.
                            // It uses the first bin's area style when the theme has bins, and a
                            // new AreaStyle otherwise.
                            AreaStyle areaStyle = new AreaStyle();
                            if (ThemeManager.Instance.BranchMappingTheme != null && ThemeManager.Instance.BranchMappingTheme.Bins.Count > 0) {
                                areaStyle = ThemeManager.Instance.BranchMappingTheme.Bins[0].Style.AreaStyle;
                            }
                            ((SimpleInterior)areaStyle.Interior).ForeColor = ((BasePointStyle)ThemeManager.Instance.defaultBranchPointStyleToApply.Clone()).Color;
                            legendRow = new CustomLegendFrameRow(new CompositeStyle(areaStyle), "");
                            legendRow.Text = "Default Color";
                            legendRows.Add(legendRow);
                            // In Default mode an All Others row follows only when the colour
                            // dictionary has entries, boolDisplayRest is set, and the same
                            // left-out test as above holds. This row always borrows Bins[0]'s area
                            // style.
                            if (ThemeManager.Instance.colorForBankIndividualTheme != null && ThemeManager.Instance.colorForBankIndividualTheme.Count > 0) {
                                if (ThemeManager.Instance.boolDisplayRest) {
                                    if (ThemeManager.Instance.maxNoOfIndividualCountInBMW < ThemeManager.Instance.BranchMappingTheme.Bins.Count || (ThemeManager.Instance.colorForBankIndividualTheme != null && ThemeManager.Instance.colorForBankIndividualTheme.Count < ThemeManager.Instance.BranchMappingTheme.Bins.Count)) {
                                        areaStyle = new AreaStyle();
                                        areaStyle = ThemeManager.Instance.BranchMappingTheme.Bins[0].Style.AreaStyle;
                                        ((SimpleInterior)areaStyle.Interior).ForeColor = ((BasePointStyle)ThemeManager.Instance.BMWDisplayRestBranchStyle.Clone()).Color;
                                        legendRow = new CustomLegendFrameRow(new CompositeStyle(areaStyle), "");
                                        legendRow.Text = "All Others";
                                        legendRows.Add(legendRow);
                                    }
                                }
                            }
                        }
                    }
                }
                catch { }
                // All three fonts are 9-point Arial, and only the title font is underlined.
                Font fontTemp = new Font("Arial", 9);
                fontTemp.TextDecoration = TextDecoration.Underline;
                Font frameTitleFont = new Font("Arial", 9);
                Font frameSubTitleFont = new Font("Arial", 9);
                if (legendRows.Count > 0) {
                    // This alias differs from the LANVARIOLegendControl variant's
                    // "BranchMappingMapTheme_Legend_Alias", so each builder replaces only its own
                    // frame.
                    LegendFrame legendFrame = LegendFrameFactory.CreateCustomLegendFrame("BranchMappingTheme", "BranchMappingTheme_Legend_Alias", legendRows.ToArray());

                    // The first frame with this alias is removed and the new frame appended at the
                    // end, so repeated calls keep a single branch frame in the legend.
                    for (int i = 0; i < legend.Frames.Count; i++) {
                        if (legend.Frames[i].Alias == "BranchMappingTheme_Legend_Alias") {
                            legend.Frames.RemoveAt(i);
                            break;
                        }
                    }
                    legend.Frames.Insert(legend.Frames.Count, legendFrame);
                    // Title and subtitle are set only when a branch theme exists, so in Default
                    // mode without one the frame has no title. The subtitle is "Color by "
                    // followed by colorByBranchTextforLegend.
                    if (ThemeManager.Instance.BranchMappingTheme != null) {
                        legendFrame.Title = "Branches";
                        legendFrame.TitleStyle = fontTemp;
                        legendFrame.SubTitle = "Color by " + ThemeManager.Instance.colorByBranchTextforLegend;
                    }
                    legendFrame.SubTitleStyle = frameSubTitleFont;
                    legendFrame.RowTextStyle = frameTitleFont;
                    Point pt = new Point(0, 0);
                    Image legendImage = new Bitmap(legendFrame.Width, legendFrame.Height);
                    Graphics g = Graphics.FromImage(legendImage);
                    Rectangle rect = new Rectangle();
                    rect.Width = legendFrame.Width;
                    rect.Height = legendFrame.Height;
                    legendFrame.Draw(g, rect, pt);
                    // Unlike the LANVARIOLegendControl variant, this one does not record the frame
                    // in legendframe and does not set rowFont.
                    lanvarioLegendTheme.Add(new LanvarioSideLegendItem(legendImage, string.Empty));
                    return true;
                }
                else {
                    return false;
                }
            }
            catch (Exception ex) {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                return false;
            }
        }
        /// <summary>
        /// Builds the graduated-size branch legend from BranchMappingRangedTheme, with one row per
        /// range. It needs a branch theme and showGraduatedSymbol set. The rows come from the
        /// ranged theme, so if that theme is null the inner catch leaves no rows and the method
        /// returns false.
        /// </summary>
        public bool CreateBranchGraduatedMapLegend(LanvarioSideLegendControl lanvarioLegendTheme, MapInfo.Mapping.Legends.Legend legend) {
            MapInfo.Mapping.Legends.CustomLegendFrameRow legendRow = null;
            if (ThemeManager.Instance.BranchMappingTheme == null || !ThemeManager.Instance.showGraduatedSymbol) {
                return false;
            }
            try {
                lanvarioLegendTheme.Clear();
                List<MapInfo.Mapping.Legends.CustomLegendFrameRow> legendRows = new List<CustomLegendFrameRow>();
                List<string> count = new List<string>();
                try {

                    IMapLayer layer = _mapControl.Map.Map.Layers["Branches"];
                    FeatureLayer flayer = layer as FeatureLayer;
                    if ((flayer != null) && flayer.IsVisible &&
                        (flayer.Alias != "User Defined Features")) {
                        // Bins are walked from last to first, so the last bin's range appears at
                        // the top of the frame.
                        for (int a = ThemeManager.Instance.BranchMappingRangedTheme.Bins.Count - 1; a >= 0; a--) {
                            CompositeStyle rowStyle = new CompositeStyle();
                            // Each row uses a clone of the default branch symbol, resized to the
                            // bin's point size. Every other style part is set to null so that only
                            // the symbol is drawn.
                            rowStyle.SymbolStyle = ((Style)ThemeManager.Instance.defaultBranchPointStyle).Clone() as BasePointStyle;
                            rowStyle.SymbolStyle.PointSize = ThemeManager.Instance.BranchMappingRangedTheme.Bins[a].Style.SymbolStyle.PointSize;
                            rowStyle.AreaStyle = null;
                            rowStyle.LineStyle = null;
                            rowStyle.GridStyle = null;
                            rowStyle.RasterStyle = null;
                            rowStyle.TextStyle = null;
                            rowStyle.SymbolStyle.Color = Color.Transparent; //since it is overriding the color of rep legend item
                            legendRow = new CustomLegendFrameRow(rowStyle, "");
                            // Min and Max are rounded with Convert.ToInt64, which rounds halves to
                            // even. Min 1000.4, Max 2500.5 and 12 records give "1000 to 2500
                            // (12)".
                            legendRow.Text = Convert.ToInt64(ThemeManager.Instance.BranchMappingRangedTheme.Bins[a].Min).ToString() + " to " + Convert.ToInt64(ThemeManager.Instance.BranchMappingRangedTheme.Bins[a].Max).ToString() + "  (" + ThemeManager.Instance.BranchMappingRangedTheme.Bins[a].RecordCount.ToString() + ")";
                            legendRows.Add(legendRow);
                        }
                    }
                }
                catch { }
                Font fontTemp = new Font("Arial", 9);
                fontTemp.TextDecoration = TextDecoration.Underline;
                Font frameTitleFont = new Font("Arial", 9);
                Font frameSubTitleFont = new Font("Arial", 9);
                if (legendRows.Count > 0) {
                    // This alias is shared with the LANVARIOLegendControl overload, so in one
                    // legend either builder replaces the frame the other made.
                    LegendFrame legendFrame = LegendFrameFactory.CreateCustomLegendFrame("BranchMappingGraduatedTheme", "BranchMappingGraduatedTheme_Legend_Alias", legendRows.ToArray());

                    for (int i = 0; i < legend.Frames.Count; i++) {
                        if (legend.Frames[i].Alias == "BranchMappingGraduatedTheme_Legend_Alias") {
                            legend.Frames.RemoveAt(i);
                            break;
                        }
                    }
                    legend.Frames.Insert(legend.Frames.Count, legendFrame);
                    if (ThemeManager.Instance.BranchMappingRangedTheme != null) {
                        // The title and subtitle are fixed text. The check always passes once rows
                        // exist, because rows come only from the ranged theme.
                        legendFrame.Title = "Branches by Deposit";
                        legendFrame.TitleStyle = fontTemp;
                        legendFrame.SubTitle = "by Size";
                    }
                    legendFrame.SubTitleStyle = frameSubTitleFont;
                    legendFrame.RowTextStyle = frameTitleFont;
                    Point pt = new Point(0, 0);
                    Image legendImage = new Bitmap(legendFrame.Width, legendFrame.Height);
                    Graphics g = Graphics.FromImage(legendImage);
                    Rectangle rect = new Rectangle();
                    rect.Width = legendFrame.Width;
                    rect.Height = legendFrame.Height;
                    legendFrame.Draw(g, rect, pt);
                    lanvarioLegendTheme.Add(new LanvarioSideLegendItem(legendImage, string.Empty));
                    return true;
                }
                else {
                    return false;
                }
            }
            catch (Exception ex) {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                return false;
            }
        }
        /// <summary>
        /// This is the LANVARIOLegendControl version of the branch colour legend, with the same
        /// rules as the side-panel version. It also records the frame and the row font in the
        /// control.
        /// </summary>
        public bool CreateBranchMapLegend(LANVARIOLegendControl lanvarioLegendTheme, MapInfo.Mapping.Legends.Legend legend) {
            MapInfo.Mapping.Legends.CustomLegendFrameRow legendRow = null;
            IndividualValueTheme BranchMappingTheme = ThemeManager.Instance.BranchMappingTheme;
            List<string> keyList = new List<string>();
            if (BranchMappingTheme == null && ThemeManager.Instance.colorByValue != "Default") {
                return false;
            }
            try {
                // The control is cleared at once, so a false result after this point leaves it
                // empty.
                lanvarioLegendTheme.Clear();
                List<MapInfo.Mapping.Legends.CustomLegendFrameRow> legendRows = new List<CustomLegendFrameRow>();
                List<string> count = new List<string>();
                try {

                    IMapLayer layer = _mapControl.Map.Map.Layers["Branches"];
                    FeatureLayer flayer = layer as FeatureLayer;
                    if ((flayer != null) && flayer.IsVisible &&
                        (flayer.Alias != "User Defined Features")) {
                        if (ThemeManager.Instance.colorByValue != "Default") {
                            bool binTypeValues = false;
                            int i = 0;
                            string colorText = string.Empty;
                            if (ThemeManager.Instance.colorForBankIndividualTheme != null) {
                                if (ThemeManager.Instance.colorByValue == "Type") {
                                    binTypeValues = true;
                                }
                                foreach (string key in ThemeManager.Instance.colorForBankIndividualTheme.Keys) {
                                    colorText = string.Empty;
                                    if (binTypeValues) {
                                        colorText = key.Substring(key.IndexOf(":") + 1);
                                    }
                                    else {
                                        colorText = key;
                                    }
                                    if ((!binTypeValues || !keyList.Contains(colorText))) {
                                        keyList.Add(colorText);
                                        if (key.Length > 0) {
                                            AreaStyle areaStyle1 = new AreaStyle();
                                            // As in the side panel version, the n-th row borrows
                                            // Bins[n] and only its interior colour is changed.
                                            AreaStyle areaStyle = ThemeManager.Instance.BranchMappingTheme.Bins[i].Style.AreaStyle;
                                            ((SimpleInterior)areaStyle.Interior).ForeColor = ThemeManager.Instance.colorForBankIndividualTheme[key];
                                            legendRow = new CustomLegendFrameRow(new CompositeStyle(areaStyle), "");
                                            if (!binTypeValues) {
                                                legendRow.Text = key.TrimEnd(Array.Empty<char>());
                                            }
                                            else {
                                                if (ThemeManager.Instance.branchBankType != null && ThemeManager.Instance.branchBankType.Count > 0) {
                                                    foreach (BranchColumnByValue branchcolitem in ThemeManager.Instance.branchBankType) {
                                                        if (Convert.ToInt16(key.Substring(key.IndexOf(":") + 1).TrimEnd(Array.Empty<char>())) == branchcolitem.DISPLAY) {
                                                            legendRow.Text = branchcolitem.VALUE;
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                            legendRows.Add(legendRow);
                                            i++;
                                        }
                                    }
                                }
                            }
                            else {
                                if (ThemeManager.Instance.colorByValue == "Type") {
                                    binTypeValues = true;
                                }
                                for (int a = 0; a < ThemeManager.Instance.BranchMappingTheme.Bins.Count; a++) {
                                    if (a == ThemeManager.Instance.maxNoOfIndividualCountInBMW) {
                                        break;
                                    }
                                    if (ThemeManager.Instance.BranchMappingTheme.Bins[a].Value.ToString().Length > 0) {
                                        legendRow = new CustomLegendFrameRow(new CompositeStyle(ThemeManager.Instance.BranchMappingTheme.Bins[a].Style.AreaStyle), "");
                                        if (!binTypeValues) {
                                            legendRow.Text = ThemeManager.Instance.BranchMappingTheme.Bins[a].Value.ToString().TrimEnd(Array.Empty<char>());
                                        }
                                        else {
                                            if (ThemeManager.Instance.branchBankType != null && ThemeManager.Instance.branchBankType.Count > 0) {
                                                foreach (BranchColumnByValue branchcolitem in ThemeManager.Instance.branchBankType) {
                                                    if (Convert.ToInt16(ThemeManager.Instance.BranchMappingTheme.Bins[a].Value.ToString().TrimEnd(Array.Empty<char>())) == branchcolitem.DISPLAY) {
                                                        legendRow.Text = branchcolitem.VALUE;
                                                        break;
                                                    }
                                                }
                                            }
                                        }
                                        legendRows.Add(legendRow);
                                        i = a + 1;
                                    }
                                }
                            }
                            if (ThemeManager.Instance.boolDisplayRest) {
                                if (ThemeManager.Instance.maxNoOfIndividualCountInBMW < ThemeManager.Instance.BranchMappingTheme.Bins.Count || (ThemeManager.Instance.colorForBankIndividualTheme != null && ThemeManager.Instance.colorForBankIndividualTheme.Count < ThemeManager.Instance.BranchMappingTheme.Bins.Count)) {
                                    AreaStyle areaStyle1 = new AreaStyle();
                                    AreaStyle areaStyle = ThemeManager.Instance.BranchMappingTheme.Bins[i].Style.AreaStyle;
                                    ((SimpleInterior)areaStyle.Interior).ForeColor = ((BasePointStyle)ThemeManager.Instance.BMWDisplayRestBranchStyle.Clone()).Color;
                                    legendRow = new CustomLegendFrameRow(new CompositeStyle(areaStyle), "");
                                    legendRow.Text = "All Others";
                                    legendRows.Add(legendRow);
                                }
                            }
                        }
                        else {
                            AreaStyle areaStyle = new AreaStyle();
                            if (ThemeManager.Instance.BranchMappingTheme != null && ThemeManager.Instance.BranchMappingTheme.Bins.Count > 0) {
                                areaStyle = ThemeManager.Instance.BranchMappingTheme.Bins[0].Style.AreaStyle;
                            }
                            ((SimpleInterior)areaStyle.Interior).ForeColor = ((BasePointStyle)ThemeManager.Instance.defaultBranchPointStyleToApply.Clone()).Color;
                            legendRow = new CustomLegendFrameRow(new CompositeStyle(areaStyle), "");
                            legendRow.Text = "Default Color";
                            legendRows.Add(legendRow);
                            if (ThemeManager.Instance.colorForBankIndividualTheme != null && ThemeManager.Instance.colorForBankIndividualTheme.Count > 0) {
                                if (ThemeManager.Instance.boolDisplayRest) {
                                    if (ThemeManager.Instance.maxNoOfIndividualCountInBMW < ThemeManager.Instance.BranchMappingTheme.Bins.Count || (ThemeManager.Instance.colorForBankIndividualTheme != null && ThemeManager.Instance.colorForBankIndividualTheme.Count < ThemeManager.Instance.BranchMappingTheme.Bins.Count)) {
                                        areaStyle = new AreaStyle();
                                        areaStyle = ThemeManager.Instance.BranchMappingTheme.Bins[0].Style.AreaStyle;
                                        ((SimpleInterior)areaStyle.Interior).ForeColor = ((BasePointStyle)ThemeManager.Instance.BMWDisplayRestBranchStyle.Clone()).Color;
                                        legendRow = new CustomLegendFrameRow(new CompositeStyle(areaStyle), "");
                                        legendRow.Text = "All Others";
                                        legendRows.Add(legendRow);
                                    }
                                }
                            }
                        }
                    }
                }
                catch { }
                Font fontTemp = new Font("Arial", 9);
                fontTemp.TextDecoration = TextDecoration.Underline;
                Font frameTitleFont = new Font("Arial", 9);
                Font frameSubTitleFont = new Font("Arial", 9);
                if (legendRows.Count > 0) {
                    // Only a frame made by this overload carries this alias, so the removal below
                    // never touches the side panel builder's frame.
                    LegendFrame legendFrame = LegendFrameFactory.CreateCustomLegendFrame("BranchMappingMapTheme", "BranchMappingMapTheme_Legend_Alias", legendRows.ToArray());

                    for (int i = 0; i < legend.Frames.Count; i++) {
                        if (legend.Frames[i].Alias == "BranchMappingMapTheme_Legend_Alias") {
                            legend.Frames.RemoveAt(i);
                            break;
                        }
                    }
                    legend.Frames.Insert(legend.Frames.Count, legendFrame);
                    if (ThemeManager.Instance.BranchMappingTheme != null) {
                        legendFrame.Title = "Branches";
                        legendFrame.TitleStyle = fontTemp;
                        legendFrame.SubTitle = "Color by " + ThemeManager.Instance.colorByBranchTextforLegend;
                    }
                    legendFrame.SubTitleStyle = frameSubTitleFont;
                    legendFrame.RowTextStyle = frameTitleFont;
                    lanvarioLegendTheme.legendframe.Add(legendFrame);
                    // rowFont gets the same 9-point Arial that the frame uses for its rows.
                    lanvarioLegendTheme.rowFont = frameTitleFont;
                    Point pt = new Point(0, 0);
                    Image legendImage = new Bitmap(legendFrame.Width, legendFrame.Height);
                    Graphics g = Graphics.FromImage(legendImage);
                    Rectangle rect = new Rectangle();
                    rect.Width = legendFrame.Width;
                    rect.Height = legendFrame.Height;
                    legendFrame.Draw(g, rect, pt);
                    lanvarioLegendTheme.Add(new LanvarioSideLegendItem(legendImage, string.Empty));
                    return true;
                }
                else {
                    return false;
                }
            }
            catch (Exception ex) {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                return false;
            }
        }
        /// <summary>
        /// This is the LANVARIOLegendControl version of the graduated legend. Its rows show
        /// unrounded Min and Max values, and the frame and row font are recorded in the control.
        /// </summary>
        public bool CreateBranchGraduatedMapLegend(LANVARIOLegendControl lanvarioLegendTheme, MapInfo.Mapping.Legends.Legend legend) {
            MapInfo.Mapping.Legends.CustomLegendFrameRow legendRow = null;
            if (ThemeManager.Instance.BranchMappingTheme == null || !ThemeManager.Instance.showGraduatedSymbol) {
                return false;
            }
            try {
                lanvarioLegendTheme.Clear();
                List<MapInfo.Mapping.Legends.CustomLegendFrameRow> legendRows = new List<CustomLegendFrameRow>();
                List<string> count = new List<string>();
                try {

                    IMapLayer layer = _mapControl.Map.Map.Layers["Branches"];
                    FeatureLayer flayer = layer as FeatureLayer;
                    if ((flayer != null) && flayer.IsVisible &&
                        (flayer.Alias != "User Defined Features")) {
                        // Bins are listed last to first here as well.
                        for (int a = ThemeManager.Instance.BranchMappingRangedTheme.Bins.Count - 1; a >= 0; a--) {
                            CompositeStyle mystyle = new CompositeStyle();
                            mystyle.SymbolStyle = ((Style)ThemeManager.Instance.defaultBranchPointStyle).Clone() as BasePointStyle;
                            mystyle.SymbolStyle.PointSize = ThemeManager.Instance.BranchMappingRangedTheme.Bins[a].Style.SymbolStyle.PointSize;
                            mystyle.AreaStyle = null;
                            mystyle.LineStyle = null;
                            mystyle.GridStyle = null;
                            mystyle.RasterStyle = null;
                            mystyle.TextStyle = null;
                            mystyle.SymbolStyle.Color = Color.Transparent; //since it is overriding the color of rep legend item
                            legendRow = new CustomLegendFrameRow(mystyle, "");
                            // Min and Max go through their own ToString, which follows the current
                            // culture. So 1000.4 shows as "1000,4" where the comma is the decimal
                            // separator.
                            legendRow.Text = ThemeManager.Instance.BranchMappingRangedTheme.Bins[a].Min.ToString() + " to " + ThemeManager.Instance.BranchMappingRangedTheme.Bins[a].Max.ToString() + "  (" + ThemeManager.Instance.BranchMappingRangedTheme.Bins[a].RecordCount.ToString() + ")";
                            legendRows.Add(legendRow);
                        }
                    }
                }
                catch { }
                Font fontTemp = new Font("Arial", 9);
                fontTemp.TextDecoration = TextDecoration.Underline;
                Font frameTitleFont = new Font("Arial", 9);
                Font frameSubTitleFont = new Font("Arial", 9);
                if (legendRows.Count > 0) {
                    LegendFrame legendFrame = LegendFrameFactory.CreateCustomLegendFrame("BranchMappingGraduatedTheme", "BranchMappingGraduatedTheme_Legend_Alias", legendRows.ToArray());

                    for (int i = 0; i < legend.Frames.Count; i++) {
                        if (legend.Frames[i].Alias == "BranchMappingGraduatedTheme_Legend_Alias") {
                            legend.Frames.RemoveAt(i);
                            break;
                        }
                    }
                    legend.Frames.Insert(legend.Frames.Count, legendFrame);
                    if (ThemeManager.Instance.BranchMappingRangedTheme != null) {
                        legendFrame.Title = "Branches by Deposit";
                        legendFrame.TitleStyle = fontTemp;
                        legendFrame.SubTitle = "by Size";
                    }
                    legendFrame.SubTitleStyle = frameSubTitleFont;
                    legendFrame.RowTextStyle = frameTitleFont;
                    lanvarioLegendTheme.legendframe.Add(legendFrame);
                    lanvarioLegendTheme.rowFont = frameTitleFont;
                    Point pt = new Point(0, 0);
                    Image legendImage = new Bitmap(legendFrame.Width, legendFrame.Height);
                    Graphics g = Graphics.FromImage(legendImage);
                    Rectangle rect = new Rectangle();
                    rect.Width = legendFrame.Width;
                    rect.Height = legendFrame.Height;
                    legendFrame.Draw(g, rect, pt);
                    lanvarioLegendTheme.Add(new LanvarioSideLegendItem(legendImage, string.Empty));
                    return true;
                }
                else {
                    return false;
                }
            }
            catch (Exception ex) {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                return false;
            }
        }
        #endregion
        /// <summary>
        /// Convert the text to the title case format
        /// </summary>
        /// <param name="mText"></param>
        /// <returns></returns>
        public string ToTitleCase(string mText) {
            // The result is decided by the control string below and is not always title case. If
            // mText is null, ToLower throws and the catch returns null.
            string str1 = "";
            try {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                // Entries are separated by '~', and each holds a text and, after '|', a code that
                // the tests below check for "U" or "O".
                string str2 = "msa|U~LANVARIOTeam|O";
                // Each pass overwrites str1, so only the last entry decides the result. Tracing
                // "Rivers": the U entry gives "RIVERS", then the O entry replaces it with "Rivers"
                // because the input does not contain "lanvarioteam|o".
                foreach (string str3 in str2.Split(new char[1] { '~' })) {
                    string[] strArray = str3.Split(new char[1] { '|' });
                    // For a U entry, input that does not contain the entry text is upper-cased,
                    // and input that does contain it falls through to title casing. The O test
                    // searches for the whole entry, including its "|O", so the input is kept as is
                    // unless it contains that whole text.
                    if ((strArray.Length > 1) && (strArray[1] == "U") && ((mText.ToLower().IndexOf(strArray[0].ToLower().Trim()) == -1))) {
                        str1 = mText.ToUpper();
                    }
                    else if ((strArray.Length > 1) && (strArray[1] == "O") && ((mText.ToLower().IndexOf(str3.ToLower().Trim()) == -1))) {
                        str1 = mText;
                    }
                    else {
                        // The text is lowered first because TextInfo.ToTitleCase leaves words that
                        // are entirely in capitals unchanged. "STATE" lowered to "state" comes out
                        // as "State".
                        str1 = System.Threading.Thread.CurrentThread.CurrentCulture.TextInfo.ToTitleCase(mText.ToLower());
                    }
                }
            }
            catch (Exception ex) {
                // On failure the input is returned unchanged.
                str1 = mText;
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return str1;
        }
        #endregion

        #region Dispose Method

        /// <summary>
        /// Follows the usual dispose pattern. Once the map control reference is dropped, the
        /// builders that read the map cannot be used.
        /// </summary>
        public void Dispose() {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing) {

            // A second call skips the clearing and only sets the flag again.
            if ((!_disposed)) {
                if (disposing) {
                    _mapControl = null;
                }
            }
            _disposed = true;
        }

        #endregion
    }
}
