// Stand-in for the GIS engine that 004 is written against: its maps, layers, labels and style
// modifiers (namespace MapInfo.Mapping). A plain stand-in that lets the project's code run, written
// from 004's calls alone. What it does: the map factory holds the maps; a map holds its layers,
// legends and adornments, keeps its view (bounds, centre and zoom, the zoom being the view's width)
// and raises ViewChangedEvent when the view changes; layers are found by alias, then by name, and
// filtered by type; label layers hold label sources, found the same way; labels hold the per-feature
// properties they are given. What it doesn't do: it draws nothing (an export is a blank bitmap) and
// places no label by itself.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Linq;
using MapInfo.Data;
using MapInfo.Geometry;
using MapInfo.Mapping.Legends;
using MapInfo.Mapping.Thematics;
using MapInfo.Styles;
using MapInfo.Text;

namespace MapInfo.Mapping
{
    public enum ExportBorder { Dashed }
    public enum ExportFormat { }
    public enum ExportPixelFormat { Format24bpp }
    public enum LayerType { Normal, Feature, Label, LabelLayer, DataTableLabel, Grid, GridCell, Image, Raster }
    public enum LayerVolatilityHint { None, Low, Medium, Short }
    public enum VisibleRangeType { Zoom }

    [Flags]
    public enum LabelAttribute
    {
        Selected = 1, Parallel = 2, TransparentFill = 4, ShowCallout = 8, LabelFeature = 16, LabelPriority = 32, HideOverlapping = 64,
        NoDuplicates = 128, FontSize = 256, FontStyle = 512, ForegroundColor = 1024, OutlineColor = 2048, Outlined = 4096, Visibility = 8192
    }

    public struct VisibleRange
    {
        /// <summary>
        /// The min and max arguments are dropped in this stub, while the library's VisibleRange
        /// keeps them as the zoom limits of the range.
        /// </summary>
        public VisibleRange(double min, double max, DistanceUnit unit) : this() { Unit = unit; }
        public VisibleRangeType Type { get { return VisibleRangeType.Zoom; } }
        public DistanceUnit Unit { get; set; }
    }

    static class Named
    {
        internal static T Find<T>(IEnumerable<T> items, string key, Func<T, string> alias, Func<T, string> name) where T : class
        {
            return items.FirstOrDefault(i => string.Equals(alias(i), key, StringComparison.OrdinalIgnoreCase))
                ?? items.FirstOrDefault(i => string.Equals(name(i), key, StringComparison.OrdinalIgnoreCase));
        }
    }

    public interface IMapLayer
    {
        string Alias { get; }
        string Name { get; }
        LayerType Type { get; }
        bool Enabled { get; set; }
        bool IsVisible { get; }
        VisibleRange VisibleRange { get; set; }
        bool VisibleRangeEnabled { get; set; }
    }

    public interface IMapLayerFilter { bool IncludeLayer(IMapLayer layer); }

    public abstract class MapLayer : IMapLayer
    {
        internal bool Editable, Selectable = true;

        internal MapLayer(string name, string alias, LayerType type) { Name = name; Alias = alias; Type = type; Enabled = true; }
        public string Alias { get; private set; }
        public string Name { get; private set; }
        public LayerType Type { get; private set; }
        public bool Enabled { get; set; }
        /// <summary>
        /// Only Enabled counts in this stub, while the library also hides a layer whose enabled
        /// visible range does not include the current zoom.
        /// </summary>
        public bool IsVisible { get { return Enabled; } }
        public VisibleRange VisibleRange { get; set; }
        public bool VisibleRangeEnabled { get; set; }
    }

    public class FeatureLayer : MapLayer
    {
        public FeatureLayer(Table table) : this(table, table.Alias, table.Alias) { }
        public FeatureLayer(Table table, string alias) : this(table, alias, alias) { }
        public FeatureLayer(Table table, string name, string alias) : base(name, alias, LayerType.Normal) { Table = table; Modifiers = new FeatureStyleModifiers(); }
        public Table Table { get; private set; }
        public FeatureStyleModifiers Modifiers { get; private set; }
        public LayerVolatilityHint VolatilityHint { get; set; }
    }

    public class LabelLayer : MapLayer
    {
        public LabelLayer(string name) : this(name, name) { }
        public LabelLayer(string name, string alias) : base(name, alias, LayerType.Label) { Sources = new LabelSourceCollection(); }
        public LabelSourceCollection Sources { get; private set; }
        /// <summary>
        /// Refresh does nothing in this stub, while the library's Refresh regenerates the layer's
        /// labels.
        /// </summary>
        public void Refresh() { }

        public void ClearSelection()
        {
            foreach (LabelSource source in Sources) foreach (Label label in source.Labels) label.Selected = false;
        }
    }

    public class ObjectThemeLayer : MapLayer
    {
        public ObjectThemeLayer(string name, string alias, ITheme theme) : base(name, alias, LayerType.Normal) { Theme = theme; }
        public ITheme Theme { get; private set; }
    }

    public class FilterByLayerType : IMapLayerFilter
    {
        readonly LayerType[] types;
        public FilterByLayerType(params LayerType[] types) { this.types = types; }

        public bool IncludeLayer(IMapLayer layer)
        {
            return types.Any(t => t == layer.Type || t == LayerType.Feature && layer is FeatureLayer || t == LayerType.LabelLayer && layer is LabelLayer);
        }
    }

    public static class MapLayerFilterFactory
    {
        public static IMapLayerFilter FilterByLayerType(params LayerType[] types) { return new FilterByLayerType(types); }
        public static IMapLayerFilter FilterNoLayers() { return new Tools.ToolFilter(layer => false); }
        public static IMapLayerFilter FilterVisibleLayers(bool visible) { return new Tools.ToolFilter(layer => layer.IsVisible == visible); }

        public static IMapLayerFilter FilterForTools(object viewer, IMapLayerFilter filter, object editFilter, string name, object selectionFilter)
        {
            return new Tools.ToolFilter(filter.IncludeLayer);
        }
    }

    public static class LayerHelper
    {
        public static bool HasEditable(IMapLayer layer) { return layer is FeatureLayer; }
        public static bool HasSelectable(IMapLayer layer) { return layer is FeatureLayer; }
        public static bool GetEditable(IMapLayer layer) { return layer is MapLayer && ((MapLayer)layer).Editable; }
        public static bool GetSelectable(IMapLayer layer) { return layer is MapLayer && ((MapLayer)layer).Selectable; }
        public static void SetEditable(IMapLayer layer, bool editable) { if (layer is MapLayer) ((MapLayer)layer).Editable = editable; }
        public static void SetSelectable(IMapLayer layer, bool selectable) { if (layer is MapLayer) ((MapLayer)layer).Selectable = selectable; }
    }

    public class MapLayerEnumerator : IEnumerator, IEnumerable
    {
        readonly List<IMapLayer> layers;
        int position = -1;
        internal MapLayerEnumerator(IEnumerable<IMapLayer> layers) { this.layers = layers.ToList(); }
        public object Current { get { return layers[position]; } }
        public bool MoveNext() { return ++position < layers.Count; }
        public void Reset() { position = -1; }
        public IEnumerator GetEnumerator() { return this; }
        internal IEnumerable<IMapLayer> Layers { get { return layers; } }
    }

    public class Layers : IEnumerable
    {
        readonly List<IMapLayer> list = new List<IMapLayer>();
        readonly Map map;
        internal Layers(Map map) { this.map = map; }

        public int Count { get { return list.Count; } }
        public IMapLayer this[int index] { get { return list[index]; } }
        public IMapLayer this[string alias] { get { return Named.Find(list, alias, l => l.Alias, l => l.Name); } }
        public IEnumerator GetEnumerator() { return list.ToList().GetEnumerator(); }
        public MapLayerEnumerator GetMapLayerEnumerator(IMapLayerFilter filter) { return new MapLayerEnumerator(list.Where(filter.IncludeLayer)); }
        public bool Contains(IMapLayer layer) { return list.Contains(layer); }
        public int IndexOf(IMapLayer layer) { return list.IndexOf(layer); }
        public void Insert(int index, IMapLayer layer) { list.Insert(Math.Max(0, Math.Min(index, list.Count)), layer); }
        public void Remove(IMapLayer layer) { list.Remove(layer); }
        public void Remove(string alias) { list.Remove(this[alias]); }
        internal void Clear() { list.Clear(); }

        public void Move(int from, int to)
        {
            IMapLayer layer = list[from];
            list.RemoveAt(from);
            list.Insert(Math.Max(0, Math.Min(to, list.Count)), layer);
        }

        // The bounds of the features in the layers' tables, or the map's view when there are none.
        public DRect Bounds { get { return Map.BoundsOf(list) ?? map.Bounds; } }
    }

    public class FeatureViewer
    {
        internal FeatureViewer() { }
        public CoordSys GetDisplayCoordSys() { return CoordSys.LongLat; }
    }

    public delegate void ViewChangedEventHandler(object sender, ViewChangedEventArgs e);
    public class ViewChangedEventArgs : EventArgs { }

    public class Map : FeatureViewer
    {
        DRect bounds = new DRect(-180, -90, 180, 90);
        DistanceUnit zoomUnit = DistanceUnit.Mile;

        internal Map(string name, string alias, Size size)
        {
            Name = name; Alias = alias; Size = size;
            Layers = new Layers(this);
            Legends = new LegendCollection();
            Adornments = new Adornments();
            DisplayTransform = new DisplayTransform(this);
            DrawingAttributes = new DrawingAttributes();
        }

        internal string Name, Alias;
        public Size Size { get; internal set; }
        public Layers Layers { get; private set; }
        public LegendCollection Legends { get; private set; }
        public Adornments Adornments { get; private set; }
        public DisplayTransform DisplayTransform { get; private set; }
        public DrawingAttributes DrawingAttributes { get; private set; }
        public event ViewChangedEventHandler ViewChangedEvent;

        public DRect Bounds
        {
            get { return bounds; }
            set { bounds = value; if (ViewChangedEvent != null) ViewChangedEvent(this, new ViewChangedEventArgs()); }
        }

        public DPoint Center { get { return bounds.Center; } }

        public Distance Zoom
        {
            get { return new Distance(bounds.Width() * MilesPerDegreeAt(Center.y) / FeatureGeometry.MilesPer(zoomUnit), zoomUnit); }
            set { SetView(Center, null, value); }
        }

        static double MilesPerDegreeAt(double latitude) { return FeatureGeometry.MilesPerDegree * Math.Cos(latitude * Math.PI / 180); }

        /// <summary>
        /// The coordSys argument is ignored and the centre is always taken as longitude and
        /// latitude, while the library converts the centre from the given system first.
        /// </summary>
        public void SetView(DPoint center, CoordSys coordSys, Distance zoom)
        {
            zoomUnit = zoom.Unit;
            double halfWidth = zoom.Value * FeatureGeometry.MilesPer(zoom.Unit) / MilesPerDegreeAt(center.y) / 2;
            double halfHeight = Size.Width > 0 ? halfWidth * Size.Height / Size.Width : halfWidth;
            Bounds = new DRect(center.x - halfWidth, center.y - halfHeight, center.x + halfWidth, center.y + halfHeight);
        }

        public void SetView(DRect rect, CoordSys coordSys)
        {
            if (rect.Width() > 0) Bounds = rect;
            else SetView(rect.Center, coordSys, Zoom);
        }

        public void SetView(Envelope envelope) { if (envelope != null) SetView(envelope.Bounds, null); }
        public void SetView(IMapLayer layer) { SetView(new MapLayerEnumerator(new[] { layer })); }

        public void SetView(MapLayerEnumerator layers)
        {
            DRect? rect = BoundsOf(layers.Layers);
            if (rect != null) SetView(rect.Value, null);
        }

        internal static DRect? BoundsOf(IEnumerable<IMapLayer> layers)
        {
            List<DRect> rects = layers.OfType<FeatureLayer>().SelectMany(l => l.Table.Cast<Feature>())
                .Where(f => f.Geometry != null).Select(f => f.Geometry.Bounds).ToList();
            return rects.Count == 0 ? (DRect?)null : DRect.Union(rects);
        }

        public void Clear() { Layers.Clear(); }
        /// <summary>
        /// Invalidate does nothing here because the stub never draws, while the library's
        /// Invalidate marks the map to be redrawn.
        /// </summary>
        public void Invalidate() { }

        public object Clone()
        {
            Map copy = new Map(Name, Alias, Size) { bounds = bounds, zoomUnit = zoomUnit };
            foreach (IMapLayer layer in Layers) copy.Layers.Insert(copy.Layers.Count, layer);
            return copy;
        }
    }

    public class MapFactory
    {
        readonly List<Map> maps = new List<Map>();
        internal MapFactory() { }
        public int Count { get { return maps.Count; } }
        public Map this[int index] { get { return maps[index]; } }
        public Map this[string alias] { get { return Named.Find(maps, alias, m => m.Alias, m => m.Name); } }
        public void Remove(Map map) { maps.Remove(map); }

        public Map CreateEmptyMap(string name, string alias, Size size)
        {
            Map map = new Map(name, alias, size);
            maps.Add(map);
            return map;
        }
    }

    public class DisplayTransform
    {
        readonly Map map;
        internal DisplayTransform(Map map) { this.map = map; }
        public void FromDisplay(System.Drawing.Point point, out DPoint mapPoint) { FromDisplay(new PointF(point.X, point.Y), out mapPoint); }

        public void FromDisplay(PointF point, out DPoint mapPoint)
        {
            DRect b = map.Bounds;
            mapPoint = new DPoint(b.x1 + point.X / Math.Max(1, map.Size.Width) * (b.x2 - b.x1), b.y2 - point.Y / Math.Max(1, map.Size.Height) * (b.y2 - b.y1));
        }
    }

    public class DrawingAttributes { public bool EnableTranslucency { get; set; } }

    public interface IAdornment { }

    public class ScaleBarAdornment : IAdornment
    {
        public ScaleBarAdornment(Map map) { Size = new Size(200, 40); }
        public System.Drawing.Point Location { get; set; }
        public Size Size { get; private set; }
    }

    public class Adornments : IEnumerable
    {
        readonly List<IAdornment> list = new List<IAdornment>();
        internal void Add(IAdornment adornment) { list.Add(adornment); }
        public void Remove(IAdornment adornment) { list.Remove(adornment); }
        public IEnumerator GetEnumerator() { return list.ToList().GetEnumerator(); }
    }

    public class LegendCollection
    {
        readonly List<Legend> list = new List<Legend>();
        internal LegendCollection() { }
        public int Count { get { return list.Count; } }
        public Legend this[int index] { get { return list[index]; } }
        public bool Contains(Legend legend) { return list.Contains(legend); }
        public void Remove(Legend legend) { list.Remove(legend); }

        /// <summary>
        /// The size argument is ignored in this stub, while the library creates the legend at that
        /// size.
        /// </summary>
        public Legend CreateLegend(Size size)
        {
            Legend legend = new Legend();
            list.Add(legend);
            return legend;
        }
    }

    // The export is a blank bitmap of the map's size: nothing is drawn.
    public class MapExport
    {
        readonly Map map;
        public MapExport(Map map) { this.map = map; }
        public ExportBorder Border { get; set; }
        public Pen BorderPen { get; set; }
        public ExportFormat Format { get; set; }
        public ExportPixelFormat PixelFormat { get; set; }

        public Image Export()
        {
            Bitmap bitmap = new Bitmap(Math.Max(1, map.Size.Width), Math.Max(1, map.Size.Height), System.Drawing.Imaging.PixelFormat.Format24bppRgb);
            using (Graphics g = Graphics.FromImage(bitmap)) g.Clear(Color.White);
            return bitmap;
        }
    }

    public abstract class FeatureStyleModifier
    {
        internal FeatureStyleModifier(string alias) { Alias = alias; Enabled = true; }
        public string Alias { get; private set; }
        public bool Enabled { get; set; }
        public VisibleRange VisibleRange { get; set; }
        public bool VisibleRangeEnabled { get; set; }
    }

    public class FeatureOverrideStyleModifier : FeatureStyleModifier
    {
        public FeatureOverrideStyleModifier(string alias, CompositeStyle style) : base(alias) { Style = style; }
        public CompositeStyle Style { get; private set; }
    }

    public interface IFeatureStyleModifierFilter { bool IncludeModifier(FeatureStyleModifier modifier); }

    class ModifierTypeFilter : IFeatureStyleModifierFilter
    {
        readonly Type type;
        internal ModifierTypeFilter(Type type) { this.type = type; }
        public bool IncludeModifier(FeatureStyleModifier modifier) { return type.IsInstanceOfType(modifier); }
    }

    public static class FeatureStyleModifierFilterFactory
    {
        public static IFeatureStyleModifierFilter FilterByType(Type type) { return new ModifierTypeFilter(type); }
    }

    public class FeatureStyleModifiers : IEnumerable
    {
        readonly List<FeatureStyleModifier> list = new List<FeatureStyleModifier>();
        internal FeatureStyleModifiers() { }
        public int Count { get { return list.Count; } }
        public FeatureStyleModifier this[int index] { get { return list[index]; } }
        public void Append(FeatureStyleModifier modifier) { list.Add(modifier); }
        public void Remove(FeatureStyleModifier modifier) { list.Remove(modifier); }
        public void Clear() { list.Clear(); }
        public IEnumerator GetEnumerator() { return list.ToList().GetEnumerator(); }
        public IEnumerator GetEnumerator(IFeatureStyleModifierFilter filter, bool enabledOnly) { return list.Where(m => filter.IncludeModifier(m) && (m.Enabled || !enabledOnly)).ToList().GetEnumerator(); }
    }

    public interface IVisibilityConstraint { bool Enabled { get; set; } }

    public interface ILabelVisibilityConstraint : IVisibilityConstraint
    {
        bool AllowDuplicates { get; set; }
        bool AllowOutOfView { get; set; }
        bool AllowOverlap { get; set; }
        VisibleRange VisibleRange { get; set; }
        bool VisibleRangeEnabled { get; set; }
    }

    class LabelVisibility : ILabelVisibilityConstraint
    {
        public bool Enabled { get; set; }
        public bool AllowDuplicates { get; set; }
        public bool AllowOutOfView { get; set; }
        public bool AllowOverlap { get; set; }
        public VisibleRange VisibleRange { get; set; }
        public bool VisibleRangeEnabled { get; set; }
    }

    public class LabelPriority
    {
        public string Major { get; set; }
        public string Minor { get; set; }
    }

    public class ReferencePosition
    {
        public MapInfo.Geometry.Point Geometry { get; set; }
        public MapInfo.Geometry.Point Anchor { get { return Geometry ?? new MapInfo.Geometry.Point(CoordSys.LongLat, 0, 0); } }
    }

    public class LabelProperties
    {
        public LabelProperties()
        {
            Layout = new Layout();
            CalloutLine = new CalloutLine();
            Priority = new LabelPriority();
            ReferencePosition = new ReferencePosition();
            Visibility = new LabelVisibility { Enabled = true };
            Style = new TextStyle();
        }

        public LabelAttribute Attributes { get; set; }
        public string Caption { get; set; }
        public TextStyle Style { get; set; }
        public ICalloutLine CalloutLine { get; private set; }
        public ILayout Layout { get; private set; }
        public LabelPriority Priority { get; private set; }
        public ReferencePosition ReferencePosition { get; private set; }
        public ILabelVisibilityConstraint Visibility { get; private set; }
    }

    public class Label
    {
        readonly LabelProperties properties;

        internal Label(Feature feature, LabelProperties properties)
        {
            Feature = feature;
            this.properties = properties;
            if (properties.ReferencePosition.Geometry == null && feature.Geometry != null) properties.ReferencePosition.Geometry = feature.Geometry.Centroid;
        }

        public Feature Feature { get; private set; }
        public bool Selected { get; set; }
        public string Caption { get { return properties.Caption; } }
        public ICalloutLine CalloutLine { get { return properties.CalloutLine; } }
        public ILayout Layout { get { return properties.Layout; } }
        public ReferencePosition ReferencePosition { get { return properties.ReferencePosition; } }

        public FeatureGeometry Geometry
        {
            get
            {
                MapInfo.Geometry.Point anchor = ReferencePosition.Anchor;
                return TextFactory.CreateLegacyText(anchor.CoordSys, anchor, Layout.Alignment, Caption, null, null);
            }
        }
    }

    // Holds a label for each feature whose properties were set through ModifyLabel.
    public class LabelCollection : IEnumerable
    {
        readonly List<Label> labels = new List<Label>();
        readonly LabelSource source;
        internal LabelCollection(LabelSource source) { this.source = source; }
        public int Count { get { return labels.Count; } }
        public IEnumerator GetEnumerator() { return labels.ToList().GetEnumerator(); }
        public bool Contains(Key key) { return labels.Any(l => l.Feature.Key.Equals(key)); }
        public Label[] this[Key key] { get { return labels.Where(l => l.Feature.Key.Equals(key)).ToArray(); } }

        public void ModifyLabel(Key key, LabelProperties properties)
        {
            labels.RemoveAll(l => l.Feature.Key.Equals(key));
            Feature feature = source.Table == null ? null : source.Table.Cast<Feature>().FirstOrDefault(f => f.Key.Equals(key));
            if (feature != null) labels.Add(new Label(feature, properties));
        }
    }

    public abstract class LabelModifier { }

    public class SelectionLabelModifier : LabelModifier
    {
        public SelectionLabelModifier() { Properties = new Dictionary<Key, LabelProperties>(); }
        public Dictionary<Key, LabelProperties> Properties { get; private set; }
    }

    public class LabelModifiers : IEnumerable
    {
        readonly List<LabelModifier> list = new List<LabelModifier>();
        internal LabelModifiers() { }
        public int Count { get { return list.Count; } }
        public void Append(LabelModifier modifier) { list.Add(modifier); }
        public void Clear() { list.Clear(); }
        public IEnumerator GetEnumerator() { return list.ToList().GetEnumerator(); }
    }

    public class LabelSource
    {
        public LabelSource(Table table) : this(table, table == null ? null : table.Alias) { }
        public LabelSource(Table table, string alias) : this(table, alias, alias) { }

        public LabelSource(Table table, string name, string alias)
        {
            Table = table; Name = name; Alias = alias; Enabled = true;
            DefaultLabelProperties = new LabelProperties();
            Labels = new LabelCollection(this);
            Modifiers = new LabelModifiers();
        }

        public Table Table { get; private set; }
        public string Name { get; private set; }
        public string Alias { get; private set; }
        public bool Enabled { get; set; }
        public int Maximum { get; set; }
        public VisibleRange VisibleRange { get; set; }
        public bool VisibleRangeEnabled { get; set; }
        public LabelProperties DefaultLabelProperties { get; private set; }
        public LabelCollection Labels { get; private set; }
        public LabelModifiers Modifiers { get; private set; }
    }

    public interface ILabelSourceFilter { bool IncludeSource(LabelSource source); }

    class LabelSourceTableFilter : ILabelSourceFilter
    {
        readonly Table table;
        internal LabelSourceTableFilter(Table table) { this.table = table; }
        public bool IncludeSource(LabelSource source) { return source.Table == table; }
    }

    public static class LabelSourceFilterFactory
    {
        public static ILabelSourceFilter FilterByTable(Table table) { return new LabelSourceTableFilter(table); }
    }

    public class LabelSourceCollection : IEnumerable
    {
        readonly List<LabelSource> list = new List<LabelSource>();
        internal LabelSourceCollection() { }
        public int Count { get { return list.Count; } }
        public LabelSource this[int index] { get { return list[index]; } }
        public LabelSource this[string alias] { get { return Named.Find(list, alias, s => s.Alias, s => s.Name); } }
        public void Append(LabelSource source) { list.Add(source); }
        public void Insert(int index, LabelSource source) { list.Insert(Math.Max(0, Math.Min(index, list.Count)), source); }
        public void Remove(LabelSource source) { list.Remove(source); }
        public void Clear() { list.Clear(); }
        public IEnumerator GetEnumerator() { return list.ToList().GetEnumerator(); }
        public IEnumerator GetEnumerator(ILabelSourceFilter filter) { return list.Where(filter.IncludeSource).ToList().GetEnumerator(); }
    }
}

namespace MapInfo.Mapping.Legends
{
    using MapInfo.Mapping.Thematics;
    using Font = MapInfo.Styles.Font;

    public enum LegendFrameAlignment { Centre }
    public delegate void LegendFrameChangedEventHandler(object sender, EventArgs e);

    public class LegendFormat
    {
        public bool AutoPositionFrames { get; set; }
        public bool AutoSizeLegend { get; set; }
        public LegendFrameAlignment FrameAlignment { get; set; }
        public int FramesPerRow { get; set; }
        public int HorizontalFramePadding { get; set; }
        public int VerticalFramePadding { get; set; }
    }

    public class LegendFrameBorder
    {
        static readonly LegendFrameBorder noBorder = new LegendFrameBorder();
        LegendFrameBorder() { }
        public static LegendFrameBorder NoBorder { get { return noBorder; } }
    }

    public class LegendRow
    {
        internal LegendRow(string text) { Text = text; Visible = true; }
        public string Text { get; set; }
        public bool Visible { get; set; }
    }

    public class CustomLegendFrameRow : LegendRow
    {
        /// <summary>
        /// The style argument is dropped in this stub, while the library's row keeps its style to
        /// draw the row's sample.
        /// </summary>
        public CustomLegendFrameRow(Style style, string text) : base(text) { }
    }

    public class LegendRows
    {
        readonly Func<IList<LegendRow>> rows;
        internal LegendRows(Func<IList<LegendRow>> rows) { this.rows = rows; }
        public int Count { get { return rows().Count; } }
        public LegendRow this[int index] { get { return rows()[index]; } }
        internal IEnumerable<LegendRow> All { get { return rows(); } }
    }

    // A frame is measured from its texts; drawing it draws nothing.
    public class LegendFrame
    {
        internal LegendFrame(string name, string alias, Func<IList<LegendRow>> rows)
        {
            Title = name; Alias = alias; Rows = new LegendRows(rows);
            TitleStyle = new Font("Arial", 10); SubTitleStyle = new Font("Arial", 8); RowTextStyle = new Font("Arial", 8);
        }

        public string Alias { get; private set; }
        public string Title { get; set; }
        public string SubTitle { get; set; }
        public Font TitleStyle { get; set; }
        public Font SubTitleStyle { get; set; }
        public Font RowTextStyle { get; set; }
        public LegendFrameBorder Border { get; set; }
        public BaseLineStyle BorderLineStyle { get; set; }
        public LegendRows Rows { get; private set; }

        IEnumerable<string> Lines
        {
            get { return new[] { Title, SubTitle }.Where(t => !string.IsNullOrEmpty(t)).Concat(Rows.All.Where(r => r.Visible).Select(r => "     " + r.Text)); }
        }

        public int Width { get { return 20 + 7 * Lines.Select(l => (l ?? "").Length).DefaultIfEmpty(10).Max(); } }
        public int Height { get { return 10 + 16 * Math.Max(1, Lines.Count()); } }
        public void Draw(Graphics graphics, System.Drawing.Rectangle clip, System.Drawing.Point origin) { }
    }

    public class ThemeLegendFrame : LegendFrame
    {
        internal ThemeLegendFrame(string name, string alias, ITheme theme) : base(name, alias, () => RowsOf(theme)) { }

        static IList<LegendRow> RowsOf(ITheme theme)
        {
            if (theme is IModifierTheme) return ((IModifierTheme)theme).Bins.Select(b => b.LegendRow).ToList();
            if (theme is PieTheme) return ((PieTheme)theme).Categories.Select(c => c.LegendRow).ToList();
            return new List<LegendRow> { ((DotDensityTheme)theme).LegendRow };
        }

        public bool Ascending { get; set; }
        public bool ShowCount { get; set; }
        public bool ShowEmptyRanges { get; set; }
        public event LegendFrameChangedEventHandler Changed;
        public void Recalculate() { }
        public void Regenerate() { OnChanged(); }

        public void Apply(ThemeLegendFrame frame)
        {
            Title = frame.Title; SubTitle = frame.SubTitle; TitleStyle = frame.TitleStyle; SubTitleStyle = frame.SubTitleStyle;
            RowTextStyle = frame.RowTextStyle; Border = frame.Border; BorderLineStyle = frame.BorderLineStyle;
            Ascending = frame.Ascending; ShowCount = frame.ShowCount; ShowEmptyRanges = frame.ShowEmptyRanges;
            OnChanged();
        }

        internal void OnChanged() { if (Changed != null) Changed(this, EventArgs.Empty); }
    }

    public static class LegendFrameFactory
    {
        public static LegendFrame CreateCustomLegendFrame(string name, string alias, CustomLegendFrameRow[] rows)
        {
            List<LegendRow> list = rows.Cast<LegendRow>().ToList();
            return new LegendFrame(name, alias, () => list);
        }

        public static ThemeLegendFrame CreateThemeLegendFrame(string name, string alias, ITheme theme) { return new ThemeLegendFrame(name, alias, theme); }
    }

    public class LegendFrames : IEnumerable
    {
        readonly List<LegendFrame> list = new List<LegendFrame>();
        internal LegendFrames() { }
        public int Count { get { return list.Count; } }
        public LegendFrame this[int index] { get { return list[index]; } }
        public void Append(LegendFrame frame) { list.Add(frame); }
        public void Insert(int index, LegendFrame frame) { list.Insert(Math.Max(0, Math.Min(index, list.Count)), frame); }
        public void Remove(LegendFrame frame) { list.Remove(frame); }
        public void RemoveAt(int index) { list.RemoveAt(index); }
        public void Clear() { list.Clear(); }
        public IEnumerator GetEnumerator() { return list.ToList().GetEnumerator(); }
    }

    public class Legend
    {
        internal Legend() { Frames = new LegendFrames(); Format = new LegendFormat(); }
        public LegendFrames Frames { get; private set; }
        public LegendFormat Format { get; set; }
        public void Recalculate() { }
    }
}

namespace MapInfo.Mapping.Thematics
{
    using MapInfo.Engine;
    using MapInfo.Mapping.Legends;

    public enum DistributionMethod { EqualCount, EqualRange, EqualRangeSize, EqualNumeric, NaturalBreak, StandardDeviation, Custom, CustomRanges }
    public enum DotDensitySize { Small, Large, One, Two }
    public enum GraduateSizeBy { ByDataValue }
    public enum Orientation { Horizontal }
    public enum SizeSpreadMethod { Symbol }
    public enum SpreadByPart { Color, SymbolSize, Range, HighRamp }
    public enum StylePart { SymbolStyle }

    public interface ITheme { Table Table { get; } }
    public interface IModifierTheme : ITheme { ModifierThemeBins Bins { get; } }

    public interface IModifierThemeBins
    {
        int Count { get; }
        ModifierThemeBin this[int index] { get; }
    }

    public class ModifierThemeBin
    {
        internal ModifierThemeBin(object value)
        {
            Value = value; Min = 0.0; Max = 0.0;
            Style = new CompositeStyle();
            LegendRow = new LegendRow(value == null ? "" : value.ToString());
        }

        public object Value { get; private set; }
        public object Min { get; set; }
        public object Max { get; set; }
        public int RecordCount { get; private set; }
        public CompositeStyle Style { get; private set; }
        public LegendRow LegendRow { get; private set; }
    }

    public class ModifierThemeBins : IModifierThemeBins, IEnumerable<ModifierThemeBin>
    {
        readonly List<ModifierThemeBin> list;
        internal ModifierThemeBins(IEnumerable<ModifierThemeBin> bins) { list = bins.ToList(); }
        public int Count { get { return list.Count; } }
        public ModifierThemeBin this[int index] { get { return list[index]; } }
        public IEnumerator<ModifierThemeBin> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    // Bins are made empty and keep the ranges and styles they are given; nothing is counted.
    public class RangedTheme : FeatureStyleModifier, IModifierTheme
    {
        readonly FeatureLayer layer;

        public RangedTheme(FeatureLayer layer, string expression, string alias, int binCount, DistributionMethod distribution) : base(alias)
        {
            this.layer = layer;
            Distribution = distribution;
            Bins = new ModifierThemeBins(Enumerable.Range(0, binCount).Select(i => new ModifierThemeBin(null)));
            AllOthersBin = new ModifierThemeBin("all others");
        }

        public Table Table { get { return layer.Table; } }
        public ModifierThemeBins Bins { get; private set; }
        public ModifierThemeBin AllOthersBin { get; private set; }
        public DistributionMethod Distribution { get; set; }
        public bool AllowEmptyRanges { get; set; }
        public StylePart ApplyStylePart { get; set; }
        public bool Inflected { get; set; }
        public Color InflectionColor { get; set; }
        public int InflectionIndex { get; set; }
        public double RoundBy { get; set; }
        public bool Rounding { get { return RoundBy != 0; } }
        public SizeSpreadMethod SizeSpreadBy { get; set; }
        public SpreadByPart SpreadBy { get; set; }
        public void Recompute() { }
        public void RecomputeBins() { }
        public void RecomputeStyles() { }
    }

    public class IndividualValueTheme : FeatureStyleModifier, IModifierTheme
    {
        readonly FeatureLayer layer;

        public IndividualValueTheme(FeatureLayer layer, string expression, string alias) : base(alias)
        {
            this.layer = layer;
            // This stub starts with no bins, while the library makes one bin for each distinct
            // value of the expression in the layer's table.
            Bins = new ModifierThemeBins(new ModifierThemeBin[0]);
            AllOthersBin = new ModifierThemeBin("all others");
            ModelStyle = new CompositeStyle();
        }

        public Table Table { get { return layer.Table; } }
        public ModifierThemeBins Bins { get; private set; }
        public ModifierThemeBin AllOthersBin { get; private set; }
        public CompositeStyle ModelStyle { get; private set; }
        public void RecomputeStyles() { }
    }

    public class MultiVariableThemeCategory
    {
        internal MultiVariableThemeCategory(string expression) { Expression = expression; LegendRow = new LegendRow(expression); }
        public string Expression { get; private set; }
        public BaseInterior FillStyle { get; set; }
        public LegendRow LegendRow { get; private set; }
    }

    public class MultiVariableThemeCategories : IEnumerable<MultiVariableThemeCategory>
    {
        readonly List<MultiVariableThemeCategory> list;
        internal MultiVariableThemeCategories(IEnumerable<string> expressions) { list = expressions.Select(e => new MultiVariableThemeCategory(e)).ToList(); }
        public int Count { get { return list.Count; } }
        public MultiVariableThemeCategory this[int index] { get { return list[index]; } }
        public IEnumerator<MultiVariableThemeCategory> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    public class PieTheme : ITheme
    {
        public PieTheme(Table table, params string[] expressions) { Table = table; Categories = new MultiVariableThemeCategories(expressions); }
        public Table Table { get; private set; }
        public MultiVariableThemeCategories Categories { get; private set; }
        public BaseLineStyle BorderLineStyle { get; set; }
        public bool Clockwise { get; set; }
        public double DataValueAtSize { get; set; }
        public GraduateSizeBy GraduateSizeBy { get; set; }
        public bool Graduated { get; set; }
        public bool Half { get; set; }
        public Orientation Orientation { get; set; }
        public PaperSize Size { get; set; }
        public short StartAngle { get; set; }
        public object Clone() { return MemberwiseClone(); }

        public void Apply(PieTheme theme)
        {
            BorderLineStyle = theme.BorderLineStyle; Clockwise = theme.Clockwise; DataValueAtSize = theme.DataValueAtSize;
            GraduateSizeBy = theme.GraduateSizeBy; Graduated = theme.Graduated; Half = theme.Half; Orientation = theme.Orientation;
            Size = theme.Size; StartAngle = theme.StartAngle;
            for (int i = 0; i < Math.Min(Categories.Count, theme.Categories.Count); i++) Categories[i].FillStyle = theme.Categories[i].FillStyle;
        }
    }

    public class DotDensityTheme : FeatureStyleModifier, ITheme
    {
        Color dotColor;
        DotDensitySize dotSize;
        double valuePerDot;

        public DotDensityTheme(Table table, string expression) : base(null) { Table = table; LegendRow = new LegendRow(expression); }
        public Table Table { get; private set; }
        public LegendRow LegendRow { get; private set; }
        public event EventHandler Changed;
        public Color DotColor { get { return dotColor; } set { dotColor = value; OnChanged(); } }
        public DotDensitySize DotSize { get { return dotSize; } set { dotSize = value; OnChanged(); } }
        public double ValuePerDot { get { return valuePerDot; } set { valuePerDot = value; OnChanged(); } }
        public object Clone() { DotDensityTheme copy = (DotDensityTheme)MemberwiseClone(); copy.Changed = null; return copy; }

        public void Apply(DotDensityTheme theme)
        {
            dotColor = theme.DotColor; dotSize = theme.DotSize; valuePerDot = theme.ValuePerDot;
            OnChanged();
        }

        void OnChanged() { if (Changed != null) Changed(this, EventArgs.Empty); }
    }
}
