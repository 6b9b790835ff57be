/*
 * Holds the settings of a map grid (size, cell counts, bounds, labels, line look and grid values)
 * in a serializable class, where the line colour goes to XML as an HTML colour string and its
 * alpha as a separate element.
 */
using System;
using MapInfo.Data;
using MapInfo.Tools;
using System.Windows.Forms;
using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Styles;
using System.Xml;
using System.Xml.Schema;
using MapInfo.Persistence;
using MapInfo.Engine;
using MapInfo;
using System.Drawing;
using System.Xml.Serialization;

namespace LANVARIO.Map
{
    [Serializable]
    public class GridAtlas
    {
        public float Width { get; set; }

        public float Height { get; set; }

        public int Col { get; set; }

        public int Row { get; set; }

        public DRect Bounds { get; set; }

        public bool ShowGridLabels { get; set; }

        private Color _LineColor = Color.Empty;

        [XmlIgnore]
        public Color LineColor
        {
            get { return _LineColor; }
            set { _LineColor = value; }
        }

        /// <summary>
        /// ToHtml drops alpha, so on read the colour takes the alpha held at that moment;
        /// ColorAlpha, declared after this, is read later and sets the alpha again.
        /// </summary>
        [XmlElement("LineColor")]
        public string LineColorHtml
        {
            get
            { return System.Drawing.ColorTranslator.ToHtml(_LineColor); }
            set
            { _LineColor = System.Drawing.Color.FromArgb(ColorAlpha, System.Drawing.ColorTranslator.FromHtml(value)); }
        }

        public int ColorAlpha
        {
            get { return _LineColor.A; }
            // Keeps the red, green and blue of the current colour and swaps only the alpha;
            // FromArgb throws for values outside 0 to 255.
            set { _LineColor = Color.FromArgb(value, _LineColor); }
        }

        public int LineWidth { get; set; }

        public int LineType { get; set; }

        public int LineOpacity { get; set; }

        public int LinePattern { get; set; }

        /// <summary>
        /// Not written to XML, so it is not restored on deserialization.
        /// </summary>
        [XmlIgnore]
        public Style LineStyle { get; set; }

        public string HorizontalGridValue { get; set; }

        public string VerticalGridValue { get; set; }
    }
}
