/*
 * Enums for a file dialog's mode, open or save, and its content type, plus a toolbar-button click
 * delegate.
 */
namespace LANVARIO.Map.Events
{
    public enum DialogMode
    {
        Open,
        Save
    }

    public enum DialogType
    {
        LAR,
        SavedArea,
        Map,
        CustomCoordinate
    }

    public delegate void ToolBarButtonClickDelegate(object sender, ToolBarButtonClickEventArgs e);
}
