/*
 * Hosts the map control and its toolbar in a WPF window, links them to an external process through
 * a window-message connector and a shared context, and answers the map's requests with dialogs and
 * reports. After Loaded, a one-shot timer calls InitializeMapControls. That method wires the
 * toolbar, the view model and the map's events, then calls SetCraWizContextToMapControl, which
 * reads the host id, server and user from the command line, rebuilds the connector and pushes the
 * user, connection string, years, default LAR and filters into the map. The map's event handlers
 * open dialogs built from a fresh MapWizContext and write the user's choices back into the event
 * args. _craContext is the shared state most handlers read, and it is replaced on refresh and on
 * context-change notifications; a quit request from the connector closes the window through a
 * timer, so Window_Closing's save prompt still runs.
 */
using Microsoft.Reporting.WinForms;
using LANVARIO.Map;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Events;
using LANVARIO.Map.Manager;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.IO;
using System.Reflection;
using System.Windows;
using System.Windows.Interop;
using System.Windows.Threading;
using WKFS.CRAWiz.Contracts.Data;
using WKFS.CRAWiz.CrossProcessUtility;
using WKFS.CRAWiz.UI.FileDialog;
using WKFS.CRAWiz.UI.Filter;
using WKFS.CRAWiz.UI.MapDialog;
using WKFS.CRAWiz.UI.PlotAnAddress;
using WKFS.Wiz.Context;
using WKFS.Wiz.Logging;
using static WKFS.Wiz.Logging.LogWriterInstances;
using Mapping = MapWiz.Helpers;

namespace MapWiz
{
    /// <summary>
    /// Interaction logic for MainWindow.xaml
    /// </summary>
    public partial class MainWindow : Window
    {
        /// <summary>
        /// Set by ResetCRAWizConnector and left null when building it fails;
        /// map1_AddToAssesmentArea checks it before sending tracts.
        /// </summary>
        CRAWizConnector _craWizConnector = null;
        /// <summary>
        /// Latest context object, replaced by SetCraWizContextToMapControl, map1_GetCRAWizContext
        /// and CRAContextChanged; GetMapWizContext, the branch report and AssignContextToMapControl
        /// dereference it without a null check.
        /// </summary>
        CRAWizContext _craContext = null;
        /// <summary>
        /// Filled from command-line arguments at index 2 and 3 in SetCraWizContextToMapControl.
        /// </summary>
        string databaseServerName = "";
        string loginUserName = "";
        /// <summary>
        /// One-shot timers: _initialize runs InitializeMapControls after Loaded, and _terminate is
        /// started by the connector's quit request and closes the window.
        /// </summary>
        DispatcherTimer _initialize;
        DispatcherTimer _terminate;
        /// <summary>
        /// Ends with a backslash so bare file names can be appended directly, as OnFileCreation
        /// does.
        /// </summary>
        string ApplicationPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\\";
        /// <summary>
        /// Created in Window_Loaded, then switched off and disposed at the end of Window_Closing.
        /// </summary>
        FileSystemWatcher mobjFileSystemWatcher;

        public MainWindow()
        {
            ApplicationLogWriter.WriteMessage(string.Format("|| {0} || {1} || {2}", "Class Name : " + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType?.ToString(), "Method Name : " + System.Reflection.MethodBase.GetCurrentMethod()?.ToString(), "Message :  Main Window has invoked Successfully"));
            InitializeComponent();
        }

        private void Window_Activated(object sender, EventArgs e)
        {
            // Redraws the grid atlas overlay each time the window becomes active, but only in a
            // premium grid atlas session with the grid shown.
            if (ThemeManager.Instance.MapControl.IsPremiumGridAtlasMapSession && ThemeManager.Instance.MapControl.GridAtlas.Visible)
            {
                ThemeManager.Instance.MapControl.ReDrawGrid();
            }
        }

        private void Window_StateChanged(object sender, EventArgs e)
        {
            // Minimized is left out, so the grid is redrawn only when the window returns to a
            // visible size.
            if (this.WindowState == WindowState.Maximized || this.WindowState == WindowState.Normal)
            {
                if (ThemeManager.Instance.MapControl.IsPremiumGridAtlasMapSession && ThemeManager.Instance.MapControl.GridAtlas.Visible)
                {
                    // BeginInvoke posts the redraw to the map control's message queue instead of
                    // running it inside the state-change handler.
                    ThemeManager.Instance.MapControl.BeginInvoke(new System.Windows.Forms.MethodInvoker(() =>
                    {
                        ThemeManager.Instance.MapControl.ReDrawGrid();
                    }));
                }
            }
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            // Map setup is deferred to a 50 ms one-shot timer so the Loaded handler returns first;
            // because DispatcherTimer ticks on the dispatcher thread, InitializeMapControls still
            // runs on the UI thread.
            this._initialize = new DispatcherTimer();
            this._initialize.Interval = TimeSpan.FromMilliseconds(50);
            this._initialize.Tick += new EventHandler((s1, e1) =>
            {
                // Stopping inside the tick makes the timer fire once.
                this._initialize.Stop();
                this.InitializeMapControls();
            });
            this._initialize.Start();

            // Created here but not started; ResetCRAWizConnector starts it from the QuitRequested
            // handler, so Close runs on the UI thread and goes through Window_Closing's save
            // prompt.
            this._terminate = new DispatcherTimer();
            this._terminate.Interval = TimeSpan.FromMilliseconds(50);
            this._terminate.Tick += new EventHandler((s2, e2) =>
            {
                this._terminate.Stop();
                this.Close();
            });
            //File Watcher
            mobjFileSystemWatcher = new FileSystemWatcher();
            // Only .log files directly in the application folder are watched, and only the Created
            // event is handled.
            mobjFileSystemWatcher.Filter = "*.log";
            mobjFileSystemWatcher.Path = ApplicationPath;
            mobjFileSystemWatcher.NotifyFilter = NotifyFilters.LastAccess | NotifyFilters.LastWrite
                             | NotifyFilters.FileName | NotifyFilters.DirectoryName;
            mobjFileSystemWatcher.Created += new FileSystemEventHandler(OnFileCreation);
            mobjFileSystemWatcher.EnableRaisingEvents = true;
        }

        /// Deletes today's log files when a log file is created in the application folder.
        private void OnFileCreation(object sender, FileSystemEventArgs e)
        {
            // Any new log file triggers removal of today's trace and crawizmapper files if they
            // exist. FileSystemWatcher raises this on a thread-pool thread, so the handler touches
            // only the file system.
            string sFileName = GetLogFileNameForToday("trace");
            string sMapwizFileName = GetLogFileNameForToday("crawizmapper");
            if (File.Exists(ApplicationPath + sFileName))
            {
                DeleteLogFile(ApplicationPath + sFileName);
            }
            if (File.Exists(ApplicationPath + sMapwizFileName))
            {
                DeleteLogFile(ApplicationPath + sMapwizFileName);
            }
        }

        private string GetLogFileNameForToday(string filePart)
        {
            // Produces names such as trace.yyyy-MM-dd.log filled with the current local date, so
            // only files stamped with today's date are matched.
            return filePart + "." + System.DateTime.Now.ToString("yyyy-MM-dd") + ".log";
        }

        private void DeleteLogFile(string FileName)
        {
            // Only IOException is caught and logged; any other exception from File.Delete reaches
            // OnFileCreation.
            try
            {
                File.Delete(FileName);
            }
            catch (IOException ex)
            {
                ApplicationLogWriter.WriteMessage(string.Format("|| {0} || {1} || {2}", "Class Name : " + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType?.ToString(), "Method Name : " + System.Reflection.MethodBase.GetCurrentMethod()?.ToString(), "Message: " + ex.Message));
            }
        }

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            MessageBoxResult result;

            // With no tmpSavedMapName the user is asked once: Yes saves under an empty name, No
            // lets the window close, and Cancel keeps it open.
            if (map1.tmpSavedMapName == string.Empty || map1.tmpSavedMapName == null)
            {
                result = MessageBox.Show("Your mapping session is about to close, would you like to save your current map?", this.Title, MessageBoxButton.YesNoCancel, MessageBoxImage.Question);
                if (result == MessageBoxResult.Yes)
                {
                    // e.Cancel keeps its default false here, so the window closes after the save.
                    map1.SaveMapOrPrintLayout(string.Empty, SavedMapType.SavedMap);
                    
                }
                else if (result == MessageBoxResult.No)
                {
                    e.Cancel = false;
                }
                else
                {
                    e.Cancel = true;
                }
            }
            else
            {
                // With a tmpSavedMapName, the current map is first written under Maps\ with that
                // name and flagged with SetMapAsTempMap(...,1) before IsMapChanged is checked.
                // Every branch below then deletes at least one saved map by name.
                map1.tempSavedMapID = map1.SaveMapOrPrintLayout("Maps\\" + map1.tmpSavedMapName, SavedMapType.SavedMap);
                map1.SetMapAsTempMap(map1.tempSavedMapID, 1);
                map1.DisplaySavedMapList();
                if (map1.IsMapChanged())
                {
                    result = MessageBox.Show("Your mapping session is about to close, would you like to save your current map?", this.Title, MessageBoxButton.YesNoCancel, MessageBoxImage.Question);
                    if (result == MessageBoxResult.Yes)
                    {
                        // Yes keeps the temporary map: it is renamed, its flag is cleared with 0,
                        // and the map stored under lastSavedMapName is removed.
                        map1.RenameSavedMap();
                        map1.SetMapAsTempMap(map1.tempSavedMapID, 0);
                        map1.DeleteMapByMapName(map1.lastSavedMapName);
                    }
                    else if (result == MessageBoxResult.No)
                    {
                        // No discards both the last saved map and the temporary copy and lets the
                        // window close.
                        e.Cancel = false;
                        map1.DeleteMapByMapName(map1.lastSavedMapName);
                        map1.DeleteMapByMapName(map1.tmpSavedMapName);
                    }
                    else
                    {
                        // Cancel keeps the window open but still deletes the temporary copy
                        // written above.
                        e.Cancel = true;
                        map1.DeleteMapByMapName(map1.tmpSavedMapName);
                    }
                }
                else
                {
                    // An unchanged map deletes both stored copies without asking.
                    map1.DeleteMapByMapName(map1.lastSavedMapName);
                    map1.DeleteMapByMapName(map1.tmpSavedMapName);
                }
            }
            // Runs after every branch above, so the watcher is switched off and released whenever
            // this handler runs.
            mobjFileSystemWatcher.EnableRaisingEvents = false;
            mobjFileSystemWatcher.Dispose();
        }

        /// <summary>
        /// Binds the toolbar's and map control's events to the main window's view model.
        /// </summary>
        private void InitializeMapControls()
        {
            // The toolbar and the map each hold a reference to the other; both links are set
            // before any events are wired.
            toolbar1.Map = this.map1;

            //Set Toolbar to Map
            this.map1.MapToolControl = this.toolbar1;
          
            // Assumes DataContext already holds a MainWindowViewModel; otherwise the as-cast
            // yields null and the next assignment throws.
            MainWindowViewModel mainWindowViewModel = this.DataContext as MainWindowViewModel;

            //Bind the Map Control to the main window's view model.
            mainWindowViewModel.Map = this.map1;

            //Bind main window to view model.
            mainWindowViewModel.View = this;

            //Bind the map's OnRfreshMapClicked event to get the CRAWiz context.
            this.map1.RefreshMapClicked += new RefreshMapClickedHandler(map1_GetCRAWizContext);

            // Most handlers below answer a map request by writing IsOK and result values into the
            // event args they receive.
            this.map1.ShowFileDialog += new ShowFileDialogHandler(map1_ShowLARFileDialog);

            this.map1.PlotAnAddress += new PlotAnAddressHandler(map1_ShowPlotAnAddressDialog);

            this.map1.AddToAssesmentArea += new AddToAssesmentAreaHandler(map1_AddToAssesmentArea);

            this.map1.BranchLocationEvent += new BranchLocationReportHandler(map1_BranchLocationReport);

            this.map1.ShowFilterDialog += new ShowFilterDialogHandler(map1_ShowFilterDialog);

            this.map1.ShowCurrentFileFilterDialog += new ShowCurrentFileFilterDialogHandler(map1_ShowCurrentFileFilterDialog);

            this.map1.DisplaySelectedArea += new DisplaySelectedAreaHandler(map1_DisplaySelectedArea);

            this.map1.ShowLegendOnMapChangedHandler += new ShowLegendOnMapChangedHandler(map1_ShowLegendOnMapChangedHandler);

            // Called last so the default map loads only after every handler above is attached;
            // true asks for that default map.
            SetCraWizContextToMapControl(true);
        }

        /// <summary>
        /// Called by the Map Control when initializing and refreshing.
        /// </summary>
        private void map1_GetCRAWizContext(Object sender, RefreshMapClickedEventArgs e)
        {
            try
            {
                // The context is reloaded only when a database server is known. Otherwise, or when
                // no context comes back, the whole connection is rebuilt with false, so the
                // default map is not reloaded.
                if (!String.IsNullOrEmpty(ContextManager.DatabaseServer)){
                    ChangeInfo change = new ChangeInfo();
                    ContextManager.GetContextFromDB(ref change);
                    _craContext = ContextManager.CRAContextObject;

                    if (_craContext == null)
                    {
                        ApplicationLogWriter.WriteMessage(string.Format("|| {0} || {1} || {2}", "Class Name : " + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType?.ToString(), "Method Name : " + System.Reflection.MethodBase.GetCurrentMethod()?.ToString(), "Message: CRA Wiz® Context returned as Empty"));
                        SetCraWizContextToMapControl(false);
                    }
                    else{
                        // Pushes the refreshed user, connection string, years, default LAR and
                        // filters into the map control.
                        AssignContextToMapControl(_craContext);
                    }
                }
                else
                {
                    ApplicationLogWriter.WriteMessage(string.Format("|| {0} || {1} || {2}", "Class Name : " + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType?.ToString(), "Method Name : " + System.Reflection.MethodBase.GetCurrentMethod()?.ToString(), "Message: CRA Wiz® Connector object is null"));
                    SetCraWizContextToMapControl(false);
                }
            }
            catch (Exception ex)
            {
                // Failures are logged and shown to the user; no retry is offered here, unlike
                // SetCraWizContextToMapControl.
                ApplicationLogWriter.LogError(ex);
                MessageBox.Show("Could not get data from CRAWiz, try again.\nError: " + ex.Message);
            }
        }

        /// <summary>
        /// Called by the Map Control when opening a LAR
        /// </summary>
        private void map1_ShowLARFileDialog(Object sender, ShowFileDialogEventArgs e)
        {
            try
            {
                // Built from _craContext before the dialog type is checked, so a missing context
                // fails here and is reported by the catch below.
                MapWizContext context = GetMapWizContext();

                // LAR files and custom coordinate files share the same file dialog. Custom
                // coordinate files also get restricted paths and a fixed start folder.
                if (e.Type == DialogType.LAR || e.Type == DialogType.CustomCoordinate)
                {
                    FileDialog fileDialog = new FileDialog(context);
                    if (e.Type == DialogType.CustomCoordinate)
                    {
                       fileDialog.ViewModel.RestrictedPaths.Add("Peer Data");
                        fileDialog.ViewModel.InitialFolder = "Bank Data\\Mortgage 2004";
                    }

                    // e.IsOK and e.FilePath are written only on success, so a cancelled dialog
                    // leaves the values the map set.
                    if (e.Mode == DialogMode.Open)
                    {
                        if (fileDialog.ShowOpen().IsSuccessful)
                        {
                            e.IsOK = true;
                            e.FilePath = fileDialog.ViewModel.SelectedFile.Path;
                        }
                    }
                    else if (e.Mode == DialogMode.Save)
                    {
                    }
                }
                else if (e.Type == DialogType.Map)
                {
                    // Saved maps use a separate dialog that returns a MapItem selection for Open
                    // and a path string for Save.
                    WKFS.CRAWiz.UI.MapDialog.MapDialog mDlg = new WKFS.CRAWiz.UI.MapDialog.MapDialog(context);

                    if (e.Mode == DialogMode.Open)
                    {
                        WKFS.CRAWiz.UI.OpenDialog.OpenDialogResult<MapItem> res =  mDlg.ShowOpen();
                        if (res.IsSuccessful)
                        {
                            e.IsOK = true;
                            e.FilePath = res.Selection.Path;
                        }
                    }
                    else if (e.Mode == DialogMode.Save)
                    {
                        // The save dialog is pre-filled with the path the map proposed and told
                        // which kind of content is being saved; only the path is given to File,
                        // and its other arguments are null.
                        WKFS.CRAWiz.UI.OpenDialog.File saveFile = new WKFS.CRAWiz.UI.OpenDialog.File(null, e.FilePath, null, null, null);
                        mDlg.ViewModel.SelectedFile = saveFile;
                        mDlg.ViewModel.SavedContentType = e.SavedContentType;
                        WKFS.CRAWiz.UI.OpenDialog.SaveDialogResult res = mDlg.ShowSave();

                        if (res.IsSuccessful)
                        {
                            e.IsOK = true;
                            // On Save, e.FilePath is overwritten with the path the user chose.
                            e.FilePath = res.Selection;
                        }

                    }
                }
            }
            catch (Exception ex)
            {
                ApplicationLogWriter.LogError(ex);
                MessageBox.Show("Error while creating File Dialog box.\nError: " + ex.Message);
            }
        }

        /// <summary>
        /// Called by the Map Control when plotting an address
        /// </summary>
        private void map1_ShowPlotAnAddressDialog(Object sender, PlotAnAddressEventArgs e)
        {
            try
            {
                // A fresh context is built for each dialog, so it reflects the current years and
                // file database.
                var dlg = new PlotAnAddressDialog(this.GetMapWizContext());
                if (dlg.ShowDialog() == true)
                {
                    // An accepted dialog without a match tells the user and sets IsOK false;
                    // cancelling the dialog only sets IsOK false.
                    if (dlg.GeocodeResult.IsMatched)
                    {
                        // The geocoded coordinates are cast to double. Zoom is set once the
                        // Location object exists, from the dialog's zoom-to-address choice.
                        e.Location = new Location()
                        {
                            Latitude = (double)dlg.GeocodeResult.Latitude,
                            Logitude = (double)dlg.GeocodeResult.Longitude,
                            Address = dlg.GeocodeResult.matchedAddress,
                        };

                        e.IsOK = true;
                        e.Location.Zoom = dlg.IsZoomToAddress;
                    }
                    else
                    {
                        MessageBox.Show("Unable to geocode this address.");
                        e.IsOK = false;
                    }
                }
                else
                {
                    e.IsOK = false;
                }
            }
            catch (Exception ex)
            {
                ApplicationLogWriter.LogError(ex);
                MessageBox.Show("Error in Plot an Address.\nError: " + ex.Message);
            }
        }

        /// <summary>
        /// Called by the Map Control when adding a census tract to the CRA Wiz Assessment area
        /// </summary>
        private void map1_AddToAssesmentArea(Object sender, AddToAssesmentAreaEventArgs e)
        {
            try
            {
                // With no connector the tracts are not sent. The user is told to retry, and
                // SetCraWizContextToMapControl(false) rebuilds the connector and context without
                // reloading the default map.
                if (_craWizConnector == null)
                {
                    //try to re-establish connection
                    ApplicationLogWriter.WriteMessage(string.Format("|| {0} || {1} || {2}", "Class Name : " + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType?.ToString(), "Method Name : " + System.Reflection.MethodBase.GetCurrentMethod()?.ToString(), "Message: CRA Wiz® Connector object is null"));
                    MessageBox.Show("CRA Wiz® connectivity is not available. System is trying to re-establish the connectivity. Please try this operation again.");
                    
                    SetCraWizContextToMapControl(false);
                }
                else
                {
                    // We should see a list of tracts for aggregation. It could be one tract only.
                    _craWizConnector.SendTracts(e.CensusTracts);
                }
            }
            catch (Exception ex)
            {
                ApplicationLogWriter.LogError(ex);
                MessageBox.Show("Add to Assesment Area failed.\nError: " + ex.Message);
            }
        }

        private void map1_BranchLocationReport(Object sender, BranchLocationReportEventArgs e)
        {
            try
            {
                // The file list is cleaned first, e.g. "[BranchLocation, A, B]" becomes "A, B";
                // the same list and the radius are copied into every row.
                var fileNameList = pGetFileNameList(e.FileNameList);
                var BranchLocationTable = BranchLocationsToDataSet(e.BranchLocationReport, fileNameList, e.Radius).Tables[0];

                // The name LocationReport must match the dataset name the report definition uses.
                ReportDataSource branchLocationDS = new ReportDataSource("LocationReport", BranchLocationTable);
                // Reads _craContext directly, so it throws if no context has been loaded, and that
                // is caught below.
                var dlg = new frmLocationReport { ReportDS = branchLocationDS, ReportPath = _craContext.CRADataPath };
                dlg.ShowDialog();
            }
            catch (Exception ex)
            {
                ApplicationLogWriter.LogError(ex);
                MessageBox.Show(ex.Message);
            }
        }

        private void map1_ShowFilterDialog(Object sender, ShowFilterDialogEventArgs e)
        {
            try
            {
                // The context's current file database is replaced with the LAR database named by
                // the map, so the dialog works against that file instead of the context's current
                // LAR.
                MapWizContext context = GetMapWizContext();
                context.CurrentFileDatabase = e.LarDbName;
                var dlg = new FilterDialog(context);

                // Restores the dialog from the state the map kept from the last use; the updated
                // state is handed back on OK.
                dlg.LoadFilterState(e.FilterState);

                if (dlg.ShowDialog() == true)
                {
                    e.IsOK = true;
                    Collection<WKFS.Wiz.Context.Filter> wizFilters = new Collection<WKFS.Wiz.Context.Filter>();

                    foreach (WKFS.CRAWiz.Contracts.Data.WizFilter filter in dlg.SelectedFilters)
                    {
                        // Filters with an empty WHERE clause are skipped without notice here,
                        // whereas the current-file dialog below sends the user back to fix them.
                        if(filter.WHEREClause.Length > 0)
                        {
                            wizFilters.Add(new WKFS.Wiz.Context.Filter()
                            {
                                Description = filter.Description,
                                WHEREClause = filter.WHEREClause,
                                TableAlias = filter.TableAlias,                                
                                Type = this.TranslateFilterType(filter.FilterType)
                            });
                        }
                    }

                    e.Filters = wizFilters;
                    e.FilterState = dlg.GetFilterState();
                }
            }
            catch (Exception ex)
            {
                ApplicationLogWriter.LogError(ex);
                MessageBox.Show("Error creating Filter Dialog.\nError: " + ex.Message);
            }
        }

        private void map1_ShowCurrentFileFilterDialog(Object sender, ShowCurrentFileFilterDialogEventArgs e)
        {
            try
            {
                MapWizContext context = GetMapWizContext();

                bool showAgain;
                // The dialog is rebuilt and shown again while any selected filter lacks a WHERE
                // clause; Cancel ends the loop.
                do
                {
                    showAgain = false;

                    var dlg = new NamedFilterDialog(context);

                    dlg.LoadFilterState(e.FilterState);

                    //NamedFilterDialog doesn't know ColumnValue enum.
                    ColumnValueType valueType = e.ColumnVlaue;
                    // ColumnValue is passed as an int: a value named COUNT in any letter case
                    // becomes 0, and every other value becomes 1.
                    if (valueType.ToString().ToUpper() == "COUNT")
                        dlg.ColumnValue = 0;
                    else
                        dlg.ColumnValue = 1;

                    dlg.CurrentFileName = e.CurrentFileName;

                    if (dlg.ShowDialog() == true)
                    {
                        e.IsOK = true;
                        // The int comes back by a plain cast, so 0 and 1 must equal
                        // ColumnValueType's underlying values. These fields are written before the
                        // filters are checked, so a re-shown dialog starts with the user's column
                        // value and file name but with the filter state the map passed in.
                        e.ColumnVlaue = (ColumnValueType)dlg.ColumnValue;
                        e.CurrentFileName = dlg.CurrentFileName;

                        Collection<WKFS.Wiz.Context.Filter> wizFilters = new Collection<WKFS.Wiz.Context.Filter>();

                        foreach (WKFS.CRAWiz.Contracts.Data.WizFilter filter in dlg.SelectedFilters)
                        {
                            if (filter.WHEREClause.Length > 0)
                            {
                                wizFilters.Add(new WKFS.Wiz.Context.Filter()
                                {
                                    Description = filter.Description,
                                    WHEREClause = filter.WHEREClause,
                                    TableAlias = filter.TableAlias,
                                    Type = this.TranslateFilterType(filter.FilterType)
                                });
                            }
                            else
                            {
                                // The first filter without criteria stops the scan and sends the
                                // user back to a new dialog; e.Filters and e.FilterState keep
                                // their earlier values.
                                MessageBox.Show("Please specify filter criteria prior to saving your filter.");
                                showAgain = true;
                                break;
                            }
                        }

                        if (!showAgain)
                        {
                            e.Filters = wizFilters;
                            e.FilterState = dlg.GetFilterState();
                        }
                    }
                } while (showAgain);
            }
            catch (Exception ex)
            {
                ApplicationLogWriter.LogError(ex);
                MessageBox.Show("Error creating Current File Filter Dialog.\nError: " + ex.Message);
            }
        }

        private void map1_DisplaySelectedArea(Object sender, DisplaySelectedAreaEventArgs e)
        {
            MainWindowViewModel mainWindowViewModel = this.DataContext as MainWindowViewModel;

            // The two view-model flags are kept as opposites, so one display mode is selected at a
            // time.
            mainWindowViewModel.IsDisplaySelectedAreaOnly = e.DisplaySelectedAreaOnly;
            mainWindowViewModel.IsDisplaySelectedandSurroundingArea = !e.DisplaySelectedAreaOnly;
        }

        private void map1_ShowLegendOnMapChangedHandler(Object sender, ShowLegendOnMapEventArgs e)
        {
            MainWindowViewModel mainWindowViewModel = this.DataContext as MainWindowViewModel;
            // Mirrors the map's legend setting into the view model.
            mainWindowViewModel.IsShowLegendOnMap = e.ShowLegendOnMap;
        }

        protected override void OnSourceInitialized(EventArgs e)
        {
            base.OnSourceInitialized(e);
        }

        private void AssignContextToMapControl(CRAWizContext context)
        {
            try
            {
                // The user comes from the _craContext field, while every other value comes from
                // the context parameter. Every caller in this class passes _craContext, so both
                // are the same object.
                this.map1.CurrentUser = new WKFS.Wiz.Context.UserInfo()
                {
                    Id = _craContext.CurrentUser.Id,
                    Name = _craContext.CurrentUser.Name,
                    Licenses = _craContext.CurrentUser.Licenses
                };

                // The connection string joins the server credentials held by ContextManager with
                // the context's census and activity years.
                var DefaultConnectionString = new Mapping.CRAWizConnectionString(ContextManager.DatabaseServer,
                                                                            ContextManager.DataBaseUserID,
                                                                            ContextManager.Password,
                                                                            context.CensusYear,
                                                                            context.ActivityYear).ToString();
                this.map1.DefaultConnectionString = DefaultConnectionString;
                // Years arrive as strings. Int32.Parse throws on a non-numeric year, and the catch
                // then skips the default LAR, the filters and the view-model years.
                this.map1.DefaultCensusYear = Int32.Parse(context.CensusYear);
                this.map1.DefaultActivityYear = Int32.Parse(context.ActivityYear);

                this.map1.DefaultLar = new DefaultLarInfo()
                {
                    FullPath = context.CurrentLAR.FullPath,
                    Database = context.CurrentLAR.Database,
                    LARType = context.CurrentLAR.LARType,
                    CensusYear = context.CurrentLAR.CensusYear
                };

                // A new collection replaces the old one on each call, so filters from an earlier
                // context do not pile up.
                this.map1.DefaultFilterCollection = new Collection<WKFS.Wiz.Context.Filter>();

                foreach (WKFS.Wiz.Context.Filter filter in context.Filters)
                {
                    // Filters of type Current are left out of the map's defaults; every other type
                    // is copied into a new Filter object.
                    if (filter.Type != FilterType.Current)
                    {
                        this.map1.DefaultFilterCollection.Add(new WKFS.Wiz.Context.Filter()
                        {
                            Description = filter.Description,
                            TableAlias = filter.TableAlias,
                            WHEREClause = filter.WHEREClause,
                            Type = filter.Type
                        });
                    }
                }

                // The view model receives the years as strings, unlike the map control.
                MainWindowViewModel mainWindowViewModel = this.DataContext as MainWindowViewModel;
                mainWindowViewModel.CensusYear = context.CensusYear;
                mainWindowViewModel.ActivityYear = context.ActivityYear;

            }
            catch (Exception ex)
            {
                ApplicationLogWriter.LogError(ex);
                MessageBox.Show("Error assigning CRA Wiz® context to Map.\nError: " + ex.Message);
            }
        }

        private MapWizContext GetMapWizContext()
        {
            // A new context is built on every call from the current _craContext, so later context
            // changes are picked up. A null _craContext or a non-numeric year throws into the
            // calling handler's catch.
            return new MapWizContext()
            {
                UserId = _craContext.CurrentUser.Id,
                ConnectionString = new Mapping.CRAWizConnectionString(
                                                        ContextManager.DatabaseServer,
                                                        ContextManager.DataBaseUserID,
                                                        ContextManager.Password,
                                                        _craContext.CensusYear,
                                                        _craContext.ActivityYear).ToString(),
                ActivityYear = Int32.Parse(_craContext.ActivityYear),
                CensusYear = Int32.Parse(_craContext.CensusYear),
                CurrentFileDatabase = _craContext.CurrentLAR.Database,
            };
        }

        private FilterType TranslateFilterType(WizFilterTypes wizFilterType)
        {
            // Common and Named map one to one; any other value falls through to Current.
            if (wizFilterType == WizFilterTypes.Common)
            {
                return FilterType.Common;
            }
            else if (wizFilterType == WizFilterTypes.Named)
            {
                return FilterType.Named;
            }
            else
            {
                return FilterType.Current;
            }
        }

        private static String GetReadableStringData(String s, int length)
        {
            // Null or empty input yields an empty string.
            if (String.IsNullOrEmpty(s))
                return String.Empty;

            // Longer input returns length characters starting at index 1, e.g. length 3 and
            // "ABCDE" give "BCD".
            if (s.Length > length)
                return s.Substring(1, length);

            // Otherwise, when a comma appears after the first character, the last character is
            // removed, e.g. "01.00,02.00," becomes "01.00,02.00".
            if (s.IndexOf(",") > 0)
                return s.Substring(0, s.Length - 1);

            return s;
        }

        private static DataSet BranchLocationsToDataSet(List<BranchLocation> branches, String FileNameList, String Radius)
        {
            // Builds a one-table DataSet of 16 string columns with one row per branch, in list
            // order; an empty list yields the columns and no rows.
            DataSet ds = new DataSet();
            DataTable dt = new DataTable();
            ds.Tables.Add(dt);

            var colNames = new[] { "Filename", "BranchName", "CensusTract", "County", "DistancetoNearestLMICensusTract",
                                  "FIPSCode", "IncomeCategoryoftheCensusTract", "LMICensusTractswithRadius",
                                   "MSA","NearestLMICensusTract", "NumberofLMITractswithinRadius", "State", "TotalPopulationofLMITractswithinRadius"
                                    ,"FileNameList", "Radius","IncomeCategoryofNearestLMICensusTract" };

            foreach (var colName in colNames)
            {
                DataColumn column = new DataColumn(colName, typeof(string));
                // Values longer than MaxLength make the row assignment throw. The tract list gets
                // 8000 characters and is trimmed to fit by GetReadableStringData. The file list
                // has no limit. Every other column gets 255 characters and is not trimmed.
                if (colName == "LMICensusTractswithRadius")
                { column.MaxLength = 8000; }
                else if (colName != "FileNameList")
                { column.MaxLength = 255; }
                dt.Columns.Add(column);
            }

            // Only the branch fields vary between rows; FileNameList and Radius repeat the same
            // value on each row.
            foreach (var branch in branches)
            {
                DataRow dr = dt.NewRow();
                dr["Filename"] = branch.FileName;
                dr["BranchName"] = branch.BranchName;
                dr["CensusTract"] = branch.CensusTract;
                dr["County"] = branch.County;
                dr["DistancetoNearestLMICensusTract"] = branch.DistancetoNearestLMICensusTract;
                dr["FIPSCode"] = branch.FIPSCode;
                dr["IncomeCategoryoftheCensusTract"] = branch.IncomeCategoryoftheCensusTract;
                dr["LMICensusTractswithRadius"] = GetReadableStringData(branch.LMICensusTractswithRadius, 8000);
                dr["MSA"] = branch.MSA;
                dr["NearestLMICensusTract"] = branch.NearestLMICensusTract;
                dr["NumberofLMITractswithinRadius"] = branch.NumberofLMITractswithinRadius;
                dr["State"] = branch.State;
                dr["TotalPopulationofLMITractswithinRadius"] = branch.TotalPopulationofLMITractswithinRadius;
                dr["FileNameList"] = FileNameList;
                dr["Radius"] = Radius;
                dr["IncomeCategoryofNearestLMICensusTract"] = branch.IncomeCategoryofNearestLMICensusTract;
                dt.Rows.Add(dr);
            }
            return ds;

        }

        private String pGetFileNameList(string fileNameListIn)
        {
            // Brackets are removed and the text is split on commas, then each entry is trimmed and
            // the entry BranchLocation dropped with a case-sensitive match. For example,
            // "[BranchLocation, A.lar,B.lar]" yields "A.lar, B.lar", and a null argument throws.
            var fileNames = fileNameListIn.Replace("[", String.Empty).Replace("]", String.Empty).Split(",".ToCharArray());
            var list = new List<string>();
            foreach (var fileName in fileNames)
            {
                var file = fileName.Trim();
                if (!file.Equals("BranchLocation"))
                {
                    list.Add(file);
                }
            }

            return String.Join(", ", list.ToArray());
        }

        private void SetCraWizContextToMapControl(bool bLoadDefault)
        {
            try
            {
                // The connector is rebuilt first, so each call, including retries and refreshes,
                // replaces the message hook before the context is fetched.
                this.ResetCRAWizConnector();
                string[] Params;
                Params = Environment.GetCommandLineArgs();
                // GetCommandLineArgs puts the executable path at index 0, so more than three
                // entries means at least three arguments: index 1 is the host id read by
                // ResetCRAWizConnector, 2 the database server and 3 the login user.
                if (Params.Length > 3)
                {
                    databaseServerName = Params[2];
                    loginUserName = Params[3];
                    ChangeInfo change = new ChangeInfo();
                    this._craContext = ContextManager.SetConnectionInfo(databaseServerName, loginUserName, 60, ref change);
                    if (_craContext != null)
                    {
                        // Registers CRAContextChanged so that later context changes replace
                        // _craContext.
                        ContextManager.ChangeTrackerObject.OnConextChanged = new ContextManager.ChangeTracker.ContextChangedHandler(this.CRAContextChanged);
                        this.map1.MapDataPath = _craContext.MapDataPath;
                        this.map1.CRAMapDataPath = _craContext.CRAMapDataPath;
                        AssignContextToMapControl(this._craContext);
                        // true comes only from InitializeMapControls; refresh and reconnect calls
                        // pass false and keep the map that is open.
                        if (bLoadDefault)
                        {
                            this.map1.LoadDefaultMap();
                        }
                    }
                    else
                    {
                        ApplicationLogWriter.WriteMessage(string.Format("|| {0} || {1} || {2}", "Class Name : " + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType?.ToString(), "Method Name : " + System.Reflection.MethodBase.GetCurrentMethod()?.ToString(), "Message: CRA Wiz® context not found. Please check is CRA Wiz® is running or not, then try again."));
                        MessageBox.Show("CRA Wiz® context not found. Please check is CRA Wiz® is running or not, then try again.");
                        // A missing context, like missing arguments below, ends the process with
                        // exit code 1.
                        Environment.Exit(1);
                    }
                }
                else
                {
                    MessageBox.Show("Command line arguments missing for the application. Please pass correct command line arguments.");
                    Environment.Exit(1);
                }
                
            }
            catch (Exception exception)
            {
                ApplicationLogWriter.LogError(exception);
                // Any exception offers a retry through MapWizLoadingErrorHandler, which calls back
                // into this method on Yes, so each retry nests one level deeper on the stack.
                this.MapWizLoadingErrorHandler(bLoadDefault);
            }
        }

        private void CRAContextChanged(ChangeInfo changeInfo)
        {
            // Only the field is replaced; the map keeps its earlier defaults until
            // AssignContextToMapControl runs again, as it does on a map refresh.
            this._craContext = ContextManager.CRAContextObject;
        }

        //Following method resets CRAWizConnector.
        private void ResetCRAWizConnector()
        {
            // If the window has no HwndSource yet, source is null: removing the old hook fails
            // into its catch, and creating the new connector fails into the second catch.
            HwndSource source = PresentationSource.FromVisual(this) as HwndSource;
            if (this._craWizConnector != null)
            {
                try
                {
                    // A new delegate over the same method and target compares equal to the one
                    // added earlier, so RemoveHook removes the existing hook.
                    source.RemoveHook(new HwndSourceHook(this._craWizConnector.Messenger.WndProc));
                }
                catch (Exception exception)
                {
                    ApplicationLogWriter.LogError(exception);
                }
                this._craWizConnector = null;
            }
            try
            {
                int hostId = 0;

                string[] Params;
                Params = Environment.GetCommandLineArgs();
                if (Params.Length > 3)
                {
                    // hostId stays 0 when there are too few arguments or the first one is not an
                    // integer.
                    Int32.TryParse(Params[1], out hostId);
                }
                
                // The connector takes this window's handle, and its Messenger.WndProc is hooked
                // into the window's message processing so messages sent to the window reach it.
                this._craWizConnector = new CRAWizConnector(source.Handle, hostId);
                if (this._craWizConnector.Messenger != null)
                {
                    source.AddHook(new HwndSourceHook(this._craWizConnector.Messenger.WndProc));
                }
                else
                {
                    ApplicationLogWriter.WriteMessage(string.Format("|| {0} || {1} || {2}", "Class Name : " + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType?.ToString(), "Method Name : " + System.Reflection.MethodBase.GetCurrentMethod()?.ToString(), "Message: CRA Wiz® messanger object missing"));
                }
            }
            catch (Exception exception2)
            {
                ApplicationLogWriter.LogError(exception2);
                this._craWizConnector = null;
                // On failure the connector stays null and no quit handler is attached;
                // map1_AddToAssesmentArea then reports the missing connection.
                return;
            }
            try
            {
                // A quit request only starts _terminate, which defers Close to the dispatcher
                // thread. With a null Messenger this line throws and is only logged, so no quit
                // handler exists.
                this._craWizConnector.Messenger.QuitRequested += new QuitRequestedEventHandler((sender, e2) => 
                    { 
                        this._terminate.Start(); 
                    });
            }
            catch (Exception exception3)
            {
                ApplicationLogWriter.LogError(exception3);
            }
        }

        private void MapWizLoadingErrorHandler(bool bLoadDefault)
        {
            // Yes retries the whole connection with the same flag; No falls back to the last known
            // context.
            if (MessageBox.Show("CRA Wiz® is taking longer than usual to respond. Do you want to retry?",
                                    "CRA Wiz® Access Error",
                                    MessageBoxButton.YesNo) == MessageBoxResult.Yes)
            {
                this.SetCraWizContextToMapControl(bLoadDefault);
            }
            else
            {
                AssignExistingContext(bLoadDefault);
            }
        }

        private void AssignExistingContext(bool bLoadDefault)
        {
            // With no earlier context the process exits with code 0. Otherwise the map is set up
            // from the last context, as SetCraWizContextToMapControl does, except that no change
            // handler is registered.
            if (this._craContext == null)
            {
                Environment.Exit(0);
            }
            else
            {
                this.map1.MapDataPath = this._craContext.MapDataPath;
                this.map1.CRAMapDataPath = this._craContext.CRAMapDataPath;
                AssignContextToMapControl(this._craContext);
                if (bLoadDefault)
                {
                    this.map1.LoadDefaultMap();
                }
            }
        }
    }
}
