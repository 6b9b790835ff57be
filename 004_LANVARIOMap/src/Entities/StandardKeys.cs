/*
 * Enumerations of the names under which saved map settings are keyed, plus the kinds of saved
 * entries. Map and theme keys sit in one enum, grouped by feature: branch mapping, range theme,
 * pie, overlay, dot density, data labels and display area. Layer and map property keys form a
 * second enum, and print layout parts a third.
 */
namespace LANVARIO.Map.Entities
{
    /// <summary>
    /// Members take implicit values from 0 in declaration order, so inserting or reordering one
    /// shifts the number of every later key.
    /// </summary>
    public enum MapsThemeKeys
    {
        /// <summary>
        /// Contains all the layer settings
        /// </summary>
        BranchMappingSettings,
        /// <summary>
        /// legend setting;
        /// </summary>
        BranchMappingLegendSettings,
        RangeThemeSettings,
        RangeThemeFrame,
        LastSelectedThematicShading,
        RangeThemeLegendItemSettings,
        RangeThemeCustomRanges,
        RangeThemeStyle,
        RangeThemeInflection,
        RangeThemeLayerPosition,
        RangeThemeLayerPosition2,
        RangeThemeIsCustomDisplay,
        /// <summary>
        /// Pie theme keys run from here through PieLegendItemSettings.
        /// </summary>
        PieChartSettings,
        PieThemeFrame,
        PieColumnInformation,
        ThemePieFillStyle,
        ThemePieExpression,
        PieThemeLayerPosition,
        PieThemeIsCustomDisplay,
        PieLegendItemSettings,
        /// <summary>
        /// Overlay theme keys run from here through ThematicOverlayIsCustomDisplay.
        /// </summary>
        ThematicOverlaySettings,
        ThematicOverlayFrame,
        ThematicOverlaySelectedLayer,
        ThematicOverlayLegendItemSettings,
        ThematicOverlayCustomRanges,
        ThematicOverlayStyle,
        ThematicOverlayInflection,
        ThematicOverlayLayerPosition,
        ThematicOverlayIsCustomDisplay,
        DotDensityFrame,
        DotDensitySelectedLayer,
        DotDensityTitleStyle,
        DotDensitySubTitleStyle,
        DotDensityRowTextStyle,
        DotDensityBaseDotValue,
        DotDensityLayerPosition,
        DotDensityIsCustomDisplay,

        /// <summary>
        /// DotDensitySettings comes after the other dot density keys, so its value follows
        /// DotDensityIsCustomDisplay.
        /// </summary>
        DotDensitySettings,
        SeletedDataLabel,
        DataLabelsFont,
        DataLabelsIsCustomDisplay,
        DataLabelsIsDisplayValuesOnly,
        DisplayArea,
        LastSelectedCustomArea,
        LastSelectedAssessmentArea,
        SendToBackControls,
    }
    
    /// <summary>
    /// Layer-level keys; the PMM members cover branch location, grid atlas and its default,
    /// assessment, and time scale.
    /// </summary>
    public enum MapsLayerKeys
    {
        LayerSettings,
        CosmeticSettings,
        OutlineSettings,
        ClipRegionSettings,
        ClipRegionEnabled,
        ManualLabelSettings,
        TempLayersPositions,
        MapPropCensusYear,
        MapPropActivityYear,
        MapPropLarInfo,
        MapPropFilter,
        CurrentFileNode_New,
        PMMBranchLocation,
        PMMGridAtlas,
        PMMGridAtlasDefault,
        PMMAssessment,
        PMMTimeScale

    }   
        
    /// <summary>
    /// Keys for each printable layout part: the map, each theme legend, the cartographic and title
    /// legends, the assessment map legend, and printer and page setup.
    /// </summary>
    public enum PrintLayoutKeys
    {
        MapLayout,
        RangeThemeLegendLayout,
        PieThemeLegendLayout,
        DotDensityThemeLegendLayout,
        OverlayThemeLegendLayout,
        CartographicLegendLayout,
        TitleLegendLayout,     
        PrinterSetting,
        PageSetting,
        AssessmentMapLegendLayout
    }
    
    /// <summary>
    /// Three kinds of saved entries: folder, saved map and print layout.
    /// </summary>
    public enum SavedMapType
    {
        Folder,
        SavedMap,
        PrintLayout

    }
}
