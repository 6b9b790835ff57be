/*
 * Bundles up to four style parts, symbol, line, region and text, under one SettingsName, and any
 * part may be null. DebugSettings prints its header and then each present part in that fixed
 * order, and LegacyLayer calls it for its StyleSettings.
 */
using System;

namespace LANVARIO.Map.Entities
{
    public class LegacyStyle : IDisposable
    {
        public string SettingsName { get; set; }
        public LegacyStyleSymbol SymbolSettings;
        public LegacyStyleLine LineSettings;
        public LegacyStyleRegion RegionSettings;
        public LegacyStyleText TextSettings;

        /// <summary>
        /// Each part's own DebugSettings also needs its own SettingsName, so a part can be present
        /// yet print nothing.
        /// </summary>
        public void DebugSettings()
        {
            if (string.IsNullOrEmpty(SettingsName))
            {
                return;
            }

            Console.WriteLine("");
            Console.WriteLine(">>>>> LayerStyle Settings <<<<<");
            Console.WriteLine(SettingsName);
            if (SymbolSettings != null)
            {
                SymbolSettings.DebugSettings();
            }
            if (LineSettings != null)
            {
                LineSettings.DebugSettings();
            }
            if (RegionSettings != null)
            {
                RegionSettings.DebugSettings();
            }
            if (TextSettings != null)
            {
                TextSettings.DebugSettings();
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
