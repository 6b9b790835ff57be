/*
 * Holds two serializable sets of pie chart theme options. PieChartSettings keeps size, angle,
 * orientation and border options; its border color is skipped by the XML serializer as a Color and
 * is written and read instead as an HTML color string through BorderStyleColorHtml, which shares
 * the same backing field. PieThemeChartChangeSettings keeps a smaller set of options with a
 * shallow copy and a field-by-field match check.
 */
using System;

using MapInfo.Engine;
using MapInfo.Mapping.Thematics;
using MapInfo.Styles;

namespace LANVARIO.Map.Controls
{
    [Serializable()]
    public class PieChartSettings
    {
        public bool Graduated { get; set; }
        public bool Half { get; set; }

        public PaperSize PaperSize { get; set; }
        public double DataValueAtSize { get; set; }
        public GraduateSizeBy GraduateSizeBy { get; set; }
        public short StartAngle { get; set; }
        public bool Clockwise { get; set; }
        public Orientation Orientation { get; set; }
        [System.Xml.Serialization.XmlIgnore()]
        public BaseLineStyle BorderStyle { get; set; }
        public Int32 BorderStylePattern { get; set; }
        public Double BorderStyleWidth { get; set; }

        /// <summary>
        /// Starts as Color.Empty; both BorderStyleColor and BorderStyleColorHtml read and write
        /// this field, so the XML form round-trips through the string.
        /// </summary>
        private System.Drawing.Color _borderStyleColor = System.Drawing.Color.Empty;
        [System.Xml.Serialization.XmlIgnore()]
        public System.Drawing.Color BorderStyleColor
        {
            get { return _borderStyleColor; }
            set { _borderStyleColor = value; }
        }

        [System.Xml.Serialization.XmlElement("BorderStyleColor")]
        public string BorderStyleColorHtml
        {
            // Known colors come out by name, others as a #RRGGBB hex string; the setter parses
            // either form back.
            get { return System.Drawing.ColorTranslator.ToHtml(_borderStyleColor); }
            set { _borderStyleColor = System.Drawing.ColorTranslator.FromHtml(value); }
        }
    }

    [Serializable()]
    public class PieThemeChartChangeSettings
    {
        public bool Graduated { get; set; }
        public bool Half { get; set; }
        public double Diameter { get; set; }
        public System.Drawing.Color[] DefaultColor { get; set; }

        public PieThemeChartChangeSettings Copy()
        {
            // The copy is shallow: it shares the same DefaultColor array, so changing an element
            // through one instance shows in the other.
            return (PieThemeChartChangeSettings)this.MemberwiseClone();
        }

        public bool CompareTo(PieThemeChartChangeSettings settings)
        {
            if (settings.Graduated != this.Graduated ||
            settings.Half != this.Half ||
            settings.Diameter != this.Diameter)
            {
                return false;
            }

            // Colors are compared only when both arrays are present; if either is null, matching
            // scalars alone return true.
            if (settings.DefaultColor != null && this.DefaultColor != null)
            {
                if (settings.DefaultColor.Length != this.DefaultColor.Length)
                {
                    return false;
                }
                for (int i = 0; i < settings.DefaultColor.Length; i++)
                {
                    if (!settings.DefaultColor[i].Equals(this.DefaultColor[i]))
                    {
                        return false;
                    }
                }
            }

            return true;
        }
    }
}
