/*
 * Holds the branch data settings: geography, sizing method and sizes, name, id, agency and
 * bank-type filters. DebugSettings dumps them to the console for inspection.
 */
using System;

namespace LANVARIO.Map.Entities
{
    public class LegacyBranchData : IDisposable
    {
        private bool disposed = false;

        public string SettingsName { get ; set ; }
        public string GeoString { get; set; }
		public LegacyGeoType GeoType { get; set; }
		public LegacySizeMethod SizeMethod { get; set; }
		public Double Size1 { get; set; }
		public Double Size2 { get; set; }
		public string NameString { get; set; }
		public int NameCategory { get; set; }
		public string IdString { get; set; }
		public int IdCategory { get; set; }
		public string AgencyString { get; set; }
		public string BankTypeString { get; set; }

		/// <summary>
		/// Writes nothing unless SettingsName is non-empty. Each line has the form Name=value, with
		/// enums printed by member name and the two sizes formatted by Double.ToString under the
		/// current culture.
		/// </summary>
		public void DebugSettings()
		{
			if (string.IsNullOrEmpty(this.SettingsName))
				return;
			
			Console.WriteLine("");
			Console.WriteLine(">>>>> BranchData Settings <<<<<");
			Console.WriteLine(this.SettingsName);
			Console.WriteLine("GeoString=" + this.GeoString);
			Console.WriteLine("GeoType=" + this.GeoType.ToString());
			Console.WriteLine("SizeMethod=" + this.SizeMethod.ToString());
			Console.WriteLine("Size1=" + this.Size1.ToString());
			Console.WriteLine("Size2=" + this.Size2.ToString());
			Console.WriteLine("NameString=" + this.NameString);
			Console.WriteLine("NameCategory=" + this.NameCategory.ToString());
			Console.WriteLine("IdString=" + this.IdString);
			Console.WriteLine("IdCategory=" + this.IdCategory.ToString());
			Console.WriteLine("AgencyString=" + this.AgencyString);
			Console.WriteLine("BankTypeString=" + this.BankTypeString);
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
