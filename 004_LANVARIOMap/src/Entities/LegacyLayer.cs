/*
 * Describes one map layer: its map and layer names, zoom range, tag and feature type, the label,
 * edit, select and visibility switches, and an optional style. DebugSettings prints these values
 * one per line and then, when StyleSettings is set, hands over to LegacyStyle.DebugSettings for
 * the nested symbol, line, region and text parts. LegacyLayerInfo holds a list of these and prints
 * each in turn.
 */
using System;
using LANVARIO.Map.Manager;

namespace LANVARIO.Map.Entities
{
    public class LegacyLayer : IDisposable
    {
        public string SettingsName { get; set; }
        public string MapName { get; set; }
        public string LayerName { get; set; }
        public bool ZoomLayer { get; set; }
        public double ZoomMax { get; set; }
        public double ZoomMin { get; set; }
        public LegacyTagType Tag { get; set; }
        public LegacyFeatureType FeatureType { get; set; }
        public bool AutoLabel { get; set; }
        public bool Editable { get; set; }
        public bool Selectable { get; set; }
        public bool Visible { get; set; }
        public bool StyleOverride { get; set; }
        /// <summary>
        /// A public field rather than a property; it may be null, and DebugSettings checks for that
        /// before printing the nested style.
        /// </summary>
        public LegacyStyle StyleSettings;

        /// <summary>
        /// Enum and bool values print through ToString, so enums appear by member name and bools as
        /// True or False.
        /// </summary>
        public void DebugSettings()
        {
            if (string.IsNullOrEmpty(SettingsName))
            {
                return;
            }

            Console.WriteLine("");
            Console.WriteLine(">>>>> Layer Settings <<<<<");
            Console.WriteLine(SettingsName);
            Console.WriteLine("MapName=" + MapName);
            Console.WriteLine("LayerName=" + LayerName);
            Console.WriteLine("ZoomLayer=" + ZoomLayer.ToString());
            Console.WriteLine("ZoomMax=" + ZoomMax.ToString());
            Console.WriteLine("ZoomMin=" + ZoomMin.ToString());
            Console.WriteLine("Tag=" + Tag.ToString());
            Console.WriteLine("FeatureType=" + FeatureType.ToString());
            Console.WriteLine("AutoLabel=" + AutoLabel.ToString());
            Console.WriteLine("Editable=" + Editable.ToString());
            Console.WriteLine("Selectable=" + Selectable.ToString());
            Console.WriteLine("Visible=" + Visible.ToString());
            Console.WriteLine("StyleOverride=" + StyleOverride.ToString());
            if (StyleSettings != null)
            {
                StyleSettings.DebugSettings();
            }
        }

        private bool disposed = false;

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            this.disposed = true;
        }
    }
}
