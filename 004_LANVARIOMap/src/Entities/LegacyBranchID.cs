/*
 * Pairs a branch ID with its name under a settings name, for use in the holding company and
 * institution lists of the branch info settings.
 */
using System;

namespace LANVARIO.Map.Entities
{
    public class LegacyBranchID : IDisposable
    {
        private bool disposed = false;

        public string SettingsName { get; set; }
        public string BranchID { get; set; }
        public string BranchName { get; set; }

		public void DebugSettings()
		{
			if (string.IsNullOrEmpty(SettingsName))
				return;
			
			Console.WriteLine("");
			Console.WriteLine(">>>>> BranchID Settings <<<<<");
			// Each key is prefixed with SettingsName, so SettingsName "HC1" with BranchID "123"
			// prints HC1_BranchID=123.
			Console.WriteLine(SettingsName + "_BranchID=" + BranchID);
			Console.WriteLine(SettingsName + "_BranchName=" + BranchName);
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
