using System;
using System.Drawing;
using MapInfo.Mapping.Thematics;
using System.Xml.Serialization;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Represents the Dot Density theme settings.
    /// </summary>

    [Serializable]
    public class DotDensitySettings
    {
        /// <summary>
        /// Alpha defaults to 255 so a new theme draws opaque dots.
        /// </summary>
        public DotDensitySettings()
        {
            // set default values

            DotColorAlpha = 255;
        }

        /// <summary>
        /// Gets/Sets the Dot Size
        /// </summary>
        public MapInfo.Mapping.Thematics.DotDensitySize DotSize { get; set; }

        /// <summary>
        /// Gets/Sets the Value Per Dot
        /// </summary>
        public double ValuePerDot { get; set; }

        /// <summary>
        /// Included in these settings but not in the dialog settings copy.
        /// </summary>
        public decimal MaxDots { get; set; }

        /// <summary>
        /// Stored through DotColorHtml and DotColorAlpha because Color itself does not serialise to
        /// XML.
        /// </summary>
        private Color _DotColor = System.Drawing.Color.Empty;

        /// <summary>
        /// Gets/Sets the Dot Color
        /// </summary>
        [XmlIgnore]
        public Color DotColor
        {
            get { return _DotColor; }
            set { _DotColor = value; }
        }

        /// <summary>
        /// Gets or sets the dot color as an HTML string value
        /// </summary>
        [XmlElement("DotColor")]
        public string DotColorHtml
        {
            // ToHtml omits alpha, which travels separately in DotColorAlpha.
            get { return System.Drawing.ColorTranslator.ToHtml(_DotColor); }
            set { _DotColor = System.Drawing.ColorTranslator.FromHtml(value); }
        }

        /// <summary>
        /// Only the alpha byte changes; values outside 0 to 255 throw.
        /// </summary>
        public int DotColorAlpha
        {
            get { return this._DotColor.A; }
            set { this._DotColor = System.Drawing.Color.FromArgb(value, this._DotColor); }
        }
    }
}
