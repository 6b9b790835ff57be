/*
 * Stores a MapInfo point symbol as flat settings for one of three kinds: font glyph, bitmap, or
 * simple vector. The constructor picks the branch by the runtime type of the style and fills only
 * that kind's fields, and it does not set SymbolType. GetSymbolStyle switches on SymbolType and
 * calls one private builder that turns the fields back into a new style, so a caller must assign
 * SymbolType to match the stored fields before rebuilding. Colours pass through the Win32
 * conversion extensions both ways.
 */
using System;

using MapInfo.Styles;

namespace LANVARIO.Map.Entities
{
	/// <summary>
	/// LegacyStyleSymbol
	/// </summary>
	public class LegacyStyleSymbol : IDisposable
	{
		private bool disposed = false;

		public string SettingsName{ get; set; }
		public LegacySymbolType SymbolType{ get; set; }
		public int SymbolBitmapColor{ get; set; }
		public string SymbolBitmapName{ get; set; }
		public bool SymbolBitmapOverrideColor{ get; set; }
		public int SymbolBitmapSize{ get; set; }
		public bool SymbolBitmapTransparent{ get; set; }
		public int SymbolCharacter{ get; set; }
		public bool SymbolFont_Bold{ get; set; }
		public bool SymbolFont_Italic{ get; set; }
		public bool SymbolFont_Strikethrough{ get; set; }
		public bool SymbolFont_Underline{ get; set; }
		public int SymbolFont_Charset{ get; set; }
		public string SymbolFont_Name{ get; set; }
		public double SymbolFont_Size{ get; set; }
		public int SymbolFont_Weight{ get; set; }
		public int SymbolFontBackColor{ get; set; }
		public int SymbolFontColor{ get; set; }
		public bool SymbolFontHalo{ get; set; }
		public bool SymbolFontOpaque{ get; set; }
		public int SymbolFontRotation{ get; set; }
		public bool SymbolFontShadow{ get; set; }
		public int SymbolVectorColor{ get; set; }
		public int SymbolVectorSize{ get; set; }

		/// <summary>
		/// LegacyStyleSymbol
		/// </summary>
		public LegacyStyleSymbol()
		{
		}

		/// <summary>
		/// LegacyStyleSymbol
		/// </summary>
		/// <param name="symStyle"></param>
		public LegacyStyleSymbol(BasePointStyle symStyle)
		{
			// A null style or a type other than the three checked leaves every field at its
			// default.
			if (symStyle is FontPointStyle)
			{
				FontPointStyle fpStyle = symStyle as FontPointStyle;
				this.SymbolCharacter = (int)fpStyle.Code;
				this.SymbolFontRotation = fpStyle.Angle;
				this.SymbolFont_Size = fpStyle.PointSize;
				{
					// The font's Size read inside this block replaces the PointSize stored just
					// above, so SymbolFont_Size ends as the font's size.
					Font muFont = fpStyle.Font;
					this.SymbolFont_Name = muFont.Name;
					this.SymbolFont_Size = muFont.Size;
					this.SymbolFontColor = muFont.ForeColor.ConvertARGBToWin32();
					this.SymbolFontBackColor = muFont.BackColor.ConvertARGBToWin32();
					// Italic is set only for an exact Italic face style, and bold only for an
					// exact Bold weight.
					this.SymbolFont_Italic = (muFont.FontFaceStyle == FontFaceStyle.Italic);
					this.SymbolFont_Bold = (muFont.FontWeight == FontWeight.Bold);
					this.SymbolFontHalo = (muFont.TextEffect == TextEffect.Halo);
					// TextEffect holds one value, so halo and opaque never both come out true
					// here.
					this.SymbolFontOpaque = (muFont.TextEffect == TextEffect.Box);
					// All counts as both decorations, so All gives strikethrough and underline
					// true, and GetSymbolFontStyle maps that pair back to All.
					this.SymbolFont_Strikethrough = (muFont.TextDecoration == TextDecoration.Strikeout || muFont.TextDecoration == TextDecoration.All);
					this.SymbolFont_Underline = (muFont.TextDecoration == TextDecoration.Underline || muFont.TextDecoration == TextDecoration.All);
					this.SymbolFontShadow = muFont.Shadow;
				}
			}
			else if (symStyle is BitmapPointStyle)
			{
				BitmapPointStyle bpStyle = symStyle as BitmapPointStyle;
				this.SymbolBitmapName = bpStyle.Name;
				// IsApplyAll counts toward both flags, so it sets override color and clears
				// transparent together.
				this.SymbolBitmapOverrideColor = (bpStyle.ApplyColor || bpStyle.IsApplyAll);
				this.SymbolBitmapTransparent = !(bpStyle.ShowWhiteBackground || bpStyle.IsApplyAll);
				this.SymbolBitmapColor = bpStyle.Color.ConvertARGBToWin32();
				// The cast drops any fraction of the point size.
				this.SymbolBitmapSize = (int)bpStyle.PointSize;
			}
			else if (symStyle is SimpleVectorPointStyle)
			{
				SimpleVectorPointStyle vpStyle = symStyle as SimpleVectorPointStyle;
				this.SymbolCharacter = (int)vpStyle.Code;
				this.SymbolVectorColor = vpStyle.Color.ConvertARGBToWin32();
				this.SymbolVectorSize = (int)vpStyle.PointSize;
			}
		}

		/// <summary>
		/// Get a new BasePointStyle using the settings in this LegacyStyleSymbol
		/// </summary>
		/// <returns></returns>
		public BasePointStyle GetSymbolStyle()
		{
			BasePointStyle result = null;
			// A SymbolType outside the three cases leaves result null, and null is returned.
			switch (this.SymbolType)
			{
				case LegacySymbolType.Font:
					result = this.GetSymbolFontStyle();
					break;
				case LegacySymbolType.Bitmap:
					result = this.GetSymbolBitmapStyle();
					break;
				case LegacySymbolType.Vector:
					result = this.GetSymbolVectorStyle();
					break;
			}
			return result;
		}

		/// <summary>
		/// Get a new FontPointStyle using the settings in this LegacyStyleSymbol
		/// </summary>
		/// <returns></returns>
		private BasePointStyle GetSymbolFontStyle()
		{
			FontFaceStyle uFontFaceStyle = FontFaceStyle.Normal;
			if (this.SymbolFont_Italic)
			{
				uFontFaceStyle = FontFaceStyle.Italic;
			}
			FontWeight uFontWeight = FontWeight.Normal;
			if (this.SymbolFont_Bold)
			{
				uFontWeight = FontWeight.Bold;
			}
			TextEffect uTextEffect = TextEffect.None;
			// Halo is checked first, so when both halo and opaque are set the effect is Halo.
			if (this.SymbolFontHalo)
			{
				uTextEffect = TextEffect.Halo;
			}
			else if (this.SymbolFontOpaque)
			{
				uTextEffect = TextEffect.Box;
			}
			TextDecoration uTextDecoration = TextDecoration.None;
			if (this.SymbolFont_Strikethrough && this.SymbolFont_Underline)
			{
				uTextDecoration = TextDecoration.All;
			}
			else if (this.SymbolFont_Strikethrough)
			{
				uTextDecoration = TextDecoration.Strikeout;
			}
			else if (this.SymbolFont_Underline)
			{
				uTextDecoration = TextDecoration.Underline;
			}
			System.Drawing.Color foreColor = this.SymbolFontColor.ConvertWin32ToARGBOpaque();
			System.Drawing.Color backColor = this.SymbolFontBackColor.ConvertWin32ToARGBOpaque();
			BasePointStyle fpResult = null;
			// A size of zero or less yields a default FontPointStyle, ignoring every other stored
			// setting.
			if (this.SymbolFont_Size > 0.0d)
			{
				// SymbolFont_Charset and SymbolFont_Weight are not passed; boldness comes only
				// from SymbolFont_Bold. The final argument, which LegacyStyleText fills with its
				// double-space flag, is fixed at false here.
				Font muFont = new Font(this.SymbolFont_Name, this.SymbolFont_Size, foreColor, backColor, uFontFaceStyle, uFontWeight, uTextEffect, uTextDecoration, TextCase.Default, this.SymbolFontShadow, false);
				// The character code and rotation are narrowed to short, and the fore colour is
				// passed both inside the font and as the style colour.
				fpResult = new FontPointStyle((short)this.SymbolCharacter, muFont, (short)this.SymbolFontRotation, foreColor, this.SymbolFont_Size);
			}
			else
			{
				fpResult = new FontPointStyle();
			}
			return fpResult;
		}

		/// <summary>
		/// Get a new BitmapPointStyle using the settings in this LegacyStyleSymbol
		/// </summary>
		/// <returns></returns>
		private BasePointStyle GetSymbolBitmapStyle()
		{
			BitmapStyles uBitmapStyle = BitmapStyles.None;
			// The two flags map to four styles: override with not transparent gives All, override
			// alone gives ApplyColor, not transparent alone gives ShowWhiteBackground, and neither
			// gives None. For example, ApplyColor true with ShowWhiteBackground false is stored as
			// override true and transparent true, and comes back as ApplyColor.
			if (this.SymbolBitmapOverrideColor && !this.SymbolBitmapTransparent)
			{
				uBitmapStyle = BitmapStyles.All;
			}
			else if (this.SymbolBitmapOverrideColor)
			{
				uBitmapStyle = BitmapStyles.ApplyColor;
			}
			else if (!this.SymbolBitmapTransparent)
			{
				uBitmapStyle = BitmapStyles.ShowWhiteBackground;
			}
			System.Drawing.Color color = this.SymbolBitmapColor.ConvertWin32ToARGBOpaque();
			// The int size is widened to double for the style's point size.
			return new BitmapPointStyle(this.SymbolBitmapName, uBitmapStyle, color, (double)this.SymbolBitmapSize);
		}

		/// <summary>
		/// Get a new SimpleVectorPointStyle using the settings in this LegacyStyleSymbol
		/// </summary>
		/// <returns></returns>
		private BasePointStyle GetSymbolVectorStyle()
		{
			System.Drawing.Color color = this.SymbolVectorColor.ConvertWin32ToARGBOpaque();
			// Uses SymbolCharacter as the vector code, the same field the font branch uses for its
			// glyph.
			return new SimpleVectorPointStyle((short)this.SymbolCharacter, color, (double)this.SymbolVectorSize);
		}

		/// <summary>
		/// LegacyStyleSymbol_DebugSettings
		/// </summary>
		public void DebugSettings()
		{
			// Nothing is printed when SettingsName is null or empty.
			if (string.IsNullOrEmpty(this.SettingsName))
			{
				return;
			}
			System.Console.WriteLine("");
			System.Console.WriteLine(">>>>> StyleRegion Settings <<<<<");
			System.Console.WriteLine(this.SettingsName);
			System.Console.WriteLine("SymbolType=" + this.SymbolType.ToString());
			System.Console.WriteLine("SymbolBitmapColor=" + this.SymbolBitmapColor.ToString());
			System.Console.WriteLine("SymbolBitmapName=" + this.SymbolBitmapName);
			System.Console.WriteLine("SymbolBitmapOverrideColor=" + this.SymbolBitmapOverrideColor.ToString());
			System.Console.WriteLine("SymbolBitmapSize=" + this.SymbolBitmapSize.ToString());
			System.Console.WriteLine("SymbolBitmapTransparent=" + this.SymbolBitmapTransparent.ToString());
			System.Console.WriteLine("SymbolCharacter=" + this.SymbolCharacter.ToString());
			System.Console.WriteLine("SymbolFont_Bold=" + this.SymbolFont_Bold.ToString());
			System.Console.WriteLine("SymbolFont_Italic=" + this.SymbolFont_Italic.ToString());
			System.Console.WriteLine("SymbolFont_Strikethrough=" + this.SymbolFont_Strikethrough.ToString());
			System.Console.WriteLine("SymbolFont_Underline=" + this.SymbolFont_Underline.ToString());
			System.Console.WriteLine("SymbolFont_Charset=" + this.SymbolFont_Charset.ToString());
			System.Console.WriteLine("SymbolFont_Name=" + this.SymbolFont_Name);
			System.Console.WriteLine("SymbolFont_Size=" + this.SymbolFont_Size.ToString());
			System.Console.WriteLine("SymbolFont_Weight=" + this.SymbolFont_Weight.ToString());
			System.Console.WriteLine("SymbolFontBackColor=" + this.SymbolFontBackColor.ToString());
			System.Console.WriteLine("SymbolFontColor=" + this.SymbolFontColor.ToString());
			System.Console.WriteLine("SymbolFontHalo=" + this.SymbolFontHalo.ToString());
			System.Console.WriteLine("SymbolFontOpaque=" + this.SymbolFontOpaque.ToString());
			System.Console.WriteLine("SymbolFontRotation=" + this.SymbolFontRotation.ToString());
			System.Console.WriteLine("SymbolFontShadow=" + this.SymbolFontShadow.ToString());
			System.Console.WriteLine("SymbolVectorColor=" + this.SymbolVectorColor.ToString());
			System.Console.WriteLine("SymbolVectorSize=" + this.SymbolVectorSize.ToString());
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
