using System;
using System.Drawing;
using System.Xml.Serialization;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Inflection settings of a ranged theme as they are saved with a map (XML-serialized).
    /// </summary>
    [Serializable]
    public class InflectionSerializable
    {
        public bool Inflected { get; set; }

        public int InflectionIndex { get; set; }

        [XmlIgnore]
        public Color InflectionColor { get; set; }

        /// <summary>
        /// Color is not XML-serializable, so it is written as its ARGB value.
        /// </summary>
        [XmlElement("InflectionColor")]
        public int InflectionColorArgb
        {
            get { return InflectionColor.ToArgb(); }
            set { InflectionColor = Color.FromArgb(value); }
        }
    }
}
