using System;

namespace LANVARIO.Map.Entities
{
    /// <summary>
    /// Auto places labels automatically; Manual uses manually placed labels.
    /// </summary>
    public enum LabelOption
    {
        None,
        Auto,
        Manual
    }

    /// <summary>
    /// Values run from State 0 up to Tract 3, most general to most detailed, which is the reverse
    /// of LegacyMapLevel.
    /// </summary>
    public enum AreaType
    {
        Tract = 3,
        County = 2,
        MSA = 1,
        State = 0
    }

    /// <summary>
    /// Names the three layer style kinds: symbol, line and area.
    /// </summary>
    public enum LayerStyleType
    {
        Symbol,
        Line,
        Area
    }

    /// <summary>
    /// Defines the Map Legacy Variable Type
    /// </summary>
    public enum LegacyVariableType
    {
        /// <summary>
        /// counted variable
        /// </summary>
        Count,
        /// <summary>
        /// amounted variable
        /// </summary>
        Amount
    }

    /// <summary>
    /// Defines Legacy theme type
    /// </summary>
    public enum LegacyThemeType
    {
        /// <summary>
        /// solid color theme (clear=false)
        /// </summary>
        RangeSolid,
        /// <summary>
        /// transparent theme (clear=true)
        /// </summary>
        RangeTransparent,
        /// <summary>
        /// dot density theme
        /// </summary>
        DotDensity,
        /// <summary>
        /// pie chart theme
        /// </summary>
        Pie
    }

    /// <summary>
    /// Defines the Map Hierchary Level
    /// </summary>
    public enum LegacyMapLevel
    {
        /// <summary>
        /// poi - tract
        /// </summary>
        Tract,
        /// <summary>
        /// county (11 characters)
        /// </summary>
        County,
        /// <summary>
        /// metropolitan statistical area
        /// </summary>
        MSA,
        /// <summary>
        /// state (2 characters)
        /// </summary>
        State
    }

    /// <summary>
    /// Defines Map Tag types
    /// </summary>
    public enum LegacyTagType
    {
        /// <summary>
        /// regular shaded (counted or amounted) map
        /// </summary>
        Normal,
        /// <summary>
        /// customized customer map
        /// </summary>
        CustCoord,
        /// <summary>
        /// branch locations map
        /// </summary>
        Branch,
        /// <summary>
        /// special hidden map
        /// </summary>
        SpecialHidden,
        /// <summary>
        /// special visible map
        /// </summary>
        SpecialVisible
    }

    /// <summary>
    /// Defines 3.9 Size Methods
    /// </summary>
    public enum LegacySizeMethod
    {
        /// <summary>
        /// apply to all values regardless
        /// </summary>
        All,
        /// <summary>
        /// adjustment only for values over
        /// </summary>
        GreaterThan,
        /// <summary>
        /// adjustment only for values under
        /// </summary>
        LessThan,
        /// <summary>
        /// between user ranged
        /// </summary>
        Between
    }

    /// <summary>
    /// Defines application mode to set a color for all selected areas and tracts.
    /// </summary>
    public enum LegacyOneColorType
    {
        /// <summary>
        /// Names who a single color applies to: all branches, selected institutions or selected
        /// holding companies.
        /// </summary>
        AllBranches,
        SelectedInstitutions,
        SelectedHoldingCompanies
    }

    /// <summary>
    /// Defines Range Method
    /// </summary>
    public enum LegacyRangeDistMethod
    {
        /// <summary>
        /// Custom is -1 so it lies outside the non-negative method values; Default equals zero.
        /// </summary>
        Default = 0,
        Custom = -1,
        EqualCount = 1,
        EqualRangeSize = 2,
        NaturalBreak = 3,
        StandardDeviation = 4,
        /// <summary>
        /// A method this program cannot apply; the ranged settings are dropped.
        /// </summary>
        Unknown = -2
    }

    /// <summary>
    /// All, MapArea and Custom select the geographic scope.
    /// </summary>
    public enum LegacyGeoType
    {
        All,
        MapArea,
        Custom
    }
}
