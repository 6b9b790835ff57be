/*
 * Holds the list of themes with a name and declared total, and turns a LegacyThemeType into a
 * display description. DebugSettings prints the name and total and then each theme's own settings
 * in list order.
 */
using System;
using System.Collections.Generic;

namespace LANVARIO.Map.Entities
{
	/// <summary>
	/// LegacyThemeInfo
	/// </summary>
	public class LegacyThemeInfo : IDisposable
	{
		private bool disposed = false;

		/// <summary>
		/// LegacyThemeInfo
		/// </summary>
		public LegacyThemeInfo()
		{
			// Themes starts empty; TotalThemes is set separately and not checked against
			// Themes.Count.
			this.Themes = new List<LegacyTheme>();
		}

		public List<LegacyTheme> Themes;

		public string SettingsName{ get; set; }
		public int TotalThemes{ get; set; }

		/// <summary>
		/// GetLegacyThemeTypeDescription
		/// </summary>
		/// <param name="thmType"></param>
		/// <returns></returns>
		public string GetLegacyThemeTypeDescription(LegacyThemeType thmType)
		{
			// Only four theme types have a description; every other value, including any added to
			// the enum later, returns "Unknown". The method reads no instance state.
			switch (thmType)
			{
				case LegacyThemeType.RangeSolid:
					return "Thematic Shading";
				case LegacyThemeType.RangeTransparent:
					return "Thematic Overlay";
				case LegacyThemeType.DotDensity:
					return "Dot Density";
				case LegacyThemeType.Pie:
					return "Pie Chart";
				default:
					return "Unknown";
			}
		}

		/// <summary>
		/// LegacyThemeInfo_DebugSettings
		/// </summary>
		public void DebugSettings()
		{
			// Nothing is printed, not even the themes, when SettingsName is null or empty.
			if (string.IsNullOrEmpty(this.SettingsName))
			{
				return;
			}

			System.Console.WriteLine("");
			System.Console.WriteLine(">>>>> ThemeInfo Settings <<<<<");
			System.Console.WriteLine(this.SettingsName);
			System.Console.WriteLine("TotalThemes=" + this.TotalThemes.ToString());
			foreach (LegacyTheme t in this.Themes)
			{
				t.DebugSettings();
			}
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
