/*
 * Groups a list of LegacyLayer entries with a stored layer count and prints them all for
 * debugging.
 */
using System;
using System.Collections.Generic;
using LANVARIO.Map.Manager;

namespace LANVARIO.Map.Entities
{
    public class LegacyLayerInfo : IDisposable
    {
        public string SettingsName { get; set; }
        /// <summary>
        /// Set separately from Layers; nothing here keeps it equal to Layers.Count.
        /// </summary>
        public int TotalLayers { get; set; }
        public List<LegacyLayer> Layers;

        public LegacyLayerInfo()
        {
            // Starts as an empty list so DebugSettings can loop over it before any layer is added.
            Layers = new List<LegacyLayer>();
        }

        /// <summary>
        /// Prints its own header and count, then each layer's DebugSettings, which stays silent for
        /// layers without a SettingsName.
        /// </summary>
        public void DebugSettings()
        {
            if (string.IsNullOrEmpty(SettingsName))
            {
                return;
            }

            Console.WriteLine("");
            Console.WriteLine(">>>>> LayerInfo Settings <<<<<");
            Console.WriteLine(SettingsName);
            Console.WriteLine("TotalLayers=" + TotalLayers.ToString());
            foreach (LegacyLayer temp in Layers)
            {
                temp.DebugSettings();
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
