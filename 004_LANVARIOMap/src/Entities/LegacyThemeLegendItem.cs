/*
 * Holds one legend entry's visibility and text, and prints both to the console as keys prefixed
 * with SettingsName.
 */
using System;

namespace LANVARIO.Map.Entities
{
	/// <summary>
	/// LegacyThemeLegendItem
	/// </summary>
	public class LegacyThemeLegendItem : IDisposable
	{
		private bool disposed = false;

		public string SettingsName{ get; set; }
		public bool Visible{ get; set; }
		public string ItemText{ get; set; }

		/// <summary>
		/// LegacyThemeLegendItem_DebugSettings
		/// </summary>
		public void DebugSettings()
		{
			if (string.IsNullOrEmpty(this.SettingsName))
			{
				return;
			}
			System.Console.WriteLine("");
			System.Console.WriteLine(">>>>> rangedTheme Legend Item Settings <<<<<");
			// The key is the name plus a suffix, so a SettingsName of "[Item1]" with Visible true
			// prints "[Item1]_Visible=True".
			System.Console.WriteLine(this.SettingsName + "_Visible=" + this.Visible.ToString());
			System.Console.WriteLine(this.SettingsName + "_ItemText=" + this.ItemText);
		}

		#region ========== IDispose members ==========

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		private void Dispose(bool disposing)
		{
			disposed = true;
		}
		#endregion
	}
}
