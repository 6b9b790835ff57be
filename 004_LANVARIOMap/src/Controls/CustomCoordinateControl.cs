/*
 * Sources for applying custom coordinate settings, which add an OptionMenu value, and a delegate
 * for refreshed coordinate lists.
 */
namespace LANVARIO.Map.Controls
{
    public enum CustomCoordinateApplyPrefrence
    {
        LayerPrefrence,
        Default,
        OptionMenu
    }

    public delegate void RefreshedCustomCoordinateListHandler(object sender, RefreshedCustomCoordinateListEventArgs e);
}
