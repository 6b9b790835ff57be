/*
 * Holds the styles and settings of one theme: a list of region styles for its items and up to
 * three optional groups, ranged, dot density and pie. DebugSettings prints the name and declared
 * total, then each region style, then each group that is not null, in that order.
 */
using System;
using System.Collections.Generic;

namespace LANVARIO.Map.Entities
{
	/// <summary>
	/// LegacyThemeSetting
	/// </summary>
	public class LegacyThemeSetting : IDisposable
	{
		private bool disposed = false;
		
		/// <summary>
		/// LegacyThemeSetting
		/// </summary>
		public LegacyThemeSetting()
		{
			// ThemeItemStyles starts empty while the three group fields start null, so a caller
			// assigns only the groups a theme needs.
			this.ThemeItemStyles = new List<LegacyStyleRegion>();
		}

		public List<LegacyStyleRegion> ThemeItemStyles;
		public LegacyThemeSettingRanged RangedSettings;
		public LegacyThemeSettingDotDensity DotDensitySettings;
		public LegacyThemeSettingPie PieSettings;

		/// <summary>
		/// Set separately; nothing here keeps it equal to ThemeItemStyles.Count.
		/// </summary>
		public int TotalThemeItemStyles{ get; set; }
		public string SettingsName{ get; set; }

		/// <summary>
		/// LegacyThemeSetting_DebugSettings
		/// </summary>
		public void DebugSettings()
		{
			// Nothing is printed, not even the region styles or groups, when SettingsName is null
			// or empty.
			if (string.IsNullOrEmpty(this.SettingsName))
			{
				return;
			}
			System.Console.WriteLine("");
			System.Console.WriteLine(">>>>> ThemeSetting Settings <<<<<");
			System.Console.WriteLine(this.SettingsName);
			System.Console.WriteLine("TotalThemeItemStyles=" + this.TotalThemeItemStyles.ToString());
			foreach (LegacyStyleRegion styleRegion in this.ThemeItemStyles)
			{
				styleRegion.DebugSettings();
			}
			if (this.RangedSettings != null)
			{
				this.RangedSettings.DebugSettings();
			}
			if (this.DotDensitySettings != null)
			{
				this.DotDensitySettings.DebugSettings();
			}
			if (this.PieSettings != null)
			{
				this.PieSettings.DebugSettings();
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
