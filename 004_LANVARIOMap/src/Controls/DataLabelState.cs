/*
 * A dialog outcome enum for data labels and a two-value apply-preference enum.
 */
namespace LANVARIO.Map.Controls
{
    public enum DataLabelState
    {
        OK,
        Cancel,
        None
    }

    public enum DataLabelApplyPrefrence
    {
        LayerPrefrence,
        Default
    }
}
