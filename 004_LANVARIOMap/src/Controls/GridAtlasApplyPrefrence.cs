/*
 * Three apply-preference enums, for grid atlas, layer and time scale, each holding only
 * LayerPrefrence and Default.
 */
namespace LANVARIO.Map.Controls
{
    public enum GridAtlasApplyPrefrence
    {
        LayerPrefrence,
        Default
    }
    public enum LayerApplyPrefrence
    {
        LayerPrefrence,
        Default
    }

    public enum TimeScaleApplyPrefrence
    {
        LayerPrefrence,
        Default
    }
}
