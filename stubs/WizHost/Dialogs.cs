// Stand-in for the host program's dialogs (namespaces WKFS.CRAWiz.UI.*): the file, map, plot-an-address and
// filter dialogs the mapping program shows. No dialog is drawn here: each hands back what its caller set
// (a preselected file, a loaded filter state) and answers as a dialog that was closed without a choice.
using System.Collections.ObjectModel;
using WKFS.CRAWiz.Contracts.Data;

namespace WKFS.CRAWiz.UI.OpenDialog
{
    /// <summary>
    /// A file as the dialogs list it; only its path is kept.
    /// </summary>
    public class File
    {
        public File(object folder, string path, string name, string type, object modified)
        {
            Path = path;
        }

        public string Path { get; private set; }
    }

    public class OpenDialogResult<T>
    {
        public OpenDialogResult(bool isSuccessful, T selection)
        {
            IsSuccessful = isSuccessful;
            Selection = selection;
        }

        public bool IsSuccessful { get; private set; }

        public T Selection { get; private set; }
    }

    public class SaveDialogResult
    {
        public SaveDialogResult(bool isSuccessful, string selection)
        {
            IsSuccessful = isSuccessful;
            Selection = selection;
        }

        public bool IsSuccessful { get; private set; }

        public string Selection { get; private set; }
    }

    public class OpenDialogViewModel
    {
        public File SelectedFile { get; set; }
    }
}

namespace WKFS.CRAWiz.UI.FileDialog
{
    using WKFS.CRAWiz.UI.OpenDialog;

    public class FileDialogViewModel : OpenDialogViewModel
    {
        public Collection<string> RestrictedPaths { get; } = new Collection<string>();

        public string InitialFolder { get; set; }
    }

    /// <summary>
    /// Opens a LAR or peer file; succeeds only with a file already selected.
    /// </summary>
    public class FileDialog
    {
        public FileDialog(MapWizContext context)
        {
        }

        public FileDialogViewModel ViewModel { get; } = new FileDialogViewModel();

        public OpenDialogResult<File> ShowOpen()
        {
            return new OpenDialogResult<File>(ViewModel.SelectedFile != null, ViewModel.SelectedFile);
        }
    }
}

namespace WKFS.CRAWiz.UI.MapDialog
{
    using WKFS.CRAWiz.UI.OpenDialog;

    public class MapDialogViewModel : OpenDialogViewModel
    {
        /// <summary>
        /// What is being saved: the map's SavedMapType value.
        /// </summary>
        public int SavedContentType { get; set; }
    }

    /// <summary>
    /// Opens or saves a map; succeeds only with a file already selected, and saves under its path.
    /// </summary>
    public class MapDialog
    {
        public MapDialog(MapWizContext context)
        {
        }

        public MapDialogViewModel ViewModel { get; } = new MapDialogViewModel();

        public OpenDialogResult<MapItem> ShowOpen()
        {
            File file = ViewModel.SelectedFile;
            return new OpenDialogResult<MapItem>(file != null, file == null ? null : new MapItem { Path = file.Path });
        }

        public SaveDialogResult ShowSave()
        {
            File file = ViewModel.SelectedFile;
            return new SaveDialogResult(file != null, file == null ? null : file.Path);
        }
    }
}

namespace WKFS.CRAWiz.UI.PlotAnAddress
{
    public class GeocodeResult
    {
        public bool IsMatched { get; set; }

        public decimal Latitude { get; set; }

        public decimal Longitude { get; set; }

        public string matchedAddress { get; set; }
    }

    /// <summary>
    /// Asks for an address and geocodes it through the host; here it closes without an address.
    /// </summary>
    public class PlotAnAddressDialog
    {
        public PlotAnAddressDialog(MapWizContext context)
        {
        }

        public GeocodeResult GeocodeResult { get; } = new GeocodeResult();

        public bool IsZoomToAddress { get; set; }

        public bool? ShowDialog()
        {
            return false;
        }
    }
}

namespace WKFS.CRAWiz.UI.Filter
{
    /// <summary>
    /// Chooses filters; the filter state is the dialog's own text form of the choice, handed back as loaded.
    /// </summary>
    public class FilterDialog
    {
        private string filterState;

        public FilterDialog(MapWizContext context)
        {
        }

        public Collection<WizFilter> SelectedFilters { get; } = new Collection<WizFilter>();

        public void LoadFilterState(string state)
        {
            filterState = state;
        }

        public string GetFilterState()
        {
            return filterState;
        }

        public bool? ShowDialog()
        {
            return false;
        }
    }

    /// <summary>
    /// The filter dialog for the file that is open, with its column value (0 count, 1 amount) and file name.
    /// </summary>
    public class NamedFilterDialog : FilterDialog
    {
        public NamedFilterDialog(MapWizContext context) : base(context)
        {
        }

        public int ColumnValue { get; set; }

        public string CurrentFileName { get; set; }
    }
}
