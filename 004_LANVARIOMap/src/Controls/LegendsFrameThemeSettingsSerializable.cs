using System;
using System.Drawing;
using MapInfo.Styles;
using System.Xml.Serialization;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Settings class which gets mapped to the <see cref="MapInfo.Mapping.LegendFrame"/> signaling that it is in some form of "layered" activity.
    /// Ability to "add" to a legend or multiple, persist and restore such settings via XML based serialization capabilities.
    /// </summary>
    [Serializable]
    public class LegendsFrameThemeSettingsSerializable
    {
        /// <summary>
        /// legend frame title
        /// </summary>
        public string Title { get; set; }
        /// <summary>
        /// style of title
        /// </summary>
        public MapInfo.Styles.Font TitleStyle { set; get; }
        /// <summary>
        /// Style of TitleStyleForeColor title
        /// </summary>
        private Color _titleStyleForeColor = Color.Empty;

        /// <summary>
        /// The title style fore color.
        /// </summary>
        [XmlIgnore]
        public Color TitleStyleForeColor { set { _titleStyleForeColor = value; } get { return _titleStyleForeColor; } }

        /// <summary>
        /// The title style fore color html.
        /// </summary>
        [XmlElement("TitleStyleForeColor")]
        public string TitleStyleForeColorHtml
        {
            // The XML stores this colour as an HTML colour code. The Color property is ignored by
            // the serializer because a Color does not serialize to a usable element.
            // ColorTranslator.ToHtml writes only red, green and blue, so any alpha value is lost
            // when the settings are saved.
            get { return ColorTranslator.ToHtml(_titleStyleForeColor); }
            // On load this setter is the only path that restores the colour. A value that
            // ColorTranslator.FromHtml cannot parse throws, which aborts deserialization of the
            // whole settings object.
            set { _titleStyleForeColor = ColorTranslator.FromHtml(value); }
        }

        /// <summary>
        /// Style of TitleStyleBackColor title
        /// </summary>
        private Color _titleStyleBackColor = Color.Empty;

        /// <summary>
        /// The title style back color.
        /// </summary>
        [XmlIgnore]
        public Color TitleStyleBackColor { set { _titleStyleBackColor = value; } get { return _titleStyleBackColor; } }

        /// <summary>
        /// The title style back color html.
        /// </summary>
        [XmlElement("TitleStyleBackColor")]
        public string TitleStyleBackColorHtml
        {
            // This uses the same HTML encoding as the title fore colour. An unset colour
            // (Color.Empty) is written so that FromHtml reads it back as Color.Empty, which keeps
            // "not set" distinct from black.
            get { return ColorTranslator.ToHtml(_titleStyleBackColor); }
            // If you rename the element here, templates saved earlier will no longer load this
            // colour and it stays Color.Empty.
            set { _titleStyleBackColor = ColorTranslator.FromHtml(value); }
        }

        /// <summary>
        /// The sub title.
        /// </summary>
        public string SubTitle { get; set; }
        /// <summary>
        /// style of sub title
        /// </summary>
        public MapInfo.Styles.Font SubTitleStyle { get; set; }
        /// <summary>
        /// Style of subTitleStyleForeColor title
        /// </summary>
        private Color _subTitleStyleForeColor = Color.Empty;

        /// <summary>
        /// The sub title style fore color.
        /// </summary>
        [XmlIgnore]
        public Color SubTitleStyleForeColor { set { _subTitleStyleForeColor = value; } get { return _subTitleStyleForeColor; } }

        /// <summary>
        /// The sub title style fore color html.
        /// </summary>

        [XmlElement("SubTitleStyleForeColor")]
        public string SubTitleStyleForeColorHtml
        {
            // The element name "SubTitleStyleForeColor" is kept equal to the ignored Color
            // property's name so the XML reads as if that property were serialized directly.
            get { return ColorTranslator.ToHtml(_subTitleStyleForeColor); }
            // The colour is parsed into the backing field, so SubTitleStyleForeColor reflects the
            // loaded value straight after deserialization.
            set { _subTitleStyleForeColor = ColorTranslator.FromHtml(value); }
        }

        /// <summary>
        /// Style of SubTitleStyleBackColor title
        /// </summary>
        private Color _subTitleStyleBackColor = Color.Empty;

        /// <summary>
        /// The sub title style back color.
        /// </summary>
        [XmlIgnore]
        public Color SubTitleStyleBackColor { set { _subTitleStyleBackColor = value; } get { return _subTitleStyleBackColor; } }

        /// <summary>
        /// The sub title style back color html.
        /// </summary>
        [XmlElement("SubTitleStyleBackColor")]
        public string SubTitleStyleBackColorHtml
        {
            // ToHtml may emit a known colour name instead of a hex code. FromHtml accepts both
            // forms, so either survives a round trip.
            get { return ColorTranslator.ToHtml(_subTitleStyleBackColor); }
            // Invalid text in this element throws during load rather than falling back to
            // Color.Empty.
            set { _subTitleStyleBackColor = ColorTranslator.FromHtml(value); }

        }
        /// <summary>
        /// RowTextStyle
        /// </summary>
        public MapInfo.Styles.Font RowTextStyle { get; set; }
        /// <summary>
        /// Style of RowTextStyleForeColor
        /// </summary>
        private Color _rowTextStyleForeColor = Color.Empty;

        /// <summary>
        /// The row text style fore color.
        /// </summary>
        [XmlIgnore]
        public Color RowTextStyleForeColor { set { _rowTextStyleForeColor = value; } get { return _rowTextStyleForeColor; } }

        /// <summary>
        /// The row text style fore color html.
        /// </summary>
        [XmlElement("RowTextStyleForeColor")]
        public string RowTextStyleForeColorHtml
        {
            // This is the row text colour. Alpha is dropped here in the same way as for the other
            // colours.
            get { return ColorTranslator.ToHtml(_rowTextStyleForeColor); }
            // The backing field starts as Color.Empty. It therefore keeps that value when the
            // element is absent from older XML.
            set { _rowTextStyleForeColor = ColorTranslator.FromHtml(value); }
        }

        /// <summary>
        /// Style of RowTextStyleBackColor title
        /// </summary>
        private Color _rowTextStyleBackColor = Color.Empty;

        /// <summary>
        /// The row text style back color.
        /// </summary>
        [XmlIgnore]
        public Color RowTextStyleBackColor { set { _rowTextStyleBackColor = value; } get { return _rowTextStyleBackColor; } }

        /// <summary>
        /// The row text style back color html.
        /// </summary>
        [XmlElement("RowTextStyleBackColor")]
        public string RowTextStyleBackColorHtml
        {
            // The same encoding is used as for the row fore colour. A transparent colour would
            // return opaque after a save and load.
            get { return ColorTranslator.ToHtml(_rowTextStyleBackColor); }
            // Parsing happens only when the serializer finds this element.
            set { _rowTextStyleBackColor = ColorTranslator.FromHtml(value); }
        }

        /// <summary>
        /// Show Ranges with 0 items
        /// </summary>
        public bool ShowEmptyRanges { get; set; }
        /// <summary>
        /// Show count for ranges
        /// </summary>
        public bool ShowRangeCount { get; set; }
        /// <summary>
        /// sort decending
        /// </summary>
        public bool Assending { get; set; }
        /// <summary>
        /// separator for min value to max value
        /// </summary>
        public string RangeLabel { get; set; }

        /// <summary>
        /// Show the range label
        /// </summary>
        public bool ShowRangeLabel { get; set; }

        /// <summary>
        /// replace 'All Other' with NO DATA
        /// </summary>
        public bool ShowLegendLabelString { get; set; }
        /// <summary>
        /// style of border
        /// </summary>
        public MapInfo.Mapping.Legends.LegendFrameBorder Border { get; set; }
        /// <summary>
        /// Style of BorderStylePattern
        /// </summary>
        public int BorderStylePattern { get; set; }
        /// <summary>
        /// The border style width.
        /// </summary>
        public double BorderStyleWidth { get; set; }
        /// <summary>
        /// Style of BorderStyleColor
        /// </summary>
        private Color _borderStyleColor = Color.Empty;

        /// <summary>
        /// The border style color.
        /// </summary>
        [XmlIgnore]
        public Color BorderStyleColor { set { _borderStyleColor = value; } get { return _borderStyleColor; } }

        /// <summary>
        /// The border style color html.
        /// </summary>
        [XmlElement("BorderStyleColor")]
        public string BorderStyleColorHtml
        {
            // The border line style is split into pattern, width and this colour because the style
            // object itself is not stored.
            get { return ColorTranslator.ToHtml(_borderStyleColor); }
            // A parse failure here throws. A missing element leaves the border colour as
            // Color.Empty.
            set { _borderStyleColor = ColorTranslator.FromHtml(value); }
        }
    }
}
