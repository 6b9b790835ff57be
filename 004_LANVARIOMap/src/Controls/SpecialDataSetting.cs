/*
 * Plain property holders with no behaviour of their own: FormState keeps a form's live MapInfo
 * objects and label tables, while the three settings classes keep styling as strings and numbers
 * and are marked Serializable.
 */
using System;
using System.Collections.Generic;
using MapInfo.Styles;

namespace LANVARIO.Map.Controls
{
    public class FormState
    {
        public string GeoBreakDownArea { get; set; }
        public string DataFileDisplay { get; set; }
        public Boolean MapView { get; set; }
        public LANVARIO.Map.Entities.AreaType Type { get; set; }

        public MapInfo.Mapping.LabelLayer DataLabel { get; set; }

        /// <summary>
        /// Keys are plain integers whose meaning is set by callers; like every reference property
        /// here, it stays null until assigned.
        /// </summary>
        public Dictionary<Int32, System.Data.DataTable> DataLabelTable { get; set; }
 
        public MapInfo.Styles.Font DataLabelFont { get; set; }

    }


    /// <summary>
    /// Colors and font size are stored as strings and line and fill styles as integers, so callers
    /// convert them to and from MapInfo styles.
    /// </summary>
    [Serializable()]
    public class DefaultBranchLocationMapSetting
    {
        public String FontName { get; set; }
        public String FontCode { get; set; }
        public String FontSize { get; set; }
        public String FontForeColor { get; set; }
        
        public Double LineWidth { get; set; }
        public String LineColor { get; set; }
        public Int32 LineStyle { get; set; }

        public String FillColor { get; set; }
        public Int32 FillStyle { get; set; }
        public Double Transparency { get; set; }


    }

    [Serializable()]
    public class DataLabelSetting
    {
        public Double Transparency { get; set; }

        public Boolean DisplayValuesOnly { get; set; }

        public Double BackTransparency { get; set; }
    }

    [Serializable()]
    public class CustomCordSymbolSetting
    {

        public string FontStyleString { get; set; }

        public double Transparency { get; set; }
    }
}
