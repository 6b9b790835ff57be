// Stand-in for the GIS engine that 004 is written against: its data side (namespaces MapInfo.Data,
// MapInfo.Engine, MapInfo.FeatureProcessing, MapInfo.Persistence). It is a plain stand-in that
// lets the project's code run, written from 004's calls alone. What it does: the session's catalog
// holds the tables that are opened or created and finds them by alias, then by name; a table holds
// the features inserted into it, gives each a key and raises RowInsertedEvent; selections hold the
// result sets added to them; a workspace is saved as a small XML list of the map's view and feature
// layers and loaded back. What it doesn't do: it reads no map file (a table opened from a path is
// empty), and it runs no query: MI SQL commands and catalog searches return an empty result of the
// right type.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Styles;

namespace MapInfo.Data
{
    public enum ConnectionMethod { FilePath }
    public enum ContainsType { Centroid }
    public enum MIDbType { Char, String, Int, Double, FeatureGeometry, Style }
    public struct Date { }
    public struct Time { }
    public class MIException : Exception { }

    public class Key
    {
        internal Key(string value) { Value = value; }
        public string Value { get; private set; }
        public override bool Equals(object obj) { return obj is Key && ((Key)obj).Value == Value; }
        public override int GetHashCode() { return Value.GetHashCode(); }
    }

    public class Column
    {
        public Column() { }
        public Column(string alias, MIDbType dataType) { Alias = alias; DataType = dataType; }
        public string Alias { get; set; }
        public MIDbType DataType { get; set; }
        public int Width { get; set; }
        public Column Clone() { return (Column)MemberwiseClone(); }
        public override string ToString() { return Alias; }
    }

    public class GeometryColumn : Column
    {
        public GeometryColumn(CoordSys coordSys) : base("Obj", MIDbType.FeatureGeometry) { }
        public GeometryType PredominantGeometryType { get; internal set; }
    }

    public class Columns : IEnumerable
    {
        readonly List<Column> list = new List<Column>();
        public void Add(Column column) { list.Add(column); }
        public void Insert(int index, Column column) { list.Insert(index, column); }
        public Column this[int index] { get { return list[index]; } }
        public Column this[string alias] { get { return list.Find(c => string.Equals(c.Alias, alias, StringComparison.OrdinalIgnoreCase)); } }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    public static class ColumnFactory
    {
        public static Column CreateFeatureGeometryColumn(CoordSys coordSys) { return new GeometryColumn(coordSys); }
        public static Column CreateStyleColumn() { return new Column("MI_Style", MIDbType.Style); }
        public static Column CreateIndexedStringColumn(string alias, int width) { return CreateStringColumn(alias, width); }
        public static Column CreateStringColumn(string alias, int width) { return new Column(alias, MIDbType.String) { Width = width }; }
        public static Column CreateIndexedDoubleColumn(string alias) { return new Column(alias, MIDbType.Double); }
        public static Column CreateIntColumn(string alias) { return new Column(alias, MIDbType.Int); }
    }

    public class TableInfo
    {
        internal TableInfo(string alias) { Alias = alias; Description = alias; Columns = new Columns(); }
        public string Alias { get; private set; }
        public Columns Columns { get; private set; }
        public string Description { get; set; }
        public bool Temporary { get; set; }
    }

    public class TableInfoMemTable : TableInfo { public TableInfoMemTable(string alias) : base(alias) { } }

    public class TableInfoNative : TableInfo
    {
        public TableInfoNative(string alias) : base(alias) { }
        internal string TablePath;
    }

    public class TableInfoAdoNet : TableInfo, IDisposable
    {
        public TableInfoAdoNet(string alias) : base(alias) { }
        public DataTable DataTable { get; set; }
        public bool ReadOnly { get; set; }
        public void Dispose() { DataTable = null; }
    }

    public static class TableInfoFactory
    {
        public static TableInfo CreateTemp(string alias, CoordSys coordSys)
        {
            TableInfo info = new TableInfoMemTable(alias) { Temporary = true };
            info.Columns.Add(ColumnFactory.CreateFeatureGeometryColumn(coordSys));
            info.Columns.Add(ColumnFactory.CreateStyleColumn());
            return info;
        }
    }

    public class CustomPropertyCollection
    {
        readonly Dictionary<string, object> values = new Dictionary<string, object>();
        public object this[string name]
        {
            get { object value; values.TryGetValue(name, out value); return value; }
            set { values[name] = value; }
        }
    }

    public class Feature
    {
        readonly Dictionary<string, object> values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        readonly Columns columns;

        public Feature(Columns columns) { this.columns = columns; }

        public Feature(FeatureGeometry geometry, Style style)
        {
            columns = new Columns();
            columns.Add(ColumnFactory.CreateFeatureGeometryColumn(geometry == null ? null : geometry.CoordSys));
            columns.Add(ColumnFactory.CreateStyleColumn());
            Geometry = geometry;
            Style = style;
        }

        internal Feature(Table table, Feature source)
        {
            Table = table;
            columns = table.TableInfo.Columns;
            foreach (KeyValuePair<string, object> pair in source.values) values[pair.Key] = pair.Value;
        }

        internal Table Table;
        public Columns Columns { get { return columns; } }
        public Key Key { get; internal set; }
        public bool Edited { get; set; }
        public FeatureGeometry Geometry { get { return this["Obj"] as FeatureGeometry; } set { this["Obj"] = value; } }
        public Style Style { get { return this["MI_Style"] as Style; } set { this["MI_Style"] = value; } }

        public object this[string column]
        {
            get { object value; values.TryGetValue(column, out value); return value; }
            set { values[column] = value; }
        }

        public object this[int index] { get { return this[columns[index].Alias]; } set { this[columns[index].Alias] = value; } }

        public void Update() { if (Table != null) Table.UpdateFeature(this); }

        internal void CopyFrom(Feature source)
        {
            if (source == this) return;
            values.Clear();
            foreach (KeyValuePair<string, object> pair in source.values) values[pair.Key] = pair.Value;
        }
    }

    public interface IFeatureCollection : IEnumerable
    {
        int Count { get; }
        Feature this[int index] { get; }
        void Clear();
    }

    public interface IFeatureEnumerator : IEnumerator, IEnumerable { }

    public interface IResultSetFeatureCollection : IFeatureCollection
    {
        string Alias { get; }
        Table BaseTable { get; }
        Table Table { get; }
        Envelope Envelope { get; }
        bool Contains(Feature feature);
        IFeatureEnumerator GetFeatureEnumerator();
        void Close();
    }

    public interface IDynamicFeatureCollection : IFeatureCollection { }

    class ResultSet : IResultSetFeatureCollection, IDynamicFeatureCollection
    {
        readonly List<Feature> features;

        internal ResultSet(Table table, IEnumerable features)
        {
            Table = table;
            this.features = features.Cast<Feature>().ToList();
        }

        public string Alias { get { return Table == null ? "Query" : Table.Alias; } }
        public Table BaseTable { get { return Table; } }
        public Table Table { get; private set; }
        public int Count { get { return features.Count; } }
        public Feature this[int index] { get { return features[index]; } }
        public void Clear() { features.Clear(); }
        public void Close() { features.Clear(); }
        public bool Contains(Feature feature) { return features.Contains(feature); }
        public IEnumerator GetEnumerator() { return features.GetEnumerator(); }
        public IFeatureEnumerator GetFeatureEnumerator() { return new FeatureEnumerator(features); }

        public Envelope Envelope
        {
            get
            {
                List<FeatureGeometry> shapes = features.Select(f => f.Geometry).Where(g => g != null).ToList();
                if (shapes.Count == 0) return null;
                return new Envelope(shapes[0].CoordSys, DRect.Union(shapes.Select(g => g.Bounds)));
            }
        }
    }

    class FeatureEnumerator : IFeatureEnumerator
    {
        readonly List<Feature> features;
        int position = -1;
        internal FeatureEnumerator(List<Feature> features) { this.features = features; }
        public object Current { get { return features[position]; } }
        public bool MoveNext() { return ++position < features.Count; }
        public void Reset() { position = -1; }
        public IEnumerator GetEnumerator() { return this; }
    }

    public delegate void RowInsertedEventHandler(object sender, RowInsertedTableEventArgs e);

    public class RowInsertedTableEventArgs : EventArgs
    {
        internal RowInsertedTableEventArgs(Key key) { Key = key; }
        public Key Key { get; private set; }
    }

    public class Table : IFeatureCollection
    {
        readonly List<Feature> rows = new List<Feature>();
        int lastKey;

        internal Table(TableInfo tableInfo)
        {
            TableInfo = tableInfo;
            IsOpen = true;
            CustomProperties = new CustomPropertyCollection();
        }

        public string Alias { get { return TableInfo.Alias; } }
        public TableInfo TableInfo { get; private set; }
        public bool IsOpen { get; private set; }
        public CustomPropertyCollection CustomProperties { get; private set; }
        public event RowInsertedEventHandler RowInsertedEvent;
        public int Count { get { return rows.Count; } }
        public Feature this[int index] { get { return rows[index]; } }
        public IEnumerator GetEnumerator() { return rows.ToList().GetEnumerator(); }

        public Key InsertFeature(Feature feature)
        {
            Feature row = new Feature(this, feature) { Key = new Key((++lastKey).ToString()) };
            rows.Add(row);
            if (RowInsertedEvent != null) RowInsertedEvent(this, new RowInsertedTableEventArgs(row.Key));
            return row.Key;
        }

        public void InsertFeatures(IFeatureCollection features)
        {
            foreach (Feature feature in features.Cast<Feature>().ToList()) InsertFeature(feature);
        }

        public void UpdateFeature(Feature feature) { UpdateFeature(feature.Key, feature, false); }

        public void UpdateFeature(Key key, Feature feature, bool edited)
        {
            Feature row = rows.Find(r => r.Key.Equals(key));
            if (row != null) row.CopyFrom(feature);
        }

        public void DeleteFeature(Key key) { rows.RemoveAll(r => r.Key.Equals(key)); }
        public void Clear() { rows.Clear(); }

        public void Close()
        {
            IsOpen = false;
            MapInfo.Engine.Session.Current.Catalog.Remove(this);
        }
    }

    public class NamedConnectionInfo
    {
        public NamedConnectionInfo(string name, ConnectionMethod method, string path) { Name = name; Path = path; }
        internal string Name, Path;
    }

    public class NamedConnectionInfoCollection
    {
        readonly Dictionary<string, NamedConnectionInfo> connections = new Dictionary<string, NamedConnectionInfo>();
        public void Add(string name, NamedConnectionInfo info) { connections[name] = info; }
        public void Clear() { connections.Clear(); }
    }

    public class Catalog : IEnumerable
    {
        readonly List<Table> tables = new List<Table>();
        internal Catalog() { NamedConnections = new NamedConnectionInfoCollection(); }

        public NamedConnectionInfoCollection NamedConnections { get; private set; }
        public IEnumerator GetEnumerator() { return tables.ToList().GetEnumerator(); }
        public Table GetTable(string alias) { return Named.Find(tables, alias, t => t.Alias, t => t.TableInfo.Description); }
        Table ByAlias(string alias) { return tables.Find(t => string.Equals(t.Alias, alias, StringComparison.OrdinalIgnoreCase)); }

        // A table takes the place of an open one of the same alias.
        public Table CreateTable(TableInfo tableInfo)
        {
            CloseTable(tableInfo.Alias);
            Table table = new Table(tableInfo);
            tables.Add(table);
            return table;
        }

        public Table OpenTable(TableInfo tableInfo) { return CreateTable(tableInfo); }

        public Table OpenTable(string path)
        {
            string name = path.Substring(path.LastIndexOfAny(new[] { '\\', '/' }) + 1);
            return OpenTable(path, name.Contains('.') ? name.Substring(0, name.LastIndexOf('.')) : name);
        }

        public Table OpenTable(string path, string alias)
        {
            string name = path.Substring(path.LastIndexOfAny(new[] { '\\', '/' }) + 1);
            TableInfoNative info = new TableInfoNative(alias) { TablePath = path };
            info.Description = name.Contains('.') ? name.Substring(0, name.LastIndexOf('.')) : name;
            info.Columns.Add(ColumnFactory.CreateFeatureGeometryColumn(CoordSys.LongLat));
            info.Columns.Add(ColumnFactory.CreateStyleColumn());
            return CreateTable(info);
        }

        public void CloseTable(string alias)
        {
            Table table = ByAlias(alias);
            if (table != null) table.Close();
        }

        internal void Remove(Table table) { tables.Remove(table); }

        public IResultSetFeatureCollection Search(string alias, SearchInfo searchInfo) { return Search(GetTable(alias), searchInfo); }
        public IResultSetFeatureCollection Search(Table table, SearchInfo searchInfo) { return new ResultSet(table, new Feature[0]); }
        public Feature SearchForFeature(string alias, SearchInfo searchInfo) { return null; }
        public Feature SearchForFeature(Table table, SearchInfo searchInfo) { return null; }
    }

    public class QueryDefinition
    {
        internal readonly List<string> Columns = new List<string>();
        public void SetColumns(params string[] columns) { Columns.Clear(); Columns.AddRange(columns); }
        public void AppendColumns(params string[] columns) { Columns.AddRange(columns); }
    }

    public class SearchInfo
    {
        internal SearchInfo() { QueryDefinition = new QueryDefinition(); }
        public QueryDefinition QueryDefinition { get; private set; }
    }

    public static class SearchInfoFactory
    {
        public static SearchInfo SearchAll() { return new SearchInfo(); }
        public static SearchInfo SearchWhere(string where) { return new SearchInfo(); }
        public static SearchInfo SearchWithinDistance(FeatureGeometry geometry, Distance distance, ContainsType containsType) { return new SearchInfo(); }
        public static SearchInfo SearchWithinFeature(Feature feature, ContainsType containsType) { return new SearchInfo(); }
        public static SearchInfo SearchNearest(Map map, DPoint point, CoordSys coordSys, int pixelTolerance) { return new SearchInfo(); }
    }

    public class MIConnection : IDisposable
    {
        public ConnectionState State { get; private set; }
        public void Open() { State = ConnectionState.Open; }
        public void Close() { State = ConnectionState.Closed; }
        public void Dispose() { Close(); }
        public MICommand CreateCommand() { return new MICommand(null, this); }
    }

    public class MIParameterCollection
    {
        readonly Dictionary<string, object> values = new Dictionary<string, object>();
        public void Add(string name, object value) { values[name] = value; }
    }

    // Commands keep their text and parameters; running one changes nothing and finds nothing.
    public class MICommand : IDisposable
    {
        public MICommand(string commandText, MIConnection connection)
        {
            CommandText = commandText;
            Parameters = new MIParameterCollection();
        }

        public string CommandText { get; set; }
        public MIParameterCollection Parameters { get; private set; }
        public int ExecuteNonQuery() { return 0; }
        public object ExecuteScalar() { return null; }
        public IResultSetFeatureCollection ExecuteFeatureCollection() { return new ResultSet(null, new Feature[0]); }
        public MIDataReader ExecuteReader() { return new MIDataReader(); }
        public void Dispose() { }
    }

    public class MIDataReader
    {
        internal MIDataReader() { }
        public Feature Current { get { return null; } }
        public bool Read() { return false; }
        public void Close() { }
    }
}

namespace MapInfo.Engine
{
    using MapInfo.Data;

    public enum PaperUnit { Pixel }

    public struct PaperSize
    {
        public PaperSize(double width, PaperUnit unit) : this() { Width = width; Unit = unit; }
        public double Width { get; set; }
        public PaperUnit Unit { get; set; }
    }

    public interface ISession
    {
        Catalog Catalog { get; }
        MapFactory MapFactory { get; }
        Selections Selections { get; }
    }

    public class Session : ISession
    {
        static readonly Session current = new Session();
        Session() { Catalog = new Catalog(); MapFactory = new MapFactory(); Selections = new Selections(); }
        public static ISession Current { get { return current; } }
        public Catalog Catalog { get; private set; }
        public MapFactory MapFactory { get; private set; }
        public Selections Selections { get; private set; }
    }

    public class Selections
    {
        internal Selections() { DefaultSelection = new Selection(); }
        public Selection DefaultSelection { get; private set; }
    }

    public class Selection : IEnumerable
    {
        readonly List<IResultSetFeatureCollection> list = new List<IResultSetFeatureCollection>();
        internal Selection() { }
        public int Count { get { return list.Count; } }
        public IResultSetFeatureCollection this[int index] { get { return list[index]; } }
        public void Add(IFeatureCollection features) { list.Add(features as IResultSetFeatureCollection ?? new ResultSet(null, features)); }
        public void Remove(IFeatureCollection features) { list.Remove(features as IResultSetFeatureCollection); }
        public void RemoveAt(int index) { list.RemoveAt(index); }
        public void Clear() { list.Clear(); }
        public IEnumerator GetEnumerator() { return list.ToList().GetEnumerator(); }
    }
}

namespace MapInfo.FeatureProcessing
{
    using MapInfo.Data;

    public class FeatureProcessor
    {
        // The polygons of all the features go into one multipolygon, with the first feature's style.
        public Feature Combine(IFeatureCollection features)
        {
            List<Feature> list = features.Cast<Feature>().ToList();
            List<Ring> rings = list.Select(f => f.Geometry).OfType<MultiPolygon>().SelectMany(m => m.Cast<Polygon>()).Select(p => p.Exterior).ToList();
            CoordSys coordSys = rings.Count > 0 ? rings[0].CoordSys : CoordSys.LongLat;
            return new Feature(new MultiPolygon(coordSys, rings.ToArray()), list.Count > 0 ? list[0].Style : null);
        }
    }
}

namespace MapInfo.Persistence
{
    using MapInfo.Data;
    using MapInfo.Engine;

    // The workspace written here is this stand-in's own small XML: the view, and each feature
    // layer with its table's alias and, for a table opened from a file, its path.
    public class WorkSpacePersistence
    {
        public void Save(Map map, Stream stream)
        {
            XElement root = new XElement("Workspace",
                new XAttribute("x", map.Center.x), new XAttribute("y", map.Center.y),
                new XAttribute("zoom", map.Zoom.Value), new XAttribute("unit", map.Zoom.Unit));
            foreach (FeatureLayer layer in map.Layers.OfType<FeatureLayer>())
            {
                TableInfoNative native = layer.Table.TableInfo as TableInfoNative;
                root.Add(new XElement("Layer", new XAttribute("name", layer.Name), new XAttribute("alias", layer.Alias),
                    new XAttribute("table", layer.Table.Alias), new XAttribute("path", native == null ? "" : native.TablePath ?? ""),
                    new XAttribute("enabled", layer.Enabled)));
            }
            root.Save(stream);
        }
    }

    public class WorkSpaceLoader
    {
        readonly string path;
        public WorkSpaceLoader(string path) { this.path = path; }

        public void Load(Map map)
        {
            XElement root = XElement.Load(path);
            foreach (XElement element in root.Elements("Layer"))
            {
                string alias = (string)element.Attribute("table"), tablePath = (string)element.Attribute("path");
                Table table = Session.Current.Catalog.GetTable(alias)
                    ?? (tablePath.Length > 0 ? Session.Current.Catalog.OpenTable(tablePath, alias) : null);
                if (table == null) continue;
                FeatureLayer layer = new FeatureLayer(table, (string)element.Attribute("name"), (string)element.Attribute("alias"));
                layer.Enabled = (bool)element.Attribute("enabled");
                map.Layers.Insert(map.Layers.Count, layer);
            }
            if (root.Attribute("zoom") == null) return;
            map.SetView(new DPoint((double)root.Attribute("x"), (double)root.Attribute("y")), map.GetDisplayCoordSys(),
                new Distance((double)root.Attribute("zoom"), (DistanceUnit)Enum.Parse(typeof(DistanceUnit), (string)root.Attribute("unit"))));
        }
    }
}
