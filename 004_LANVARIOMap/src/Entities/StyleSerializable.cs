/*
 * Converts MapInfo style objects into plain mirror classes that XmlSerializer can write, and
 * rebuilds MapInfo styles from those mirrors. StyleInfo holds paired static methods. The
 * Get...Serializable ones walk a CompositeStyle down to its area, line, text and point parts, and
 * the Get... ones rebuild each part. Every helper returns null for null input. The mirrors keep
 * colors in a Color field that is hidden from XML. That color is written as an HTML color string
 * plus a separate alpha integer, because the HTML form carries no alpha. Only simple line styles
 * and simple interiors are carried; any other subclass becomes null when it is saved.
 */
using System;
using System.Drawing;
using System.Xml.Serialization;
using MapInfo.Styles;
using Font = MapInfo.Styles.Font;

namespace LANVARIO.Map.Entities
{
    #region general
    public class StyleInfo
    {
        /// <summary>
        /// Rebuilds a composite from its four mirrored parts, each of which may be null on its own.
        /// Grid and raster styles are not held in the mirror, so they always come back null.
        /// </summary>
        public static CompositeStyle GetCompositeStyle(CompositeStyleSerializable compositeSerializable)
        {
            if (compositeSerializable == null) { return null; }
            return new CompositeStyle
            {
                GridStyle = null,
                RasterStyle = null,
                AreaStyle = GetAreaStyle(compositeSerializable.AreaStyle),
                LineStyle = (BaseLineStyle)GetLineStyle(compositeSerializable.LineStyle),
                TextStyle = GetTextStyle(compositeSerializable.TextStyle),
                SymbolStyle = GetPointStyle(compositeSerializable.BasePointStyle)
            };
        }

        /// <summary>
        /// Picks the concrete overload by runtime type. The as-casts make the compiler bind to the
        /// specific overloads; a base-typed argument would bind back to this method again. Point
        /// subtypes other than the three listed give null.
        /// </summary>
        public static BasePointStyle GetPointStyle(BasePointStyleSerializable pointSerializable)
        {
            if (pointSerializable == null) { return null; }
            if (pointSerializable is FontPointStyleSerializable) { return GetPointStyle(pointSerializable as FontPointStyleSerializable); }
            if (pointSerializable is BitmapPointStyleSerializable) { return GetPointStyle(pointSerializable as BitmapPointStyleSerializable); }
            if (pointSerializable is SimpleVectorPointStyleSerializable) { return GetPointStyle(pointSerializable as SimpleVectorPointStyleSerializable); }
            return null;
        }

        public static FontPointStyle GetPointStyle(FontPointStyleSerializable pointSerializable)
        {
            if (pointSerializable == null) { return null; }
            return new FontPointStyle(pointSerializable.Code, GetFont(pointSerializable.Font), pointSerializable.Angle, pointSerializable.Color, pointSerializable.PointSize);
        }

        public static BitmapPointStyle GetPointStyle(BitmapPointStyleSerializable pointSerializable)
        {
            if (pointSerializable == null) { return null; }
            // The mirror stores only name, color and size, so the bitmap style flags are always
            // rebuilt as None.
            return new BitmapPointStyle(pointSerializable.Name, BitmapStyles.None, pointSerializable.Color, pointSerializable.PointSize);
        }

        public static SimpleVectorPointStyle GetPointStyle(SimpleVectorPointStyleSerializable pointSerializable)
        {
            if (pointSerializable == null) { return null; }
            return new SimpleVectorPointStyle(pointSerializable.Code, pointSerializable.Color, pointSerializable.PointSize);
        }

        public static TextStyle GetTextStyle(TextStyleSerializable textSerializable)
        {
#pragma warning disable ERP026 // System.StackOverflowException
            if (textSerializable == null) { return null; }
            var f = GetFont(textSerializable.Font);
            var l = GetLineStyle(textSerializable.SimpleLineStyle);
            TextStyle t = null;
#pragma warning restore ERP026 // System.StackOverflowException
            // There are three outcomes: font plus callout line, font only, or a default TextStyle
            // when the font is missing. A line without a font is dropped.
            if (f != null && l != null) { t = new TextStyle(f, l); }
            else if (f != null) { t = new TextStyle(f); }
            else { t = new TextStyle(); }
            return t;
        }

        /// <summary>
        /// Returns the stored FontStyle with the mirror's fore and back colors applied on top, so
        /// those two fields override whatever colors FontStyle carried.
        /// </summary>
        public static Font GetFont(FontSerializable fontSerializable)
        {
            if (fontSerializable == null) { return null; }
            Font font = fontSerializable.FontStyle;
            font.ForeColor = fontSerializable.ForeColor;
            font.BackColor = fontSerializable.BackColor;
            return font;
        }

        public static AreaStyle GetAreaStyle(AreaStyleSerializable areaSerializable)
        {
            if (areaSerializable == null) { return null; }
            return new AreaStyle(GetLineStyle(areaSerializable.SimpleLineStyle), GetSimpleInterior(areaSerializable.SimpleInterior));
        }

        public static SimpleInterior GetSimpleInterior(SimpleInteriorSerializable interiorSerializable)
        {
            if (interiorSerializable == null) { return null; }
            return new SimpleInterior(interiorSerializable.Pattern, interiorSerializable.ForeColor, interiorSerializable.BackColor, interiorSerializable.Transparent);
        }

        /// <summary>
        /// Joins the separate Width and WidthUnit fields into one LineWidth; for example, Width 2
        /// with unit Pixel gives a 2-pixel line.
        /// </summary>
        public static SimpleLineStyle GetLineStyle(SimpleLineStyleSerializable lineSerializable)
        {
            if (lineSerializable == null) { return null; }
            return new SimpleLineStyle(new LineWidth(lineSerializable.Width, lineSerializable.WidthUnit), lineSerializable.Pattern, lineSerializable.Color);
        }

        /// <summary>
        /// Reverse of GetCompositeStyle. The line style is kept only when it is a SimpleLineStyle;
        /// any other BaseLineStyle subclass is written as null.
        /// </summary>
        public static CompositeStyleSerializable GetCompositeStyleSerializable(CompositeStyle composite)
        {
            if (composite == null) { return null; }
            return new CompositeStyleSerializable
            {
                AreaStyle = GetAreaStyleSerializable(composite.AreaStyle),
                LineStyle = GetLineStyleSerializable(composite.LineStyle as SimpleLineStyle),
                TextStyle = GetTextStyleSerializable(composite.TextStyle),
                BasePointStyle = GetPointStyleSerializable(composite.SymbolStyle)
            };
        }

        /// <summary>
        /// Same runtime-type dispatch as GetPointStyle. The casts are needed to reach the specific
        /// overloads, and unknown point subtypes give null.
        /// </summary>
        public static BasePointStyleSerializable GetPointStyleSerializable(BasePointStyle point)
        {
            if (point == null) { return null; }
            if (point is FontPointStyle) { return GetPointStyleSerializable(point as FontPointStyle); }
            if (point is BitmapPointStyle) { return GetPointStyleSerializable(point as BitmapPointStyle); }
            if (point is SimpleVectorPointStyle) { return GetPointStyleSerializable(point as SimpleVectorPointStyle); }
            return null;
        }

        public static FontPointStyleSerializable GetPointStyleSerializable(FontPointStyle point)
        {
            if (point == null) { return null; }
            return new FontPointStyleSerializable
            {
                Code = point.Code,
                Font = GetFontSerializable(point.Font),
                Angle = point.Angle,
                Color = point.Color,
                PointSize = point.PointSize
            };
        }

        public static BitmapPointStyleSerializable GetPointStyleSerializable(BitmapPointStyle point)
        {
            if (point == null) { return null; }
            return new BitmapPointStyleSerializable
            {
                Name = point.Name,
                PointSize = point.PointSize,
                Color = point.Color
            };
        }

        public static SimpleVectorPointStyleSerializable GetPointStyleSerializable(SimpleVectorPointStyle point)
        {
            if (point == null) { return null; }
            return new SimpleVectorPointStyleSerializable
            {
                Code = point.Code,
                Color = point.Color,
                PointSize = point.PointSize
            };
        }

        /// <summary>
        /// Only the font and a callout line that is a SimpleLineStyle are kept; the mirror has no
        /// place for other TextStyle settings.
        /// </summary>
        public static TextStyleSerializable GetTextStyleSerializable(TextStyle text)
        {
#pragma warning disable ERP026 // System.StackOverflowException
            if (text == null) { return null; }
#pragma warning restore ERP026 // System.StackOverflowException
            return new TextStyleSerializable
            {
                Font = GetFontSerializable(text.Font),
                SimpleLineStyle = GetLineStyleSerializable(text.CalloutLine as SimpleLineStyle)
            };
        }

        /// <summary>
        /// The Font object is stored as-is in FontStyle. Its fore and back colors are also copied
        /// into the mirror's color fields, so they are written in the HTML-plus-alpha form.
        /// </summary>
        public static FontSerializable GetFontSerializable(Font font)
        {
            if (font == null) { return null; }
            return new FontSerializable
            {
                FontStyle = font,
                ForeColor = font.ForeColor,
                BackColor = font.BackColor
            };
        }

        /// <summary>
        /// The border is kept only when it is a SimpleLineStyle, and the interior only when it is a
        /// SimpleInterior; other subclasses become null.
        /// </summary>
        public static AreaStyleSerializable GetAreaStyleSerializable(AreaStyle area)
        {
            if (area == null) { return null; }
            return new AreaStyleSerializable
            {
                SimpleInterior = GetSimpleInteriorSerializable(area.Interior as SimpleInterior),
                SimpleLineStyle = GetLineStyleSerializable(area.Border as SimpleLineStyle)
            };
        }

        public static SimpleInteriorSerializable GetSimpleInteriorSerializable(SimpleInterior interior)
        {
            if (interior == null) { return null; }
            return new SimpleInteriorSerializable
            {
                Pattern = interior.Pattern,
                ForeColor = interior.ForeColor,
                BackColor = interior.BackColor,
                Transparent = interior.Transparent
            };
        }

        /// <summary>
        /// Splits the LineWidth into its Value and Unit so each can be written as a plain XML
        /// element.
        /// </summary>
        public static SimpleLineStyleSerializable GetLineStyleSerializable(SimpleLineStyle line)
        {
            if (line == null) { return null; }
            return new SimpleLineStyleSerializable
            {
                Pattern = line.Pattern,
                Width = line.Width.Value,
                WidthUnit = line.Width.Unit,
                Color = line.Color,
            };
        }
    }
    #endregion

    #region serializable

    [Serializable]
    public class CompositeStyleSerializable
    {
        public AreaStyleSerializable AreaStyle { get; set; }
        public SimpleLineStyleSerializable LineStyle { get; set; }
        public BasePointStyleSerializable BasePointStyle { get; set; }
        public TextStyleSerializable TextStyle { get; set; }
    }

    /// <summary>
    /// XmlInclude lists the three concrete subclasses so XmlSerializer can write and read a
    /// BasePointStyle property holding any of them. A subclass not listed here cannot go through
    /// the base-typed property.
    /// </summary>
    [Serializable]
    [XmlInclude(typeof(FontPointStyleSerializable))]
    [XmlInclude(typeof(BitmapPointStyleSerializable))]
    [XmlInclude(typeof(SimpleVectorPointStyleSerializable))]
    public abstract class BasePointStyleSerializable
    {
        /// <summary>
        /// Starts as Color.Empty, whose alpha is 0; the constructor then raises the alpha to 255.
        /// </summary>
        private Color _Color = System.Drawing.Color.Empty;

        public BasePointStyleSerializable()
        {
            // Color.FromArgb(255, Color.Empty) keeps Empty's zero RGB, so a new instance holds
            // opaque black (A=255, R=G=B=0) rather than Empty.
            ColorAlpha = 255;
        }

        public double PointSize { get; set; }

        /// <summary>
        /// Kept out of XML; ColorHtml and ColorAlpha carry its value instead.
        /// </summary>
        [XmlIgnore]
        public Color Color
        {
            get { return _Color; }
            set { _Color = value; }
        }

        /// <summary>
        /// ColorTranslator.ToHtml writes a color name or #RRGGBB with no alpha, and FromHtml
        /// returns an opaque color. Setting this therefore replaces the alpha as well, so
        /// ColorAlpha has to be applied after this setter for a non-opaque alpha to survive.
        /// </summary>
        [XmlElement("Color")]
        public string ColorHtml
        {
            get { return ColorTranslator.ToHtml(_Color); }
            set { _Color = ColorTranslator.FromHtml(value); }
        }

        /// <summary>
        /// Setting this keeps the RGB and replaces only A; Color.FromArgb throws ArgumentException
        /// for values outside 0 to 255. For example, alpha 128 on opaque red gives A=128, R=255,
        /// G=0, B=0.
        /// </summary>
        public int ColorAlpha
        {
            get { return _Color.A; }
            set { _Color = Color.FromArgb(value, _Color); }
        }
    }

    [Serializable]
    public class FontPointStyleSerializable : BasePointStyleSerializable
    {
        public short Code { get; set; }
        public FontSerializable Font { get; set; }
        public short Angle { get; set; }
    }

    [Serializable]
    public class BitmapPointStyleSerializable : BasePointStyleSerializable
    {
        public string Name { get; set; }
    }

    [Serializable]
    public class SimpleVectorPointStyleSerializable : BasePointStyleSerializable
    {
        public short Code { get; set; }
    }

    [Serializable]
    public class TextStyleSerializable
    {
        public FontSerializable Font { get; set; }
        public SimpleLineStyleSerializable SimpleLineStyle { get; set; }
    }

    /// <summary>
    /// Pairs a MapInfo Font with its fore and back colors, each written in the same HTML-plus-alpha
    /// form. Both alphas start at 255, so both default colors are opaque black.
    /// </summary>
    [Serializable]
    public class FontSerializable
    {
        private Color _foreColor = Color.Empty;
        private Color _backColor = Color.Empty;

        public FontSerializable()
        {
            ForeColorAlpha = 255;
            BackColorAlpha = 255;
        }

        public Font FontStyle { get; set; }

        [XmlIgnore]
        public Color ForeColor
        {
            get { return _foreColor; }
            set { _foreColor = value; }
        }

        [XmlElement("ForeColor")]
        public string ForeColorHtml
        {
            // As with the point style color, this setter replaces the alpha, so ForeColorAlpha
            // must be applied after it.
            get { return ColorTranslator.ToHtml(_foreColor); }
            set { _foreColor = ColorTranslator.FromHtml(value); }
        }

        public int ForeColorAlpha
        {
            get { return _foreColor.A; }
            set { _foreColor = Color.FromArgb(value, _foreColor); }
        }

        [XmlIgnore]
        public Color BackColor
        {
            get { return _backColor; }
            set { _backColor = value; }
        }

        [XmlElement("BackColor")]
        public string BackColorHtml
        {
            // Also replaces the alpha, so BackColorAlpha has to be set after this element is read.
            get { return ColorTranslator.ToHtml(_backColor); }
            set { _backColor = ColorTranslator.FromHtml(value); }
        }

        public int BackColorAlpha
        {
            get { return _backColor.A; }
            set { _backColor = Color.FromArgb(value, _backColor); }
        }
    }

    [Serializable]
    public class AreaStyleSerializable
    {
        public SimpleInteriorSerializable SimpleInterior { get; set; }
        public SimpleLineStyleSerializable SimpleLineStyle { get; set; }
    }

    [Serializable]
    public class SimpleInteriorSerializable
    {
        private Color _foreColor = Color.Empty;
        private Color _backColor = Color.Empty;

        public SimpleInteriorSerializable()
        {
            ForeColorAlpha = 255;
            BackColorAlpha = 255;
        }

        public int Pattern { get; set; }
        public bool Transparent { get; set; }

        [XmlIgnore]
        public Color ForeColor
        {
            get { return _foreColor; }
            set { _foreColor = value; }
        }

        [XmlElement("ForeColor")]
        public string ForeColorHtml
        {
            get { return ColorTranslator.ToHtml(_foreColor); }
            // Unlike BackColorHtml, this setter reapplies the alpha already held. The fore color's
            // alpha therefore survives whether ForeColorAlpha is read before or after it.
            set { _foreColor = Color.FromArgb(ForeColorAlpha, ColorTranslator.FromHtml(value)); }
        }

        public int ForeColorAlpha
        {
            get { return _foreColor.A; }
            set { _foreColor = Color.FromArgb(value, _foreColor); }
        }

        [XmlIgnore]
        public Color BackColor
        {
            get { return _backColor; }
            set { _backColor = value; }
        }

        [XmlElement("BackColor")]
        public string BackColorHtml
        {
            get { return ColorTranslator.ToHtml(_backColor); }
            // Replaces the alpha, so BackColorAlpha has to be set after this.
            set { _backColor = ColorTranslator.FromHtml(value); }
        }

        public int BackColorAlpha
        {
            get { return _backColor.A; }
            set { _backColor = Color.FromArgb(value, _backColor); }
        }
    }

    [Serializable]
    public class SimpleLineStyleSerializable
    {
        private Color _Color = System.Drawing.Color.Empty;

        /// <summary>
        /// Defaults are opaque black and pixel units, so a mirror read from XML without a WidthUnit
        /// element yields pixels.
        /// </summary>
        public SimpleLineStyleSerializable()
        {
            ColorAlpha = 255;
            WidthUnit = LineWidthUnit.Pixel;
        }

        public int Pattern { get; set; }
        public double Width { get; set; }
        public LineWidthUnit WidthUnit { get; set; }

        [XmlIgnore]
        public Color Color
        {
            get { return _Color; }
            set { _Color = value; }
        }

        [XmlElement("Color")]
        public string ColorHtml
        {
            get { return ColorTranslator.ToHtml(_Color); }
            // Reapplies the current alpha, so ColorAlpha may be read before or after this element.
            set { _Color = Color.FromArgb(ColorAlpha, ColorTranslator.FromHtml(value)); }
        }

        public int ColorAlpha
        {
            get { return _Color.A; }
            set { _Color = Color.FromArgb(value, _Color); }
        }
    }

    /// <summary>
    /// Standalone color wrapper using the same HTML string plus alpha scheme. Its ColorHtml setter
    /// replaces the alpha, so ColorAlpha must come after it.
    /// </summary>
    [Serializable]
    public class ColorSerializable
    {
        private Color _Color = System.Drawing.Color.Empty;

        public ColorSerializable()
        {
            ColorAlpha = 255;
        }

        [XmlIgnore]
        public Color Color
        {
            get { return _Color; }
            set { _Color = value; }
        }

        [XmlElement("Color")]
        public string ColorHtml
        {
            get { return ColorTranslator.ToHtml(_Color); }
            set { _Color = ColorTranslator.FromHtml(value); }
        }

        public int ColorAlpha
        {
            get { return _Color.A; }
            set { _Color = Color.FromArgb(value, _Color); }
        }
    }
    #endregion
}
