/*
 * Top of the manual label tree: a list of LegacyManualLabelLayer entries, each holding its own
 * LegacyManualLabel list, printed in that nesting order by DebugSettings.
 */
using System;
using System.Collections.Generic;

namespace LANVARIO.Map.Entities
{
    public class LegacyManualLabelValue : IDisposable
    {
        public string SettingsName { get; set; }

        /// <summary>
        /// Set by callers and not derived from Layers.
        /// </summary>
        public int TotalLayer { get; set; }

        public List<LegacyManualLabelLayer> Layers;

        /// <summary>
        /// Starts with an empty list so DebugSettings can loop over it when no layers were added.
        /// </summary>
        public LegacyManualLabelValue()
        {
            Layers = new List<LegacyManualLabelLayer>();
        }

        public void DebugSettings()
        {
            if (string.IsNullOrEmpty(SettingsName))
            {
                return;
            }

            Console.WriteLine("");
            Console.WriteLine(">>>>> ManualLabelValue Settings <<<<<");
            Console.WriteLine(SettingsName);
            Console.WriteLine("TotalLayer=" + TotalLayer.ToString());
            foreach (LegacyManualLabelLayer temp in Layers)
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
