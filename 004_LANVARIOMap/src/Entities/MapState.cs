using System.Collections.Generic;
using System.Text;
using LANVARIO.Map.Controls;
using MapInfo.Geometry;
using MapInfo.Mapping;
using WKFS.Wiz.Context;

namespace LANVARIO.Map.Entities
{
    /// <summary>
    /// State shared by the map control, its dialogs and managers for the life of the process.
    /// </summary>
    public static class MapState
    {
        /// <summary>
        /// Set by the host through MapControl.CurrentUser.
        /// </summary>
        public static UserInfo CurrentUser { get; set; }

        /// <summary>
        /// Name of the "select a layer" link whose data tree is open.
        /// </summary>
        public static string CurrentType { get; set; }

        public static TriStateTreeNode CurrentSelectedNode { get; set; }

        public static TriStateTreeNode LayerpreferanceDefaultNode { get; set; }

        /// <summary>
        /// Aliases of the label sources that are auto-labelled.
        /// </summary>
        public static Dictionary<string, bool> AutoLabelLayerList = new Dictionary<string, bool>();

        /// <summary>
        /// Layers of the default map, in their order on the map.
        /// </summary>
        public static List<IMapLayer> DefaultMapLayer1 = new List<IMapLayer>();

        /// <summary>
        /// Layer names checked in the layer control.
        /// </summary>
        public static Dictionary<string, string> MapLayerControl_LookupTable = new Dictionary<string, string>();

        /// <summary>
        /// Extent of the last selection or default view, to which the map zooms back.
        /// </summary>
        public static Envelope currentResultSetFeatureCollection;

        public static List<TriStateTreeNode> treeNodeListForCurrentFileDataSet = new List<TriStateTreeNode>();

        public static List<TriStateTreeNode> treeNodeListForCurrentFileInPie = new List<TriStateTreeNode>();

        /// <summary>
        /// Text of serialized settings to bytes, UTF-8.
        /// </summary>
        public static byte[] StringToUTF8ByteArray(string text)
        {
            return Encoding.UTF8.GetBytes(text);
        }

        /// <summary>
        /// Serialized settings bytes to text, UTF-8.
        /// </summary>
        public static string UTF8ByteArrayToString(byte[] bytes)
        {
            return Encoding.UTF8.GetString(bytes);
        }
    }
}
