// Stand-in for the GIS engine that 004 is written against: its map tools (namespace MapInfo.Tools).
// A plain stand-in that lets the project's code run, written from 004's calls alone. What it does:
// a map control's tool set holds the tools added to it under their names and their properties, and
// raises Activated when a tool is made the left-button tool; layer filters include what they are
// told to. What it doesn't do: no tool reacts to the mouse, so FeatureSelected and Used are never
// raised, and there are no built-in tools.
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Styles;

namespace MapInfo.Tools
{
    /// <summary>
    /// Each MapTools starts with default property objects: the selectable-layer filter takes in
    /// every layer, while the editable and insertion filters take in none until SetExplicitInclude
    /// sets a choice for a given layer. A SelectPointMapTool copies its selectable filter from the
    /// select properties it is built with, or gets null when they are of another type. Setting
    /// LeftButtonTool raises Activated on every set, even for the same name or for one never added.
    /// CurrentTool, like the indexer, gives null when the name is null or missing.
    /// </summary>
    public enum DeleteDuplicateNodesMode { }
    public enum EditMode { }
    public enum MoveDuplicateNodesMode { }
    public enum ToolStatus { From, To, Done, Cancel }

    public interface IViewer { }
    public interface IMapToolProperties { }
    public interface IMouseToolProperties { }
    public interface ISelectMapToolProperties { }

    class ToolProperties : IMapToolProperties, IMouseToolProperties { }

    public class ToolFilter : IMapLayerFilter
    {
        readonly Func<IMapLayer, bool> filter;
        readonly Dictionary<IMapLayer, bool> explicitInclude = new Dictionary<IMapLayer, bool>();
        internal ToolFilter(Func<IMapLayer, bool> filter) { this.filter = filter; }
        public void SetExplicitInclude(IMapLayer layer, bool include) { explicitInclude[layer] = include; }

        public bool IncludeLayer(IMapLayer layer)
        {
            bool include;
            return explicitInclude.TryGetValue(layer, out include) ? include : filter(layer);
        }
    }

    public class SelectMapToolProperties : ISelectMapToolProperties
    {
        public SelectMapToolProperties(IMapLayerFilter selectableLayerFilter, IMapLayerFilter editableLayerFilter, Selection selection, EditMode editMode,
            bool dynamicSelectionEnabled, bool labelsAreEditable, MoveDuplicateNodesMode moveDuplicateNodesMode, DeleteDuplicateNodesMode deleteDuplicateNodesMode)
        {
            SelectableLayerFilter = selectableLayerFilter; EditableLayerFilter = editableLayerFilter; Selection = selection; EditMode = editMode;
            DynamicSelectionEnabled = dynamicSelectionEnabled; LabelsAreEditable = labelsAreEditable;
            MoveDuplicateNodesMode = moveDuplicateNodesMode; DeleteDuplicateNodesMode = deleteDuplicateNodesMode;
        }

        internal IMapLayerFilter SelectableLayerFilter;
        public IMapLayerFilter EditableLayerFilter { get; private set; }
        public Selection Selection { get; private set; }
        public EditMode EditMode { get; private set; }
        public bool DynamicSelectionEnabled { get; private set; }
        public bool LabelsAreEditable { get; private set; }
        public MoveDuplicateNodesMode MoveDuplicateNodesMode { get; private set; }
        public DeleteDuplicateNodesMode DeleteDuplicateNodesMode { get; private set; }
    }

    public class AddMapToolProperties
    {
        internal AddMapToolProperties() { InsertionLayerFilter = new ToolFilter(layer => false); }
        public CompositeStyle CompositeStyle { get; set; }
        public IMapLayerFilter InsertionLayerFilter { get; private set; }
    }

    public abstract class MapTool
    {
        internal Cursor[] Cursors;
        public void SetCursors(Cursor cursor, Cursor activeCursor, Cursor modifierCursor) { Cursors = new[] { cursor, activeCursor, modifierCursor }; }
    }

    public abstract class AddMapTool : MapTool { }

    public class SelectMapTool : MapTool
    {
        public bool InfoTipsEnabled { get; set; }
        public bool UseDefaultInfoTipsEnabled { get; set; }
    }

    public class SelectPointMapTool : SelectMapTool
    {
        public SelectPointMapTool(IViewer viewer, int handle, MapTools tools, IMouseToolProperties mouseToolProperties,
            IMapToolProperties mapToolProperties, ISelectMapToolProperties selectMapToolProperties)
        {
            SelectMapToolProperties properties = selectMapToolProperties as SelectMapToolProperties;
            SelectableLayerFilter = properties == null ? null : properties.SelectableLayerFilter;
        }

        public IMapLayerFilter SelectableLayerFilter { get; private set; }
    }

    public class CustomPolylineMapTool : MapTool
    {
        public CustomPolylineMapTool(bool a, bool b, bool c, IViewer viewer, int handle, MapTools tools,
            IMouseToolProperties mouseToolProperties, IMapToolProperties mapToolProperties) { }
    }

    public delegate void ToolActivatedEventHandler(object sender, ToolActivatedEventArgs e);
    public delegate void FeatureSelectedEventHandler(object sender, FeatureSelectedEventArgs e);
    public delegate void ToolUsedEventHandler(object sender, ToolUsedEventArgs e);

    public class ToolActivatedEventArgs : EventArgs
    {
        internal ToolActivatedEventArgs(string toolName) { ToolName = toolName; }
        public string ToolName { get; private set; }
    }

    public class FeatureSelectedEventArgs : EventArgs
    {
        FeatureSelectedEventArgs() { }
        public string ToolName { get; private set; }
    }

    public class ToolUsedEventArgs : EventArgs
    {
        ToolUsedEventArgs() { }
        public string ToolName { get; private set; }
        public ToolStatus ToolStatus { get; private set; }
        public DPoint MapCoordinate { get; private set; }
    }

    public class MapTools
    {
        readonly Dictionary<string, MapTool> tools = new Dictionary<string, MapTool>();
        string leftButtonTool;

        internal MapTools()
        {
            ToolProperties properties = new ToolProperties();
            MapToolProperties = properties;
            MouseToolProperties = properties;
            AddMapToolProperties = new AddMapToolProperties();
            SelectMapToolProperties = new SelectMapToolProperties(new ToolFilter(layer => true), new ToolFilter(layer => false),
                Session.Current.Selections.DefaultSelection, default(EditMode), false, false, default(MoveDuplicateNodesMode), default(DeleteDuplicateNodesMode));
        }

        public IMapToolProperties MapToolProperties { get; private set; }
        public IMouseToolProperties MouseToolProperties { get; private set; }
        public AddMapToolProperties AddMapToolProperties { get; private set; }
        public SelectMapToolProperties SelectMapToolProperties { get; private set; }
        public event ToolActivatedEventHandler Activated;
        public event FeatureSelectedEventHandler FeatureSelected { add { } remove { } }
        public event ToolUsedEventHandler Used { add { } remove { } }
        public void Add(string name, MapTool tool) { tools[name] = tool; }
        public bool ContainsKey(string name) { return tools.ContainsKey(name); }
        public MapTool CurrentTool { get { return this[leftButtonTool]; } }

        public MapTool this[string name]
        {
            get { MapTool tool; return name != null && tools.TryGetValue(name, out tool) ? tool : null; }
        }

        public string LeftButtonTool
        {
            get { return leftButtonTool; }
            set
            {
                leftButtonTool = value;
                if (Activated != null) Activated(this, new ToolActivatedEventArgs(value));
            }
        }
    }
}
