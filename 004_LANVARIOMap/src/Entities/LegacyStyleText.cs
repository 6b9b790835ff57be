/*
 * Stores a MapInfo text style as flat font settings with Win32 colours and rebuilds it in two
 * forms: GetTextStyle makes a new MapInfo TextStyle, and GetTextDrawingFont makes a
 * System.Drawing.Font from the name, size and four style flags. The constructor takes the size as
 * a separate argument rather than from the font. TextFont_Charset, TextFont_Weight and
 * TextFontRotation are not filled by the constructor, and GetTextStyle does not read them.
 * DebugSettings prints every field.
 */
using System.Drawing;

using MapInfo.Styles;

namespace LANVARIO.Map.Entities
{
	/// <summary>
	/// LegacyStyleText
	/// </summary>
	public class LegacyStyleText : System.IDisposable
	{
		private bool disposed = false;

		public string SettingsName{ get; set; }
		public bool TextFont_Bold{ get; set; }
		public int TextFont_Charset{ get; set; }
		public bool TextFont_Italic{ get; set; }
		public string TextFont_Name{ get; set; }
		public double TextFont_Size{ get; set; }
		public bool TextFont_Strikethrough{ get; set; }
		public bool TextFont_Underline{ get; set; }
		public int TextFont_Weight{ get; set; }
		public int TextFontBackColor{ get; set; }
		public int TextFontColor{ get; set; }
		public int TextFontRotation{ get; set; }
		public bool TextFontAllCaps{ get; set; }
		public bool TextFontDblSpace{ get; set; }
		public bool TextFontHalo{ get; set; }
		public bool TextFontOpaque{ get; set; }
		public bool TextFontShadow{ get; set; }

		/// <summary>
		/// LegacyStyleText
		/// </summary>
		public LegacyStyleText()
		{
		}

		/// <summary>
		/// LegacyStyleText
		/// </summary>
		/// <param name="textStyle"></param>
		/// <param name="textSize"></param>
		public LegacyStyleText(TextStyle textStyle, double textSize)
		{
			// A null textStyle throws here.
			MapInfo.Styles.Font muFont = textStyle.Font;
			this.TextFont_Name = muFont.Name;
			// The size comes from the textSize argument, so the caller decides it; the font's own
			// Size is not read.
			this.TextFont_Size = textSize;
			this.TextFontColor = muFont.ForeColor.ConvertARGBToWin32();
			this.TextFontBackColor = muFont.BackColor.ConvertARGBToWin32();
			this.TextFont_Italic = (muFont.FontFaceStyle == FontFaceStyle.Italic);
			this.TextFont_Bold = (muFont.FontWeight == FontWeight.Bold);
			this.TextFontHalo = (muFont.TextEffect == TextEffect.Halo);
			this.TextFontOpaque = (muFont.TextEffect == TextEffect.Box);
			// A decoration of All sets both strikethrough and underline, and GetTextStyle maps
			// that pair back to All.
			this.TextFont_Strikethrough = (muFont.TextDecoration == TextDecoration.Strikeout || muFont.TextDecoration == TextDecoration.All);
			this.TextFont_Underline = (muFont.TextDecoration == TextDecoration.Underline || muFont.TextDecoration == TextDecoration.All);
			// All caps is recorded only for an exact AllCaps case; every other case comes back as
			// Default.
			this.TextFontAllCaps = (muFont.TextCase == TextCase.AllCaps);
			this.TextFontShadow = muFont.Shadow;
			this.TextFontDblSpace = muFont.DblSpace;
		}

		/// <summary>
		/// Get a new TextStyle using the settings in this LegacyStyleText
		/// </summary>
		/// <returns></returns>
		public TextStyle GetTextStyle()
		{
			FontFaceStyle uFontFaceStyle = FontFaceStyle.Normal;
			if (this.TextFont_Italic)
			{
				uFontFaceStyle = FontFaceStyle.Italic;
			}
			FontWeight uFontWeight = FontWeight.Normal;
			if (this.TextFont_Bold)
			{
				uFontWeight = FontWeight.Bold;
			}
			TextEffect uTextEffect = TextEffect.None;
			// Halo is checked first, so when both halo and opaque are set the effect is Halo and
			// the box is lost.
			if (this.TextFontHalo)
			{
				uTextEffect = TextEffect.Halo;
			}
			else if (this.TextFontOpaque)
			{
				uTextEffect = TextEffect.Box;
			}
			TextDecoration uTextDecoration = TextDecoration.None;
			if (this.TextFont_Strikethrough && this.TextFont_Underline)
			{
				uTextDecoration = TextDecoration.All;
			}
			else if (this.TextFont_Strikethrough)
			{
				uTextDecoration = TextDecoration.Strikeout;
			}
			else if (this.TextFont_Underline)
			{
				uTextDecoration = TextDecoration.Underline;
			}
			TextCase uTextCase = TextCase.Default;
			if (this.TextFontAllCaps)
			{
				uTextCase = TextCase.AllCaps;
			}
			System.Drawing.Color foreColor = this.TextFontColor.ConvertWin32ToARGBOpaque();
			System.Drawing.Color backColor = this.TextFontBackColor.ConvertWin32ToARGBOpaque();

			// Shadow and double spacing are passed straight through, so both survive the round
			// trip from the constructor.
			return new TextStyle(new MapInfo.Styles.Font(this.TextFont_Name, this.TextFont_Size,
				foreColor, backColor,
				uFontFaceStyle, uFontWeight, uTextEffect, uTextDecoration, uTextCase, this.TextFontShadow, this.TextFontDblSpace));
		}

		/// <summary>
		/// Get a new DrawingFont using the settings in this LegacyStyleText
		/// </summary>
		/// <returns></returns>
		public System.Drawing.Font GetTextDrawingFont()
		{
			// Unlike the MapInfo font, these styles are flags that combine, so italic, bold,
			// strikeout and underline can all apply at once; halo, opaque, all caps, shadow and
			// colours have no place in a System.Drawing.Font and are dropped.
			FontStyle uStyle = FontStyle.Regular;
			uStyle = FontStyle.Regular;
			if (this.TextFont_Italic)
			{
				uStyle = uStyle | FontStyle.Italic;
			}
			if (this.TextFont_Bold)
			{
				uStyle = uStyle | FontStyle.Bold;
			}
			if (this.TextFont_Strikethrough)
			{
				uStyle = uStyle | FontStyle.Strikeout;
			}
			if (this.TextFont_Underline)
			{
				uStyle = uStyle | FontStyle.Underline;
			}
			// The double size is formatted and parsed back as a float under the current culture,
			// so 9.5 becomes 9.5f; System.Drawing.Font throws ArgumentException for a size of zero
			// or less.
			return new System.Drawing.Font(this.TextFont_Name, float.Parse(this.TextFont_Size.ToString()), uStyle);
		}

		/// <summary>
		/// LegacyStyleText_DebugSettings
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
			System.Console.WriteLine("TextFont_Bold=" + this.TextFont_Bold.ToString());
			System.Console.WriteLine("TextFont_Charset=" + this.TextFont_Charset.ToString());
			System.Console.WriteLine("TextFont_Italic=" + this.TextFont_Italic.ToString());
			System.Console.WriteLine("TextFont_Name=" + this.TextFont_Name);
			System.Console.WriteLine("TextFont_Size=" + this.TextFont_Size.ToString());
			System.Console.WriteLine("TextFont_Strikethrough=" + this.TextFont_Strikethrough.ToString());
			System.Console.WriteLine("TextFont_Underline=" + this.TextFont_Underline.ToString());
			System.Console.WriteLine("TextFont_Weight=" + this.TextFont_Weight.ToString());
			System.Console.WriteLine("TextFontBackColor=" + this.TextFontBackColor.ToString());
			System.Console.WriteLine("TextFontColor=" + this.TextFontColor.ToString());
			System.Console.WriteLine("TextFontRotation=" + this.TextFontRotation.ToString());
			System.Console.WriteLine("TextFontAllCaps=" + this.TextFontAllCaps.ToString());
			System.Console.WriteLine("TextFontDblSpace=" + this.TextFontDblSpace.ToString());
			System.Console.WriteLine("TextFontHalo=" + this.TextFontHalo.ToString());
			System.Console.WriteLine("TextFontOpaque=" + this.TextFontOpaque.ToString());
			System.Console.WriteLine("TextFontShadow=" + this.TextFontShadow.ToString());
		}

		public void Dispose()
		{
			Dispose(true);
			System.GC.SuppressFinalize(this);
		}

		private void Dispose(bool disposing)
		{
			disposed = true;
		}
	}
}
