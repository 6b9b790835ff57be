/*
 * Converts between a MapInfo AreaStyle and a flat set of integer and boolean settings, storing
 * colours as Win32 values through the ConvertARGBToWin32 and ConvertWin32ToARGBOpaque extensions.
 * The AreaStyle constructor copies the border and interior into these fields, and GetAreaStyle
 * builds a new AreaStyle back from them, so the two form a round trip for simple line and interior
 * styles. DebugSettings prints the stored values.
 */
using System;

using MapInfo.Styles;

namespace LANVARIO.Map.Entities
{
	/// <summary>
	/// LegacyStyleRegion
	/// </summary>
	public class LegacyStyleRegion : IDisposable
	{
		private bool disposed = false;

		public string SettingsName{ get; set; }
		public int RegionBackColor{ get; set; }
		public int RegionBorderStyle{ get; set; }
		public int RegionBorderWidth{ get; set; }
		public int RegionColor{ get; set; }
		public int RegionBorderColor{ get; set; }
		/// <summary>
		/// Holds 0 for pixels and 1 for points; GetAreaStyle reads 1 as Point and any other value
		/// as Pixel.
		/// </summary>
		public int RegionBorderWidthUnit{ get; set; }
		public int RegionPattern{ get; set; }
		public bool RegionTransparent{ get; set; }

		/// <summary>
		/// LegacyStyleRegion
		/// </summary>
		public LegacyStyleRegion()
		{
		}

		/// <summary>
		/// LegacyStyleRegion
		/// </summary>
		/// <param name="regionStyle"></param>
		public LegacyStyleRegion(AreaStyle regionStyle)
		{
			// Fields are filled only when both parts are the simple types; any other interior or
			// border leaves every field at its default, and a null regionStyle throws here.
			if (regionStyle.Interior is SimpleInterior && regionStyle.Border is SimpleLineStyle)
			{
				SimpleInterior i = regionStyle.Interior as SimpleInterior;
				SimpleLineStyle l = regionStyle.Border as SimpleLineStyle;
				this.RegionBorderStyle = l.Pattern;
				this.RegionBorderColor = l.Color.ConvertARGBToWin32();
				// The cast drops the fraction, so a width of 1.5 is stored as 1.
				this.RegionBorderWidth = (int)l.Width.Value;
				// Every unit other than Pixel is stored as 1.
				this.RegionBorderWidthUnit = (l.Width.Unit == LineWidthUnit.Pixel ? 0 : 1);
				this.RegionPattern = i.Pattern;
				this.RegionColor = i.ForeColor.ConvertARGBToWin32();
				this.RegionBackColor = i.BackColor.ConvertARGBToWin32();
				this.RegionTransparent = i.Transparent;
			}
		}

		/// <summary>
		/// Get the Region Color as a .Net Color value
		/// </summary>
		/// <returns></returns>
		public System.Drawing.Color GetRegionColor()
		{
			// Converts only the interior fore colour; border and back colours are not involved.
			return this.RegionColor.ConvertWin32ToARGBOpaque();
		}

		/// <summary>
		/// Get a new AreaStyle using the settings in this LegacyStyleRegion
		/// </summary>
		/// <returns></returns>
		public AreaStyle GetAreaStyle()
		{
			LineWidthUnit uLineWidthType = LineWidthUnit.Pixel;
			if (this.RegionBorderWidthUnit == 1)
			{
				uLineWidthType = LineWidthUnit.Point;
			}
			int nLineStylePattern = this.RegionBorderStyle;
			System.Drawing.Color borderColor = this.RegionBorderColor.ConvertWin32ToARGBOpaque();
			System.Drawing.Color foreColor = this.RegionColor.ConvertWin32ToARGBOpaque();
			System.Drawing.Color backColor = this.RegionBackColor.ConvertWin32ToARGBOpaque();

			// The int width is widened back to double, so any fraction dropped by the constructor
			// is not restored.
			return new AreaStyle(new SimpleLineStyle(new LineWidth((double)this.RegionBorderWidth, uLineWidthType), nLineStylePattern, borderColor),
				new SimpleInterior(this.RegionPattern, foreColor, backColor, this.RegionTransparent));
		}

		/// <summary>
		/// LegacyStyleRegion_DebugSettings
		/// </summary>
		public void DebugSettings()
		{
			if (string.IsNullOrEmpty(this.SettingsName))
			{
				return;
			}
			System.Console.WriteLine("");
			System.Console.WriteLine(">>>>> StyleRegion Settings <<<<<");
			System.Console.WriteLine(this.SettingsName);
			System.Console.WriteLine("RegionBackColor=" + this.RegionBackColor.ToString());
			System.Console.WriteLine("RegionBorderStyle=" + this.RegionBorderStyle.ToString());
			System.Console.WriteLine("RegionBorderWidth=" + this.RegionBorderWidth.ToString());
			System.Console.WriteLine("RegionColor=" + this.RegionColor.ToString());
			System.Console.WriteLine("RegionBorderColor=" + this.RegionBorderColor.ToString());
			System.Console.WriteLine("RegionBorderWidthUnit=" + this.RegionBorderWidthUnit.ToString());
			System.Console.WriteLine("RegionPattern=" + this.RegionPattern.ToString());
			System.Console.WriteLine("RegionTransparent=" + this.RegionTransparent.ToString());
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
