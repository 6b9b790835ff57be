/*
 * Names two sources of layer visibility: LayerControl or BranchLocation.
 */
namespace LANVARIO.Map.Controls
{
    public enum LayerVisiblePrefrence
    {
        LayerControl,
        BranchLocation
    }
}
