/*
 * Holds the legend settings of one theme: the title, subtitle and "other" text, display flags,
 * three text styles with override flags, and a list of legend items. DebugSettings writes these to
 * the console and hands each item and each style object to its own DebugSettings, so the output
 * nests in that order. Dispose does nothing beyond setting the private flag.
 */
using System;
using System.Collections.Generic;

namespace LANVARIO.Map.Entities
{
	/// <summary>
	/// LegacyThemeLegend
	/// </summary>
	public class LegacyThemeLegend : IDisposable
	{
		private bool disposed = false;

		/// <summary>
		/// LegacyThemeLegend
		/// </summary>
		public LegacyThemeLegend()
		{
			// Items starts as an empty list, so a new legend can be enumerated at once; because it
			// is a public field, a caller that sets it to null makes DebugSettings throw at the
			// foreach.
			this.Items = new List<LegacyThemeLegendItem>();
		}

		public List<LegacyThemeLegendItem> Items;

		public string SettingsName{ get; set; }
		/// <summary>
		/// Set on its own; nothing here keeps it equal to Items.Count.
		/// </summary>
		public int TotalLegendItems{ get; set; }
		public string SubTitle{ get; set; }
		public string OtherText{ get; set; }
		public string Title{ get; set; }
		public bool ShowAllOther{ get; set; }
		public bool ShowEmptyRanges{ get; set; }
		public bool ShowRangeCount{ get; set; }
		public bool TitleStyle{ get; set; }
		public bool SubTitleStyle{ get; set; }
		public bool BodyTextStyle{ get; set; }
		public LegacyStyleText TitleStyleSettings{ get; set; }
		public LegacyStyleText SubTitleStyleSettings{ get; set; }
		public LegacyStyleText BodyStyleSettings{ get; set; }
		public bool TitleStyleOverride{ get; set; }
		public bool SubTitleStyleOverride{ get; set; }
		public bool BodyTextStyleOverride{ get; set; }

		/// <summary>
		/// LegacyThemeLegend_DebugSettings
		/// </summary>
		public void DebugSettings()
		{
			// A legend with a null or empty SettingsName prints nothing at all, including its
			// items and styles.
			if (string.IsNullOrEmpty(this.SettingsName))
			{
				return;
			}
			System.Console.WriteLine("");
			System.Console.WriteLine(">>>>> rangedTheme Legend Settings <<<<<");
			System.Console.WriteLine(this.SettingsName);
			System.Console.WriteLine("TotalLegendItems=" + this.TotalLegendItems.ToString());
			foreach (LegacyThemeLegendItem l in this.Items)
			{
				l.DebugSettings();
			}
			System.Console.WriteLine("SubTitle=" + this.SubTitle);
			System.Console.WriteLine("OtherText=" + this.OtherText);
			System.Console.WriteLine("Title=" + this.Title);
			System.Console.WriteLine("ShowAllOther=" + this.ShowAllOther.ToString());
			System.Console.WriteLine("ShowEmptyRanges=" + this.ShowEmptyRanges.ToString());
			System.Console.WriteLine("ShowRangeCount=" + this.ShowRangeCount.ToString());
			System.Console.WriteLine("TitleStyle=" + this.TitleStyle.ToString());
			System.Console.WriteLine("SubTitleStyle=" + this.SubTitleStyle.ToString());
			System.Console.WriteLine("BodyTextStyle=" + this.BodyTextStyle.ToString());
			if (this.TitleStyleSettings != null)
			{
				this.TitleStyleSettings.DebugSettings();
			}
			// The closing bracket is stripped and a suffix appended, so a SettingsName of
			// "[Legend1]" prints "[Legend1_TitleStyle]"; the style's own output, when present,
			// comes before this line.
			System.Console.WriteLine(this.SettingsName.TrimEnd(new char[] { ']' }) + "_TitleStyle]");
			System.Console.WriteLine("StyleOverride=" + this.TitleStyleOverride.ToString());
			if (this.SubTitleStyleSettings != null)
			{
				this.SubTitleStyleSettings.DebugSettings();
			}
			System.Console.WriteLine(this.SettingsName.TrimEnd(new char[] { ']' }) + "_SubTitleStyle]");
			System.Console.WriteLine("StyleOverride=" + this.SubTitleStyleOverride.ToString());
			if (this.BodyStyleSettings != null)
			{
				this.BodyStyleSettings.DebugSettings();
			}
			System.Console.WriteLine(this.SettingsName.TrimEnd(new char[] { ']' }) + "_BodyTextStyle]");
			System.Console.WriteLine("StyleOverride=" + this.BodyTextStyleOverride.ToString());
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
