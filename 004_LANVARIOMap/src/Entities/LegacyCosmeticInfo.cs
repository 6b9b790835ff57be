/*
 * Holds a named list of cosmetic features and a stored feature count. DebugSettings prints the
 * count and then each feature's own output.
 */
using System;
using System.Collections.Generic;

namespace LANVARIO.Map.Entities
{
    public class LegacyCosmeticInfo: IDisposable 
    {
        private bool disposed = false;

        /// <summary>
        /// A collection that contains a list of cosmetic features
        /// </summary>
        public List<LegacyCosmeticFeature> Features;

        public string SettingsName { get ; set ; }

        public int TotalFeatures { get ; set ; }

        public LegacyCosmeticInfo() 
		{
			this.Features = new List<LegacyCosmeticFeature>();
		}

		/// <summary>
		/// TotalFeatures is printed as stored, not from Features.Count. Features with no
		/// SettingsName print nothing under this heading.
		/// </summary>
		public void DebugSettings()
		{
			if (string.IsNullOrEmpty(SettingsName))
				return;
			
			Console.WriteLine("");
			Console.WriteLine(">>>>> ThemeInfo Settings <<<<<");
			Console.WriteLine(SettingsName);
			Console.WriteLine("TotalFeatures=" + TotalFeatures.ToString());
			foreach(LegacyCosmeticFeature feature in this.Features)
			{
				feature.DebugSettings();
			}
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
