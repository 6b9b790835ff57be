/*
 * Groups the manual labels for one layer, named by LayerName, with a stored label count;
 * LegacyManualLabelValue in turn holds a list of these.
 */
using System;
using System.Collections.Generic;

namespace LANVARIO.Map.Entities
{
    public class LegacyManualLabelLayer : IDisposable
    {
        public string SettingsName { get; set; }

        /// <summary>
        /// Stored separately from Labels and not checked against Labels.Count.
        /// </summary>
        public int TotalLabels { get; set; }

        public string LayerName { get; set; }

        public List<LegacyManualLabel> Labels;
        
        public LegacyManualLabelLayer()
        {
            Labels = new List<LegacyManualLabel>();
        }

        /// <summary>
        /// Prints the count and layer name, then each label in list order; labels without a
        /// SettingsName print nothing.
        /// </summary>
        public void DebugSettings()
        {
            if (string.IsNullOrEmpty(SettingsName))
            {
                return;
            }

            Console.WriteLine("");
            Console.WriteLine(">>>>> ManualLabelLayer Settings <<<<<");
            Console.WriteLine(SettingsName);
            Console.WriteLine("TotalLabels=" + TotalLabels.ToString());
            Console.WriteLine("LayerName=" + LayerName);
            foreach (LegacyManualLabel temp in Labels)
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
