
/*
 * An enum marking a column as holding counts or amounts, then handler delegates for map actions.
 * These cover refreshing, branch location reports, showing a selected area and plotting an
 * address. They also cover the current-file filter, file and filter dialogs, and showing the
 * legend on the map, each with its own event-arguments type.
 */
namespace LANVARIO.Map.Events
{
    public enum ColumnValueType
    {
        Count,
        Amount
    }

    public delegate void RefreshMapClickedHandler(object sender, RefreshMapClickedEventArgs e);   

    public delegate void BranchLocationReportHandler(object sender, BranchLocationReportEventArgs e);

    public delegate void DisplaySelectedAreaHandler(object sender, DisplaySelectedAreaEventArgs e);

    public delegate void PlotAnAddressHandler(object sender, PlotAnAddressEventArgs e);

    public delegate void ShowCurrentFileFilterDialogHandler(object sender, ShowCurrentFileFilterDialogEventArgs e);

    public delegate void ShowFileDialogHandler(object sender, ShowFileDialogEventArgs e);

    public delegate void ShowFilterDialogHandler(object sender, ShowFilterDialogEventArgs e);

    public delegate void ShowLegendOnMapChangedHandler(object sender, ShowLegendOnMapEventArgs e);
}
