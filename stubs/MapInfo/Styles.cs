// Stand-in for the GIS engine that 004 is written against: its styles and text layout (namespaces
// MapInfo.Styles, MapInfo.Text). A plain stand-in that lets the project's code run, written from
// 004's calls alone. What it does: styles keep what they are given, clone deeply, and write
// themselves as MapBasic clauses (Symbol, Pen, Brush, Font) that StyleFactory.FromMBString reads
// back. What it doesn't do: it draws nothing and renders no symbol, font or bitmap.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using MapInfo.Geometry;

namespace MapInfo.Styles
{
    [Flags] public enum BitmapStyles { None = 0, ShowWhiteBackground = 1, ApplyColor = 2, All = 3 }
    public enum FontFaceStyle { Normal = 0, Regular = 0, None = 0, Italic = 1 }
    public enum FontWeight { Normal = 400, Regular = 400, ExtraLight = 200, FONT_WEIGHT_EXTRALIGHT = 200, Medium = 500, Bold = 700, ExtraBold = 800 }
    [Flags] public enum TextDecoration { None = 0, NoDecoration = 0, Underline = 1, UnderLine = 1, Strikeout = 2, All = 3, Bold = 4, Shadow = 8 }
    public enum TextCase { Default = 0, Normal = 0, None = 0, Unspecified = 0, AllCaps = 1 }
    public enum TextEffect { None = 0, Normal = 0, Transparent = 0, Box = 1, Halo = 2, Outlined = 2, Highlighted = 3 }
    public enum LineWidthUnit { Point, Pixel }
    public enum StyleStringType { MapBasic, Binary, Custom, Major }

    public abstract class Style
    {
        public bool IsApplyAll { get; set; }
        public void SetApplyAll() { IsApplyAll = true; }
        public Style Clone() { return DeepCopy(); }
        internal virtual Style DeepCopy() { return (Style)MemberwiseClone(); }
        /// <summary>
        /// Every StyleStringType gives the same MapBasic clause here, because the type argument is
        /// ignored; in the engine the type chooses the kind of string returned.
        /// </summary>
        public string ToString(StyleStringType type) { return MapBasic(); }
        internal abstract string MapBasic();
        internal static int Rgb(Color c) { return c.R * 65536 + c.G * 256 + c.B; }
        internal static Color ParseRgb(string rgb) { int v = int.Parse(rgb, CultureInfo.InvariantCulture); return System.Drawing.Color.FromArgb(v >> 16 & 255, v >> 8 & 255, v & 255); }
        internal static string Num(double d) { return d.ToString(CultureInfo.InvariantCulture); }
    }

    public struct LineWidth
    {
        public LineWidth(double value, LineWidthUnit unit) : this() { Value = value; Unit = unit; }
        public double Value { get; private set; }
        public LineWidthUnit Unit { get; private set; }
    }

    public abstract class BaseLineStyle : Style { }

    public class SimpleLineStyle : BaseLineStyle
    {
        public SimpleLineStyle() : this(new LineWidth(1, LineWidthUnit.Pixel), 2, System.Drawing.Color.Black) { }
        public SimpleLineStyle(int pattern) : this(new LineWidth(1, LineWidthUnit.Pixel), pattern, System.Drawing.Color.Black) { }
        public SimpleLineStyle(LineWidth width, int pattern, Color color) { Width = width; Pattern = pattern; Color = color; }
        public LineWidth Width { get; set; }
        public int Pattern { get; private set; }
        public Color Color { get; private set; }
        /// <summary>
        /// The width unit is not written, and FromMBString reads every width back as pixels.
        /// MapBasic writes a point width as 10 plus ten times the points, so a 2-point pen is 30
        /// there and 2 here.
        /// </summary>
        internal override string MapBasic() { return "Pen (" + Num(Width.Value) + "," + Pattern + "," + Rgb(Color) + ")"; }
    }

    public abstract class BaseInterior : Style { }

    public class SimpleInterior : BaseInterior
    {
        public SimpleInterior() : this(2) { }
        public SimpleInterior(int pattern) : this(pattern, System.Drawing.Color.Black) { }
        public SimpleInterior(int pattern, Color foreColor) : this(pattern, foreColor, System.Drawing.Color.White, false) { }
        public SimpleInterior(int pattern, Color foreColor, Color backColor, bool transparent)
        {
            Pattern = pattern; ForeColor = foreColor; BackColor = backColor; Transparent = transparent;
        }
        public int Pattern { get; set; }
        public Color ForeColor { get; set; }
        public Color BackColor { get; set; }
        public bool Transparent { get; set; }
        internal override string MapBasic() { return "Brush (" + Pattern + "," + Rgb(ForeColor) + (Transparent ? "" : "," + Rgb(BackColor)) + ")"; }
    }

    public class AreaStyle : Style
    {
        public AreaStyle() : this(new SimpleLineStyle(), new SimpleInterior()) { }
        public AreaStyle(BaseLineStyle border, BaseInterior interior) { Border = border; Interior = interior; }
        public BaseLineStyle Border { get; set; }
        public BaseInterior Interior { get; set; }

        internal override Style DeepCopy()
        {
            return new AreaStyle(Border == null ? null : (BaseLineStyle)Border.Clone(), Interior == null ? null : (BaseInterior)Interior.Clone());
        }

        internal override string MapBasic() { return string.Join(" ", new Style[] { Border, Interior }.Where(s => s != null).Select(s => s.MapBasic())); }
    }

    public abstract class BasePointStyle : Style
    {
        public Color Color { get; set; }
        public double PointSize { get; set; }

        public void ApplyStyle(Style style)
        {
            BasePointStyle point = style as BasePointStyle;
            if (point != null) { Color = point.Color; PointSize = point.PointSize; }
        }
    }

    public class SimpleVectorPointStyle : BasePointStyle
    {
        public SimpleVectorPointStyle() : this(34, System.Drawing.Color.Black, 12) { }
        public SimpleVectorPointStyle(short code, Color color, double pointSize) { Code = code; Color = color; PointSize = pointSize; }
        public short Code { get; set; }
        internal override string MapBasic() { return "Symbol (" + Code + "," + Rgb(Color) + "," + Num(PointSize) + ")"; }
    }

    public class FontPointStyle : BasePointStyle
    {
        public FontPointStyle() : this(36, new Font("Arial", 12), 0, System.Drawing.Color.Black, 12) { }
        public FontPointStyle(short code, Font font, short angle, Color color, double pointSize)
        {
            Code = code; Font = font; Angle = angle; Color = color; PointSize = pointSize;
        }
        public short Code { get; private set; }
        public Font Font { get; private set; }
        public short Angle { get; private set; }
        internal override Style DeepCopy() { return new FontPointStyle(Code, Font == null ? null : (Font)Font.Clone(), Angle, Color, PointSize); }

        internal override string MapBasic()
        {
            int style = (Font != null && Font.FontWeight >= FontWeight.Bold ? 1 : 0) + (Font != null && Font.FontFaceStyle == FontFaceStyle.Italic ? 2 : 0);
            return "Symbol (" + Code + "," + Rgb(Color) + "," + Num(PointSize) + ",\"" + (Font == null ? "" : Font.Name) + "\"," + style + "," + Angle + ")";
        }
    }

    public class BitmapPointStyle : BasePointStyle
    {
        readonly BitmapStyles styles;
        public BitmapPointStyle(string name, BitmapStyles styles, Color color, double pointSize) { Name = name; this.styles = styles; Color = color; PointSize = pointSize; }
        public string Name { get; private set; }
        public bool ApplyColor { get { return (styles & BitmapStyles.ApplyColor) != 0; } }
        public bool ShowWhiteBackground { get { return (styles & BitmapStyles.ShowWhiteBackground) != 0; } }
        internal override string MapBasic() { return "Symbol (\"" + Name + "\"," + Rgb(Color) + "," + Num(PointSize) + "," + (int)styles + ")"; }
    }

    public class Font : Style
    {
        public Font() : this("Arial", 10) { }
        public Font(string name, double size) : this(name, size, System.Drawing.Color.Black, System.Drawing.Color.White, FontFaceStyle.Normal, FontWeight.Normal, TextEffect.None, TextDecoration.None, TextCase.Default, false, false) { }

        public Font(string name, double size, Color foreColor, Color backColor, FontFaceStyle fontFaceStyle, FontWeight fontWeight,
            TextEffect textEffect, TextDecoration textDecoration, TextCase textCase, bool dblSpace, bool shadow)
        {
            Name = name; Size = size; ForeColor = foreColor; BackColor = backColor; FontFaceStyle = fontFaceStyle; FontWeight = fontWeight;
            TextEffect = textEffect; TextDecoration = textDecoration; TextCase = textCase; DblSpace = dblSpace; Shadow = shadow;
        }

        public string Name { get; set; }
        public double Size { get; set; }
        public Color ForeColor { get; set; }
        public Color BackColor { get; set; }
        public FontFaceStyle FontFaceStyle { get; set; }
        public FontWeight FontWeight { get; set; }
        public TextEffect TextEffect { get; set; }
        public TextDecoration TextDecoration { get; set; }
        public TextCase TextCase { get; set; }
        public bool DblSpace { get; set; }
        public bool Shadow { get; set; }
        /// <summary>
        /// The style field is always written as 0, so weight, face style and decorations are lost
        /// on a round trip through FromMBString. In MapBasic that field carries them as bits, such
        /// as 1 for bold and 2 for italic.
        /// </summary>
        internal override string MapBasic() { return "Font (\"" + Name + "\",0," + Num(Size) + "," + Rgb(ForeColor) + "," + Rgb(BackColor) + ")"; }
    }

    public class TextStyle : Style
    {
        public TextStyle() : this(new Font()) { }
        public TextStyle(Font font) { Font = font; }
        public TextStyle(Font font, SimpleLineStyle calloutLine) { Font = font; CalloutLine = calloutLine; }
        public Font Font { get; set; }
        public BaseLineStyle CalloutLine { get; private set; }
        internal override Style DeepCopy() { return new TextStyle(Font == null ? null : (Font)Font.Clone()) { CalloutLine = CalloutLine }; }
        internal override string MapBasic() { return Font == null ? "" : Font.MapBasic(); }
    }

    public class CompositeStyle : Style
    {
        public CompositeStyle() : this(null, null, null, null) { }

        public CompositeStyle(AreaStyle areaStyle, BaseLineStyle lineStyle, TextStyle textStyle, BasePointStyle symbolStyle)
        {
            AreaStyle = areaStyle ?? new AreaStyle();
            LineStyle = lineStyle ?? new SimpleLineStyle();
            TextStyle = textStyle ?? new TextStyle();
            SymbolStyle = symbolStyle ?? new SimpleVectorPointStyle();
        }

        public CompositeStyle(Style style) : this(style as AreaStyle, style as BaseLineStyle, style as TextStyle, style as BasePointStyle) { }

        public AreaStyle AreaStyle { get; set; }
        public BaseLineStyle LineStyle { get; set; }
        public TextStyle TextStyle { get; set; }
        public BasePointStyle SymbolStyle { get; set; }
        public Style GridStyle { get; set; }
        public Style RasterStyle { get; set; }

        internal override Style DeepCopy()
        {
            Func<Style, Style> copy = s => s == null ? null : s.Clone();
            return new CompositeStyle { AreaStyle = (AreaStyle)copy(AreaStyle), LineStyle = (BaseLineStyle)copy(LineStyle),
                TextStyle = (TextStyle)copy(TextStyle), SymbolStyle = (BasePointStyle)copy(SymbolStyle), GridStyle = copy(GridStyle), RasterStyle = copy(RasterStyle) };
        }

        internal override string MapBasic()
        {
            return string.Join(" ", new Style[] { SymbolStyle, LineStyle, AreaStyle, TextStyle }.Where(s => s != null).Select(s => s.MapBasic()));
        }
    }

    // Reads the clauses that Style.ToString writes; a clause it does not know is skipped.
    public class StyleFactory
    {
        public CompositeStyle FromMBString(string mapBasic)
        {
            CompositeStyle style = new CompositeStyle();
            BaseLineStyle pen = null;
            SimpleInterior brush = null;
            foreach (Match m in Regex.Matches(mapBasic ?? "", @"(\w+)\s*\(([^)]*)\)"))
            {
                string[] a = Regex.Matches(m.Groups[2].Value, "\"[^\"]*\"|[^,]+").Cast<Match>().Select(x => x.Value.Trim().Trim('"')).ToArray();
                Func<int, double> n = i => double.Parse(a[i], CultureInfo.InvariantCulture);
                switch (m.Groups[1].Value.ToLowerInvariant())
                {
                    case "symbol":
                        if (m.Groups[2].Value.TrimStart().StartsWith("\""))
                            style.SymbolStyle = new BitmapPointStyle(a[0], a.Length > 3 ? (BitmapStyles)(int)n(3) : BitmapStyles.None, Style.ParseRgb(a[1]), n(2));
                        else if (a.Length > 3)
                            style.SymbolStyle = new FontPointStyle((short)n(0), new Font(a[3], n(2)) { FontWeight = ((int)n(4) & 1) != 0 ? FontWeight.Bold : FontWeight.Normal,
                                FontFaceStyle = ((int)n(4) & 2) != 0 ? FontFaceStyle.Italic : FontFaceStyle.Normal }, (short)n(5), Style.ParseRgb(a[1]), n(2));
                        else
                            style.SymbolStyle = new SimpleVectorPointStyle((short)n(0), Style.ParseRgb(a[1]), n(2));
                        break;
                    case "pen":
                        pen = new SimpleLineStyle(new LineWidth(n(0), LineWidthUnit.Pixel), (int)n(1), Style.ParseRgb(a[2]));
                        style.LineStyle = pen;
                        break;
                    case "brush":
                        brush = new SimpleInterior((int)n(0), Style.ParseRgb(a[1]), a.Length > 2 ? Style.ParseRgb(a[2]) : System.Drawing.Color.White, a.Length < 3);
                        break;
                    case "font":
                        style.TextStyle = new TextStyle(new Font(a[0], n(2)) { ForeColor = Style.ParseRgb(a[3]), BackColor = a.Length > 4 ? Style.ParseRgb(a[4]) : System.Drawing.Color.White });
                        break;
                }
            }
            if (brush != null) style.AreaStyle = new AreaStyle(pen ?? new SimpleLineStyle(), brush);
            return style;
        }
    }
}

namespace MapInfo.Text
{
    using MapInfo.Mapping;
    using MapInfo.Styles;

    public enum Alignment { TopLeft, Center, MiddleRight, BottomLeft, BelowCenter, BelowRight }
    public enum CalloutLineType { Straight, SmartLine }
    public enum Justification { Default }
    public enum RelativeOrientation { Default }
    public enum Spacing { Normal }

    public interface ICalloutLine
    {
        CalloutLineType Type { get; set; }
        bool Use { get; set; }
    }

    public interface IMultiLineLayout
    {
        Justification Justification { get; set; }
        Spacing Spacing { get; set; }
    }

    public interface ILayout
    {
        Alignment Alignment { get; set; }
        double Angle { get; set; }
        int Offset { get; set; }
        IMultiLineLayout MultiLine { get; }
        RelativeOrientation RelativeOrientation { get; set; }
        bool UseRelativeOrientation { get; set; }
    }

    class CalloutLine : ICalloutLine
    {
        public CalloutLineType Type { get; set; }
        public bool Use { get; set; }
    }

    class Layout : ILayout, IMultiLineLayout
    {
        public Alignment Alignment { get; set; }
        public double Angle { get; set; }
        public int Offset { get; set; }
        public IMultiLineLayout MultiLine { get { return this; } }
        public RelativeOrientation RelativeOrientation { get; set; }
        public bool UseRelativeOrientation { get; set; }
        public Justification Justification { get; set; }
        public Spacing Spacing { get; set; }
    }

    public static class TextFactory
    {
        public static LegacyText CreateLegacyText(CoordSys coordSys, DPoint point, Alignment alignment, string caption, Map map, Font font)
        {
            // The alignment, map and font are ignored in this stub: the text gets a zero-size
            // rectangle at the point, where the engine places and sizes the text with them.
            return new LegacyText(coordSys, new DRect(point.x, point.y, point.x, point.y), caption);
        }

        public static LegacyText CreateLegacyText(CoordSys coordSys, MapInfo.Geometry.Point point, Alignment alignment, string caption, Map map, Font font)
        {
            return CreateLegacyText(coordSys, new DPoint(point.X, point.Y), alignment, caption, map, font);
        }
    }
}
