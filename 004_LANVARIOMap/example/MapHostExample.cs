// Example host of the map control (assembly LANVARIO.MapControl). The map's real host is 003's WPF window, which
// can't run here, so this WinForms window does MainWindow's part and no more: it places the toolbar and the map,
// hands the map the session context (from its own config file, MapHostExample.exe.config, where 003 reads the
// host's context), loads the default map, offers MainWindow's menu and answers the map's requests to its host with
// plain dialogs. It is no licence source: the user it hands in holds no licences, so the premium maps stay locked.
using System;
using System.Collections.ObjectModel;
using System.Configuration;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using LANVARIO.Map;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Events;
using LANVARIO.Map.Manager;
using WKFS.Wiz.Context;
using static WKFS.Wiz.Logging.LogWriterInstances;

namespace MapHostExample
{
    internal static class Program
    {
        [STAThread]
        private static void Main()
        {
            ApplicationLogCategory = "maphostexample";
            Application.EnableVisualStyles();
            Application.Run(new MapHostForm());
        }
    }

    internal class MapHostForm : Form
    {
        private readonly MapToolbarControl toolbar1 = new MapToolbarControl { Dock = DockStyle.Top };
        private readonly MapControl map1 = new MapControl { Dock = DockStyle.Fill };
        private readonly MenuStrip menu = new MenuStrip();
        private readonly ToolStripMenuItem selectedAndSurrounding, selectedOnly, legendOnMap;
        private readonly ToolStripMenuItem activityYears = new ToolStripMenuItem("Activity Year");
        private Configuration config;
        private string censusYear, activityYear;

        public MapHostForm()
        {
            Text = "Map host example";
            Size = new Size(1200, 800);
            // MainWindow's menu: each item does what the view model's command of that name does.
            selectedAndSurrounding = Item("Display Selected and Surrounding Area", DisplaySelectedandSurroundingArea);
            selectedOnly = Item("Display Selected Area Only", DisplaySelectedAreaOnly);
            legendOnMap = Item("Show Legend on Map", () => map1.ShowLegendOnMap());
            selectedAndSurrounding.CheckOnClick = selectedOnly.CheckOnClick = legendOnMap.CheckOnClick = true;
            selectedAndSurrounding.Checked = true;
            menu.Items.Add(Menu("File", Item("New Map", NewMap), Item("Open Map", () => map1.OpenExistingMap()),
                Item("Save Map As", () => map1.SaveMapAs("")), Item("Export", () => map1.Export(false, true)),
                Item("Print", () => map1.PrintMap()), Item("Exit", Close)));
            menu.Items.Add(Menu("Edit", Item("Select All Map Area", () => map1.SelectAllMapAreas()),
                Item("Unselect All", () => map1.UnselectAllMapAreas()),
                Item("Add Selection to Assessment Area", () => map1.AddSelectionToAssessmentArea()),
                Item("Outline", () => map1.Outline(false)), Item("Clear Outline", () => map1.ClearOutline()),
                Item("Delete All Feature Labels", () => map1.DeleteAllFeatureLabels()),
                Item("Delete All Cosmetic Features", () => map1.DeleteAllCosmeticFeatures())));
            ToolStripMenuItem view = Menu("View", Item("Refresh", () => map1.RefreshMap()), Item("Custom View", () => map1.CustomView()),
                Item("View Entire Map Area", () => map1.ViewEntireMapArea()), selectedAndSurrounding, selectedOnly, legendOnMap, activityYears);
            // As the year menu's binding: the years are read again each time.
            view.DropDownOpening += (sender, e) => FillYearMenu();
            menu.Items.Add(view);
            menu.Items.Add(Menu("Tools", Item("Layer Preferences", () => map1.Preferences()), Item("Custom Coordinates", () => map1.CustomCoordinates())));
            MainMenuStrip = menu;
            Controls.Add(map1);
            Controls.Add(toolbar1);
            Controls.Add(menu);
            // As MainWindow's start timer does: the map is set up once the window is shown and has its handle.
            Shown += (sender, e) => InitializeMapControls();
            Activated += (sender, e) => ReDrawGrid();
            Resize += (sender, e) => { if (WindowState != FormWindowState.Minimized) ReDrawGrid(); };
            FormClosing += MapHostForm_FormClosing;
        }

        private void ReDrawGrid()
        {
            if (map1.IsPremiumGridAtlasMapSession && map1.GridAtlas.Visible)
            {
                map1.ReDrawGrid();
            }
        }

        private void InitializeMapControls()
        {
            toolbar1.Map = map1;
            map1.MapToolControl = toolbar1;
            map1.RefreshMapClicked += map1_RefreshMapClicked;
            map1.ShowFileDialog += map1_ShowFileDialog;
            map1.PlotAnAddress += map1_PlotAnAddress;
            map1.AddToAssesmentArea += map1_AddToAssesmentArea;
            map1.BranchLocationEvent += map1_BranchLocationReport;
            map1.ShowFilterDialog += map1_ShowFilterDialog;
            map1.DisplaySelectedArea += (sender, e) => SetDisplaySelectedAreaOnly(e.DisplaySelectedAreaOnly);
            map1.ShowLegendOnMapChangedHandler += (sender, e) => legendOnMap.Checked = e.ShowLegendOnMap;

            AssignContextToMapControl();
            map1.MapDataPath = FullPath(Setting("MapDataPath"));
            map1.CRAMapDataPath = FullPath(Setting("CRAMapDataPath"));
            map1.LoadDefaultMap();
        }

        private string Setting(string key)
        {
            return config.AppSettings.Settings[key].Value;
        }

        /// <summary>
        /// A folder named in the config, relative to the program's folder.
        /// </summary>
        private static string FullPath(string path)
        {
            return Path.GetFullPath(Path.Combine(Application.StartupPath, path));
        }

        private void AssignContextToMapControl()
        {
            try
            {
                config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);
                // No licences: nothing here grants the premium map.
                map1.CurrentUser = new UserInfo { Id = int.Parse(Setting("UserId")), Name = Setting("UserName") };
                map1.DefaultConnectionString = config.ConnectionStrings.ConnectionStrings["MapDatabase"].ConnectionString;
                map1.DefaultCensusYear = int.Parse(Setting("CensusYear"));
                map1.DefaultActivityYear = int.Parse(Setting("ActivityYear"));
                map1.DefaultLar = new DefaultLarInfo
                {
                    FullPath = Setting("LarFullPath"),
                    Database = Setting("LarDatabase"),
                    LARType = Setting("LarType"),
                    CensusYear = map1.DefaultCensusYear
                };
                map1.DefaultFilterCollection = new Collection<Filter>();
                censusYear = Setting("CensusYear");
                activityYear = Setting("ActivityYear");
            }
            catch (Exception ex)
            {
                ApplicationLogWriter.LogError(ex);
                MessageBox.Show(this, "Error assigning the context to the map.\nError: " + ex.Message);
            }
        }

        private static ToolStripMenuItem Item(string text, Action action)
        {
            return new ToolStripMenuItem(text, null, (sender, e) => action());
        }

        private static ToolStripMenuItem Menu(string text, params ToolStripItem[] items)
        {
            ToolStripMenuItem menu = new ToolStripMenuItem(text);
            menu.DropDownItems.AddRange(items);
            return menu;
        }

        /// <summary>
        /// A new map sets the display and legend toggles back to their start values.
        /// </summary>
        private void NewMap()
        {
            map1.LoadNewMap();
            SetDisplaySelectedAreaOnly(false);
            legendOnMap.Checked = false;
        }

        /// <summary>
        /// The two display toggles are kept opposite.
        /// </summary>
        private void SetDisplaySelectedAreaOnly(bool selectedAreaOnly)
        {
            selectedOnly.Checked = selectedAreaOnly;
            selectedAndSurrounding.Checked = !selectedAreaOnly;
        }

        private void DisplaySelectedandSurroundingArea()
        {
            SetDisplaySelectedAreaOnly(false);
            map1.ClipRegionOnOff(false);
            map1.DisplaySelectedChanged(false);
        }

        /// <summary>
        /// With no selection found the view stays in selected-and-surrounding mode.
        /// </summary>
        private void DisplaySelectedAreaOnly()
        {
            map1.SetClipRegion();
            SetDisplaySelectedAreaOnly(!map1.bNoSelectionFound);
            map1.DisplaySelectedChanged(!map1.bNoSelectionFound);
        }

        /// <summary>
        /// The activity years of the census year from the map's database; the current one is checked.
        /// </summary>
        private void FillYearMenu()
        {
            activityYears.DropDownItems.Clear();
            SQLDBManager.Instance.ConnectionString = map1.DefaultConnectionString;
            foreach (string year in SQLDBManager.Instance.GetActivityYears(censusYear))
            {
                string text = year ?? "";
                activityYears.DropDownItems.Add(new ToolStripMenuItem(text, null, (sender, e) => ChangeYear(text)) { Checked = text.Equals(activityYear) });
            }
        }

        /// <summary>
        /// The year is kept only once the map has taken it; a failure is logged and shown.
        /// </summary>
        private void ChangeYear(string year)
        {
            try
            {
                map1.DefaultActivityYear = int.Parse(year);
                map1.ActivityYearChange();
                activityYear = year;
            }
            catch (Exception ex)
            {
                ApplicationLogWriter.LogError(ex);
                MessageBox.Show(this, ex.Message);
            }
        }

        /// <summary>
        /// The map asks for the context again: the config file is read again.
        /// </summary>
        private void map1_RefreshMapClicked(object sender, RefreshMapClickedEventArgs e)
        {
            AssignContextToMapControl();
        }

        private void map1_ShowFileDialog(object sender, ShowFileDialogEventArgs e)
        {
            try
            {
                if ((e.Type == DialogType.LAR || e.Type == DialogType.CustomCoordinate) && e.Mode == DialogMode.Open)
                {
                    using (OpenFileDialog dialog = new OpenFileDialog { InitialDirectory = FullPath(Setting("LarFolder")) })
                    {
                        if (dialog.ShowDialog(this) == DialogResult.OK)
                        {
                            e.IsOK = true;
                            // The map takes the host's Windows paths.
                            e.FilePath = dialog.FileName.Replace(Path.DirectorySeparatorChar, '\\');
                        }
                    }
                }
                else if (e.Type == DialogType.Map)
                {
                    // Saved maps are kept in the map's database under "Maps\<folder>\<name>", not on disk: the path is asked.
                    string path = Ask(e.Mode == DialogMode.Save ? "Save map as" : "Open map", e.FilePath);
                    if (path != null)
                    {
                        e.IsOK = true;
                        e.FilePath = path;
                    }
                }
            }
            catch (Exception ex)
            {
                ApplicationLogWriter.LogError(ex);
                MessageBox.Show(this, "Error while creating File Dialog box.\nError: " + ex.Message);
            }
        }

        /// <summary>
        /// The host geocodes an address; this example has no geocoder and asks for the location itself.
        /// </summary>
        private void map1_PlotAnAddress(object sender, PlotAnAddressEventArgs e)
        {
            string answer = Ask("Plot an address: latitude, longitude", string.Empty);
            string[] parts = (answer ?? string.Empty).Split(',');
            double latitude, longitude;
            if (parts.Length == 2 && double.TryParse(parts[0], out latitude) && double.TryParse(parts[1], out longitude))
            {
                e.Location = new Location { Latitude = latitude, Logitude = longitude, Address = answer, Zoom = true };
                e.IsOK = true;
            }
            else
            {
                if (answer != null)
                {
                    MessageBox.Show(this, "Unable to geocode this address.");
                }
                e.IsOK = false;
            }
        }

        /// <summary>
        /// The host adds the tracts to its assessment area; this example shows them.
        /// </summary>
        private void map1_AddToAssesmentArea(object sender, AddToAssesmentAreaEventArgs e)
        {
            string tracts = string.Join(", ", e.CensusTracts.Select(tract => tract.State + tract.County + tract.CensusTract));
            ApplicationLogWriter.WriteMessage("Added to the assessment area: " + tracts);
            MessageBox.Show(this, tracts, "Added to the assessment area");
        }

        private void map1_BranchLocationReport(object sender, BranchLocationReportEventArgs e)
        {
            using (Form report = new Form { Text = "Branch locations: " + e.FileNameList + ", radius " + e.Radius, Size = new Size(900, 500) })
            {
                report.Controls.Add(new DataGridView { Dock = DockStyle.Fill, DataSource = e.BranchLocationReport, ReadOnly = true });
                report.ShowDialog(this);
            }
        }

        /// <summary>
        /// The host's filter dialog builds the filter; here it is written as a WHERE clause on the LAR file.
        /// </summary>
        private void map1_ShowFilterDialog(object sender, ShowFilterDialogEventArgs e)
        {
            string where = Ask("Filter on " + e.LarDbName + ": WHERE clause", e.FilterState);
            if (!string.IsNullOrEmpty(where))
            {
                e.IsOK = true;
                e.Filters = new Collection<Filter> { new Filter { Description = where, WHEREClause = where, Type = FilterType.Lar } };
                e.FilterState = where;
            }
        }

        /// <summary>
        /// A line of text asked of the user, or null when the dialog is closed.
        /// </summary>
        private string Ask(string title, string text)
        {
            using (Form form = new Form { Text = title, ClientSize = new Size(420, 52), FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterParent })
            using (TextBox answer = new TextBox { Text = text, Dock = DockStyle.Top })
            using (Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom })
            {
                form.Controls.Add(answer);
                form.Controls.Add(ok);
                form.AcceptButton = ok;
                return form.ShowDialog(this) == DialogResult.OK ? answer.Text : null;
            }
        }

        /// <summary>
        /// MainWindow's closing: the session's map is kept under its temporary name until the user decides.
        /// </summary>
        private void MapHostForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            DialogResult result;
            const string question = "Your mapping session is about to close, would you like to save your current map?";
            if (string.IsNullOrEmpty(map1.tmpSavedMapName))
            {
                result = MessageBox.Show(this, question, Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
                if (result == DialogResult.Yes)
                {
                    map1.SaveMapOrPrintLayout(string.Empty, SavedMapType.SavedMap);
                }
                e.Cancel = result == DialogResult.Cancel;
                return;
            }

            map1.tempSavedMapID = map1.SaveMapOrPrintLayout("Maps\\" + map1.tmpSavedMapName, SavedMapType.SavedMap);
            map1.SetMapAsTempMap(map1.tempSavedMapID, 1);
            map1.DisplaySavedMapList();
            if (map1.IsMapChanged())
            {
                result = MessageBox.Show(this, question, Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
                if (result == DialogResult.Yes)
                {
                    map1.RenameSavedMap();
                    map1.SetMapAsTempMap(map1.tempSavedMapID, 0);
                    map1.DeleteMapByMapName(map1.lastSavedMapName);
                }
                else if (result == DialogResult.No)
                {
                    map1.DeleteMapByMapName(map1.lastSavedMapName);
                    map1.DeleteMapByMapName(map1.tmpSavedMapName);
                }
                else
                {
                    e.Cancel = true;
                    map1.DeleteMapByMapName(map1.tmpSavedMapName);
                }
            }
            else
            {
                map1.DeleteMapByMapName(map1.lastSavedMapName);
                map1.DeleteMapByMapName(map1.tmpSavedMapName);
            }
        }
    }
}
