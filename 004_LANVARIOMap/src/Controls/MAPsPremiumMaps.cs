using MapInfo.Mapping.Thematics;
using LANVARIO.Map.Entities;
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Xml.Serialization;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Represents the AA Map premium theme settings.
    /// </summary>
    [Serializable]
    public class PMMAssessmentAreaSettings
    {
        /// <summary>
        /// Flags whether the saved session was an assessment area premium map, so restoring it can
        /// reopen that mode.
        /// </summary>
        public bool IsPremiumAssessmentMapSession { get; set; }

        public bool IsOutsideAssessmentTractsVisible { get; set; }

        public bool IsCheckBoxTractChecked { get; set; }      
    }

    /// <summary>
    /// Represents the Branch Location Premium Map Settings
    /// </summary>
    [Serializable]
    public class PMMBranchLocationSettings
    {
        public bool IsPremiumBranchLocationMapSession { get; set; }

        public string SelectedBranchFileList { get; set; }

        public bool DrawCircles { get; set; }

        /// <summary>
        /// Kept as text, so the radius is not checked as a number when settings are saved or
        /// loaded.
        /// </summary>
        public string CircleRadius { get; set; }

        public CompositeStyleSerializable CircleStyle { get; set; }

        /// <summary>
        /// Holds one style per branch entry; a null list is written as an absent element.
        /// </summary>
        public List<CompositeStyleSerializable> BranchStyles { get; set; }
    }

    /// <summary>
    /// Represents the Grid Atlas Premium Map Default Grid Border Settings
    /// </summary>
    public class DefaultGridBorderStyle
    {
        /// <summary>
        /// Defaults for grid borders; this class is not marked Serializable, unlike the session
        /// settings classes.
        /// </summary>
        public Double LineWidth { get; set; }

        public String LineColor { get; set; }

        public Int32 LineStyle { get; set; }

        public String FillColor { get; set; }

        public Int32 FillStyle { get; set; }

        public Double Transparency { get; set; }

        public Boolean IsGridPanelNumbersVisibile { get; set; }
    }

    /// <summary>
    /// Represents the Grid Atlas Premium Map Settings
    /// </summary>
    [Serializable]
    public class PMMGridAtlasSettings
    {
        public bool IsPremiumGridAtlasMapSession { get; set; }

        public bool DrawGrids { get; set; }

        /// <summary>
        /// Grid cell counts or sizes are stored as given; zero or negative values are not rejected
        /// here.
        /// </summary>
        public int HorizontalGridSize { get; set; }

        public int VerticalGridSize { get; set; }

        public string SelectedGridValue { get; set; }

        public bool IsGridPanelNumbersVisibile { get; set; }

        public AreaStyleSerializable GridAreaStyle { get; set; }
    }

    /// <summary>
    /// Represents the Default As-Of Mapping Symbols Settings
    /// </summary>
    public class DefaultTimeScaleMappingSymbolStyleSettings
    {
        public String FontName { get; set; }

        public String FontCode { get; set; }

        public String FontSize { get; set; }

        public String FontForeColor { get; set; }
    }

    /// <summary>
    /// Represents the Time Scale Premium Map Settings
    /// </summary>
    [Serializable]
    public class PMMTimeScaleSettings
    {
        public bool IsPremiumTimeScaleMapSession { get; set; }

        public bool ShowPMMTimeScale { get; set; }

        public string SelectedAnalysisField { get; set; }

        /// <summary>
        /// Null when no time period has been picked; the period fields live in
        /// TimeScaleSelectedMaps.
        /// </summary>
        public TimeScaleSelectedMaps SelectedTimeScale { get; set; }

        public LANVARIO.Windows.MACUI.SlidebarStyle SlidebarStyle { get; set; }

        public int SelectedTimeScaleValue { get; set; }
    }
}
