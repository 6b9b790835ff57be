/*
 * Holds one theme: its name, type, visibility and override flags, a list of map variables, and
 * optional legend and theme-setting objects. DebugSettings prints the theme's own values, then
 * calls DebugSettings on each map variable and on the legend and setting objects when they are not
 * null. Dispose only sets the private flag.
 */
using System;
using System.Collections.Generic;

namespace LANVARIO.Map.Entities
{
	/// <summary>
	/// Summary description for LegacyTheme.
	/// </summary>
	public class LegacyTheme : IDisposable
	{
		private bool disposed = false;

		/// <summary>
		/// LegacyTheme
		/// </summary>
		public LegacyTheme()
		{
			// MapVars starts empty; TotalMapVars is a separate property and nothing here keeps it
			// equal to MapVars.Count.
			this.MapVars = new List<LegacyMapVar>();
		}

		public List<LegacyMapVar> MapVars;

		public string SettingsName{ get; set; }
		public int TotalMapVars{ get; set; }
		public bool MapVarsExist{ get; set; }
		public string ThemeName{ get; set; }
		public LegacyThemeType ThemeType{ get; set; }
		public bool Visible{ get; set; }
		public bool LegendOverride{ get; set; }
		public bool CustomThemeSetting{ get; set; }
		public LegacyThemeLegend LegendSettings{ get; set; }
		public LegacyThemeSetting ThemeSettings{ get; set; }

		/// <summary>
		/// LegacyTheme_DebugSettings
		/// </summary>
		public void DebugSettings()
		{
			// A theme with a null or empty SettingsName prints nothing, so its map variables,
			// legend and settings stay silent too.
			if (string.IsNullOrEmpty(this.SettingsName))
			{
				return;
			}
			System.Console.WriteLine("");
			System.Console.WriteLine(">>>>> rangedTheme Settings <<<<<");
			System.Console.WriteLine(this.SettingsName);
			System.Console.WriteLine("TotalMapVars=" + this.TotalMapVars.ToString());
			foreach (LegacyMapVar mv in this.MapVars)
			{
				mv.DebugSettings();
			}
			System.Console.WriteLine("MapVarsExist=" + this.MapVarsExist.ToString());
			System.Console.WriteLine("_themeName=" + this.ThemeName);
			System.Console.WriteLine("ThemeType=" + this.ThemeType.ToString());
			System.Console.WriteLine("Visible=" + this.Visible.ToString());
			System.Console.WriteLine("LegendOverride=" + this.LegendOverride.ToString());
			System.Console.WriteLine("CustomThemeSetting=" + this.CustomThemeSetting.ToString());
			// LegendSettings and ThemeSettings are optional; a null value is skipped rather than
			// printed.
			if (this.LegendSettings != null)
			{
				this.LegendSettings.DebugSettings();
			}
			if (this.ThemeSettings != null)
			{
				this.ThemeSettings.DebugSettings();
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
