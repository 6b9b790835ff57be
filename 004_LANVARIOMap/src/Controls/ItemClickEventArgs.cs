using System;
using MapInfo.Geometry;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// The legend item that was clicked: layer alias, item name and the kind of legend entry.
    /// </summary>
    public class ItemClickEventArgs : EventArgs
    {
        public string Alias { get; set; }

        public string Name { get; set; }

        public GeometryType Type { get; set; }
    }
}
