/*
 * Lists the kinds of layer preference, one per map feature type, with None as zero and so the
 * default value.
 */
namespace LANVARIO.Map.Controls
{
    public enum LayerprefrenceType
    {
        None,
        DataLabel,
        FixedLayer,
        RangedTheme,
        OverlayTheme,
        DotDensity,
        PieTheme,
        BranchLocationMap,
        GridAtlasMap,
        TimeIntervalMap,
        CustomCoordinate        

    }
}
