using System;
using System.Drawing;
using MapInfo.Mapping.Thematics;
using System.Windows.Forms;

namespace LANVARIO.Map.Controls
{
    [Serializable]
    public class DotDensityChangeSettingsDialog
    {
        /// <summary>
        /// Alpha is set after the field initialiser, so a new instance starts as Empty's RGB with
        /// full opacity.
        /// </summary>
        public DotDensityChangeSettingsDialog()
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
        /// Color is not XML serialisable, so it is stored through DotColorHtml and DotColorAlpha
        /// instead.
        /// </summary>
        private Color _DotColor = System.Drawing.Color.Empty;

        /// <summary>
        /// Gets/Sets the Dot Color
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public Color DotColor
        {
            get { return _DotColor; }
            set { _DotColor = value; }
        }

        /// <summary>
        /// Gets or sets the dot color as an HTML string value
        /// </summary>
        [System.Xml.Serialization.XmlElement("DotColor")]
        public string DotColorHtml
        {
            // The HTML form drops alpha, so opacity is saved separately through DotColorAlpha.
            get { return System.Drawing.ColorTranslator.ToHtml(_DotColor); }
            // Setting this replaces the whole colour, so XML element order decides whether a
            // loaded alpha survives.
            set { _DotColor = System.Drawing.ColorTranslator.FromHtml(value); }
        }

        public int DotColorAlpha
        {
            get { return this._DotColor.A; }
            // Keeps RGB and replaces alpha; values outside 0 to 255 make FromArgb throw.
            set { this._DotColor = System.Drawing.Color.FromArgb(value, this._DotColor); }
        }

        /// <summary>
        /// Creates a shallow copy of these settings
        /// </summary>
        /// <returns>DotDensityChangeSettingsDialog</returns>
        public DotDensityChangeSettingsDialog Copy()
        {
            // Color and the enum are value types, so the copy shares no mutable state with the
            // original.
            return (DotDensityChangeSettingsDialog)this.MemberwiseClone();
        }

        /// <summary>
        /// This checks if settings are same or not
        /// </summary>
        /// <param name="settings">DotDensitySettings</param>
        /// <returns>Boolean</returns>
        public bool CompareTo(DotDensityChangeSettingsDialog settings)
        {
            // Throws if settings is null. Color equality also compares named state, so a named and
            // an ARGB colour with the same channels differ.
            if (settings.DotSize != this.DotSize || settings.ValuePerDot != this.ValuePerDot ||
               !(settings.DotColor.Equals(this.DotColor)))
            {
                return false;
            }

            return true; // nothing changed
        }
    }
}
