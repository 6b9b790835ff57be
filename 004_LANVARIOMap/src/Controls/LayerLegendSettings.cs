/*
 * Apply-preference enums for themes. The shading, overlay and pie variants add dialog and
 * change-display sources to LayerPrefrence and Default, and shading and overlay also have None.
 * The pie chart, range and overlay ones hold only the two base values.
 */
namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Default is 3 here but 1 in the two-value enums, so casting between these types by number
    /// mixes up their values.
    /// </summary>
    public enum ThemeShadingApplyPrefrence
    {
        LayerPrefrence,
        ModifyThemeDialog,
        RangeChangeDisplay,
        Default,
        None
    }

    public enum ThemeOverlayApplyPrefrence
    {
        LayerPrefrence,
        ModifyOverlayDialog,
        OverlayChangeDisplay,
        Default,
        None
    }

    public enum PieChartApplyPrefrence
    {
        LayerPrefrence,
        Default
    }

    public enum PieApplyPrefrence
    {
        LayerPrefrence,
        ModifyPieDialog,
        ChangeDisplay,
        Default
    }

    public enum RangeApplyPrefrence
    {
        LayerPrefrence,
        Default
    }

    public enum OverlayApplyPrefrence
    {
        LayerPrefrence,
        Default
    }
}
