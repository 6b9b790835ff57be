/*
 * Declares where branch location map settings are applied from, and a handler delegate taking
 * RefreshedPMMBranchLocationEventArgs.
 */
namespace LANVARIO.Map.Controls
{
    public enum BranchLocationMapApplyPrefrence
    {
        LayerPrefrence,
        Default
    }

    public delegate void RefreshedPMMBranchLocationHandler(object sender, RefreshedPMMBranchLocationEventArgs e);
}
