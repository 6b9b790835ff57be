/*
 * Holds a named numeric range, a minimum and a maximum, and can print it to the console for
 * debugging.
 */
using System;
using LANVARIO.Map.Manager;

namespace LANVARIO.Map.Entities
{
    public class LegacyCustomRange : IDisposable
    {
        public string SettingsName { get; set; }

        public double Min { get; set; }

        public double Max { get; set; }

        /// <summary>
        /// Prints nothing when SettingsName is null or empty; otherwise writes a blank line, a
        /// header and two lines prefixed with SettingsName, e.g. Foo with Min 1 gives Foo_Min=1.
        /// </summary>
        public void DebugSettings()
        {
            if (string.IsNullOrEmpty(SettingsName))
            {
                return;
            }

            Console.WriteLine("");
            Console.WriteLine(">>>>> CustomRange Settings <<<<<");
            Console.WriteLine(SettingsName + "_Min=" + Min.ToString());
            Console.WriteLine(SettingsName + "_Max=" + Max.ToString());
        }

        private bool disposed = false;

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Only marks the object as disposed; the disposing argument is not consulted.
        /// </summary>
        private void Dispose(bool disposing)
        {
            this.disposed = true;
        }
    }
}
