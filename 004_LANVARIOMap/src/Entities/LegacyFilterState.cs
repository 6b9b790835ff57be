/*
 * Holds one filter's settings, a name, path, type and module string, and prints them between Begin
 * and End marker lines for debugging.
 */
using System;

namespace LANVARIO.Map.Entities
{
    public class LegacyFilterState : IDisposable
    {
        public string SettingsName { get; set; }

        public string FilterName { get; set; }

        /// <summary>
        /// LegacyMapInfo.GetAssessmentAreaList takes the file name without extension from this
        /// value as an assessment area name.
        /// </summary>
        public string Path { get; set; }

        public string LARType { get; set; }

        public string ModuleName { get; set; }

        /// <summary>
        /// Writes nothing when SettingsName is null or empty; null string values print as empty
        /// text after the equals sign.
        /// </summary>
        public void DebugSettings()
        {
            if (string.IsNullOrEmpty(SettingsName))
            {
                return;
            }

            Console.WriteLine("");
            Console.WriteLine(">>>>> FilterState Settings <<<<<");
            Console.WriteLine(SettingsName + " Begin");
            Console.WriteLine("FilterName=" + FilterName);
            Console.WriteLine("Path=" + Path);
            Console.WriteLine("LARType=" + LARType);
            Console.WriteLine("ModuleName=" + ModuleName);
            Console.WriteLine(SettingsName + " End");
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
