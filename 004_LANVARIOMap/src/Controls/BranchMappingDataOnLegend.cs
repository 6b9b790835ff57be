/*
 * Holds the filter and display choices behind one branch-mapping legend entry in a form that XML
 * serialization can save and restore. Most values are plain properties. The color and the point
 * symbol are kept out of XML by [XmlIgnore]. Each of these sits in a private backing member that
 * is exposed twice: once as a property for code, and once as a serializable twin that converts on
 * every get and set. Both views of a pair read and write the same backing member, so changing
 * either one changes the other.
 */
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Xml.Serialization;
using MapInfo.Styles;

namespace LANVARIO.Map.Controls
{
    [Serializable]
    public class BranchMappingDataOnLegend
    {
        public int DataSourceIndex { get; set; }
        public Int16 BranchLocationTag { get; set; }
        public string BranchLocationText { get; set; }
        public bool BankTypeAll { get; set; }
        public string BankTypes { get; set; }
        public bool BranchDepositAll { get; set; }
        public int BranchDepositOperator { get; set; }
        public string BranchDepositLeftAmount { get; set; }
        public string BranchDepositRightAmount { get; set; }
        public bool isEntireInstituteSelected { get; set; }
        public bool isEntireHCSelected { get; set; }
        public string InstituteIds { get; set; }
        public string HoldingIds { get; set; }
        public string MaxIndividualIteems { get; set; }
        public bool displayRestSelected { get; set; }
        /// <summary>
        /// Stays Color.Empty until it is set directly or by deserializing the Color element.
        /// </summary>
        private Color _displayRestColor = Color.Empty;
        [XmlIgnore]
        public Color displayRestColor
        {
            get
            {

                return _displayRestColor;
            }
            set
            {
                _displayRestColor = value;

            }
        }
        /// <summary>
        /// This is the XML element Color. ToHtml writes a color name or #RRGGBB with no alpha
        /// channel, so a translucent color comes back opaque after a round trip through FromHtml.
        /// </summary>
        [XmlElement("Color")]
        public string ColorHtml
        {
            get
            {
                return System.Drawing.ColorTranslator.ToHtml(_displayRestColor);
            }
            set
            {
                _displayRestColor = System.Drawing.ColorTranslator.FromHtml(value);
            }
        }

        /// <summary>
        /// XmlSerializer writes only public members, so this private property reaches the XML only
        /// through defaultBranchSymbolSerializable.
        /// </summary>
        private BasePointStyle _defaultBranchSymbol { get; set; }
        [XmlIgnore]
        public BasePointStyle defaultBranchSymbol
        {
            get
            {
                return _defaultBranchSymbol;

            }
            set
            {
                _defaultBranchSymbol = value;
            }
        }

        /// <summary>
        /// Converts through StyleInfo on each access, so the saved element reflects whatever symbol
        /// is current when serialization runs, and loading replaces the symbol used by
        /// defaultBranchSymbol.
        /// </summary>
        [XmlElement("defaultBranchSymbol")]
        public BasePointStyleSerializable defaultBranchSymbolSerializable
        {
            get
            {
                return LANVARIO.Map.Entities.StyleInfo.GetPointStyleSerializable(_defaultBranchSymbol);
            }
            set
            {
                _defaultBranchSymbol = LANVARIO.Map.Entities.StyleInfo.GetPointStyle(value);

            }
        }
        public int ColorByColumn { get; set; }
        public bool GraduatedSymbolApplied { get; set; }
        public int LabelByColumn { get; set; }
        public List<CustomArea> prevLastSelectedCustomArea { get; set; }
        public List<UserDefinedSettings> prevLastSelectedAssessmentArea { get; set; }
    }
}
