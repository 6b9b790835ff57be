/*
 * Holds custom label settings: a list of map variables, visibility and value-only flags, and an
 * optional text style. DebugSettings prints them to the console when the record is named.
 */
using System;
using System.Collections.Generic;

namespace LANVARIO.Map.Entities
{
    public class LegacyCustLabel : IDisposable
    {
        private bool disposed = false;

        /// <summary>
        /// A collection that contains a list of map variables
        /// </summary>
        public List<LegacyMapVar> MapVars;

        /// <summary>
        /// Text style
        /// </summary>
        public LegacyStyle StyleSettings;

        public string SettingsName { get ; set ; }

        public int TotalMapVars { get ; set ; }

        public bool MapVarsExist { get ; set ; }

        public bool Visible { get ; set ; }

        public bool ValueOnly { get ; set ; }

        public bool StyleOverride { get ; set ; }

        /// <summary>
        /// MapVars starts empty, while StyleSettings stays null until it is assigned.
        /// </summary>
        public LegacyCustLabel()
        {
            this.MapVars = new List<LegacyMapVar>();
        }

		public void DebugSettings()
		{
			if (string.IsNullOrEmpty(SettingsName))
				return;
			
			Console.WriteLine("");
			Console.WriteLine(">>>>> rangedTheme Settings <<<<<");
			Console.WriteLine(SettingsName);
			
			// The stored TotalMapVars is printed before each map variable's own output, then come
			// the flags, and the style is printed last if one is set.
			Console.WriteLine("TotalMapVars=" + TotalMapVars.ToString());
			foreach(LegacyMapVar mapVar in this.MapVars)
			{
				mapVar.DebugSettings();
			}
			
			Console.WriteLine("MapVarsExist=" + MapVarsExist.ToString());
			Console.WriteLine("Visible=" + Visible.ToString());
			Console.WriteLine("ValueOnly=" + ValueOnly.ToString());
			Console.WriteLine("StyleOverride=" + StyleOverride.ToString());
			
			if (StyleSettings != null)
				StyleSettings.DebugSettings();
		}

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }
    }
}
