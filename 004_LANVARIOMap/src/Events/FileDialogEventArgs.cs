/*
 * Carries data between the map views and their handlers. Each class derives from System.EventArgs
 * and is a set of settable properties with an empty constructor, except
 * ToolBarButtonClickEventArgs, whose button name is given at construction. Several of the dialog
 * classes hold an IsOK flag next to the values the dialog works with.
 */
namespace LANVARIO.Map.Events
{
    public class AddToAssesmentAreaEventArgs : System.EventArgs
    {
        /// <summary>
        /// The property has no initializer and starts null, so whoever raises or handles the event
        /// must assign a collection before adding to it.
        /// </summary>
        public System.Collections.ObjectModel.Collection<WKFS.Wiz.Context.Geography> CensusTracts { get; set; }

        public AddToAssesmentAreaEventArgs()
        {
        }
    }

    public class BranchLocationReportEventArgs : System.EventArgs
    {
        /// <summary>
        /// This list is null until it is assigned; nothing in these classes creates one.
        /// </summary>
        public System.Collections.Generic.List<LANVARIO.Map.Entities.BranchLocation> BranchLocationReport { get; set; }

        public string FileNameList { get; set; }

        /// <summary>
        /// Radius is held as text, and nothing here parses or range-checks it.
        /// </summary>
        public string Radius { get; set; }

        public BranchLocationReportEventArgs()
        {
        }
    }

    public class DisplaySelectedAreaEventArgs : System.EventArgs
    {
        public bool DisplaySelectedAreaOnly { get; set; }

        public DisplaySelectedAreaEventArgs()
        {
        }
    }

    public class PlotAnAddressEventArgs : System.EventArgs
    {
        public Location Location { get; set; }

        public bool IsOK { get; set; }

        public PlotAnAddressEventArgs()
        {
        }
    }

    public class RefreshMapClickedEventArgs : System.EventArgs
    {
        public RefreshMapClickedEventArgs()
        {
        }
    }

    public class ShowCurrentFileFilterDialogEventArgs : System.EventArgs
    {
        public bool IsOK { get; set; }

        public System.Collections.ObjectModel.Collection<WKFS.Wiz.Context.Filter> Filters { get; set; }

        public ColumnValueType ColumnVlaue { get; set; }

        public string CurrentFileName { get; set; }

        public string FilterState { get; set; }

        public ShowCurrentFileFilterDialogEventArgs()
        {
        }
    }

    public class ShowFileDialogEventArgs : System.EventArgs
    {
        /// <summary>
        /// Type and Mode start at the zero value of their enums unless the raiser sets them.
        /// </summary>
        public DialogType Type { get; set; }

        public DialogMode Mode { get; set; }

        public int SavedContentType { get; set; }

        public bool IsOK { get; set; }

        public string FilePath { get; set; }

        public ShowFileDialogEventArgs()
        {
        }
    }

    public class ShowFilterDialogEventArgs : System.EventArgs
    {
        public bool IsOK { get; set; }

        public System.Collections.ObjectModel.Collection<WKFS.Wiz.Context.Filter> Filters { get; set; }

        public string FilterState { get; set; }

        public string LarDbName { get; set; }

        public ShowFilterDialogEventArgs()
        {
        }
    }

    public class ShowLegendOnMapEventArgs : System.EventArgs
    {
        public bool ShowLegendOnMap { get; set; }

        public ShowLegendOnMapEventArgs()
        {
        }
    }

    public class ToolBarButtonClickEventArgs : System.EventArgs
    {
        /// <summary>
        /// ButtonName is filled by the constructor but stays settable afterwards.
        /// </summary>
        public string ButtonName { get; set; }

        public ToolBarButtonClickEventArgs(string buttonName)
        {
            this.ButtonName = buttonName;
        }
    }
}
