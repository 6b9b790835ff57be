/*
 * Runs the map's saved-map, preference, theme, custom coordinate and activity year jobs against a
 * new database file for each test. SetUp points the SQLDBManager singleton at a temporary file and
 * puts the current user and LAR database into static state that the jobs read; TearDown deletes
 * the file. Because that state is static and shared, the fixture is marked non-parallel, and it
 * runs in a single-threaded apartment for the WinForms controls. Fill writes the tables a test
 * seeds itself, and ShippedMapConfig loads the mapconfig.xml that sits beside the test assembly.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Xml;
using LANVARIO.Map;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using MapInfo.Engine;
using MapInfo.Geometry;
using NUnit.Framework;
using WKFS.Wiz.Context;

namespace CSharpTests
{
    // 004's jobs as the example host joins them, on the SQL Server replacement (stubs/EnterpriseLibrary) in a
    // database file of the test's own, with the mapconfig.xml that ships with 004.
    [TestFixture, NonParallelizable, Apartment(System.Threading.ApartmentState.STA)]
    public class MapJobsTests
    {
        /// <summary>
        /// The user id that saved maps are stored and listed under; it matches the CurrentUser set
        /// in SetUp.
        /// </summary>
        const int UserId = 7;
        /// <summary>
        /// The folder of the test assembly, where mapconfig.xml is looked up.
        /// </summary>
        static readonly string ProgramFolder = Path.GetDirectoryName(typeof(MapJobsTests).Assembly.Location);
        string database;

        [SetUp]
        public void NewDatabase()
        {
            // A GUID in the file name gives each test an empty database, so no rows carry over
            // from one test to the next.
            database = Path.Combine(Path.GetTempPath(), "mapjobs-" + Guid.NewGuid().ToString("N") + ".db");
            SQLDBManager.Instance.ConnectionString = "Data Source=" + database;
            // GetActivityYears filters on this user's name, and the saved maps belong to this id.
            MapState.CurrentUser = new UserInfo { Id = UserId, Name = "tester" };
            LARMapInfo.LARInfo = new LARInfo { Database = "TestLar" };
        }

        [TearDown]
        public void DropDatabase()
        {
            // NUnit runs TearDown even when the test fails, so no temporary database is left
            // behind.
            File.Delete(database);
        }

        void Fill(string sql)
        {
            // Opens a separate connection on the same connection string, so the rows it writes are
            // visible to SQLDBManager's later queries.
            using (var connection = SqlServerReplacement.ProcedureDatabase.Open(SQLDBManager.Instance.ConnectionString))
            using (var command = connection.CreateCommand())
            {
                command.CommandText = sql;
                command.ExecuteNonQuery();
            }
        }

        static XmlDocument ShippedMapConfig()
        {
            XmlDocument doc = new XmlDocument();
            // The file is loaded fresh on each call, so one test can change its document without
            // affecting another.
            doc.Load(Path.Combine(ProgramFolder, "mapconfig.xml"));
            return doc;
        }

        [Test]
        public void SavedMapIsSavedListedOpenedRenamedAndDeleted()
        {
            var map = Session.Current.MapFactory.CreateEmptyMap("SavedMapTest", "SavedMapTest", new System.Drawing.Size(400, 300));
            var workspace = new WorkspaceManager(map, ProgramFolder);
            map.SetView(new DPoint(-87.6, 41.9), map.GetDisplayCoordSys(), new Distance(40, DistanceUnit.Mile));

            // The map is saved under folder 0, the same folder the listing reads. The returned id
            // is the row that OpenSavedMap and RenameSavedMap work on.
            int id = workspace.SaveSavedMap(0, "Lending", "Map1", UserId, SavedMapType.SavedMap);
            Assert.That(workspace.GetSavedMapList(0, UserId).Select(saved => saved.MapName), Is.EqualTo(new[] { "Lending" }));

            // The view is moved away first, so the centre and zoom after reopening can only come
            // from the saved map.
            map.SetView(new DPoint(-100, 30), map.GetDisplayCoordSys(), new Distance(900, DistanceUnit.Mile));
            Assert.That(workspace.OpenSavedMap(id, false), Is.True);
            Assert.That(map.Center.x, Is.EqualTo(-87.6).Within(1e-9));
            Assert.That(map.Zoom.Value, Is.EqualTo(40).Within(1e-9));

            // Rename works by id and delete works by name, so the rename must take effect for
            // DeleteMapByMapName to find the row under its new name.
            SQLDBManager.Instance.RenameSavedMap("Lending 2016", id);
            Assert.That(workspace.GetSavedMapList(0, UserId).Single().MapName, Is.EqualTo("Lending 2016"));
            SQLDBManager.Instance.DeleteMapByMapName("Lending 2016");
            Assert.That(workspace.GetSavedMapList(0, UserId), Is.Empty);

            // A map of the older format opens on a manager that has no map control too.
            int legacy = SQLDBManager.Instance.InsertSavedMapSettingsIntoDB(0, "Old", "[MapInfo]\r\nMapName=Old\r\nAreaYear=2010\r\n[LayerInfo]\r\n", null, UserId, SavedMapType.SavedMap);
            Assert.That(workspace.OpenSavedMap(legacy, false), Is.True);
        }

        [Test]
        public void DuplicateMapNameInTheSameFolderIsFound()
        {
            var workspace = new WorkspaceManager(Session.Current.MapFactory.CreateEmptyMap("DuplicateTest", "DuplicateTest", new System.Drawing.Size(400, 300)), ProgramFolder);
            // Inserting a row of type Folder creates the folder that the path below resolves to.
            int folder = SQLDBManager.Instance.InsertSavedMapSettingsIntoDB(0, "Branches", string.Empty, null, UserId, SavedMapType.Folder);
            // As the map saves the path its host hands back.
            string path = @"Maps\Branches\Lending";
            // GetSavedMapVirtualFolderID turns the path's directory part into that folder's id,
            // and the file-name part becomes the map name.
            int id = workspace.SaveSavedMap(workspace.GetSavedMapVirtualFolderID(Path.GetDirectoryName(path)), Path.GetFileName(path), "Map1", UserId, SavedMapType.SavedMap);

            // IsDuplicate returns the id of the matching row, or -1 when the folder, the name or
            // the third argument differs.
            Assert.That(SQLDBManager.Instance.IsDuplicate(folder, "Lending", "1"), Is.EqualTo(id));
            Assert.That(SQLDBManager.Instance.IsDuplicate(0, "Lending", "1"), Is.EqualTo(-1), "another folder");
            Assert.That(SQLDBManager.Instance.IsDuplicate(folder, "Lending", "2"), Is.EqualTo(-1), "a print layout of that name");
        }

        [Test]
        public void PreferencesAreSavedAndReadBack()
        {
            using (MapControl map = new MapControl())
            {
                XmlDocument doc = ShippedMapConfig();
                // The shipped file sets the default pie diameter to 0.5.
                Assert.That(new MapConfigFileManager(map).LoadConfigurationfile(doc), Is.True);
                Assert.That(map.DefaultPieChartSettings.Diameter, Is.EqualTo(0.5));
                Assert.That(map.GetmapConfigSettingFromDB(), Is.Null, "no settings of the user's own yet");

                map.DefaultPieChartSettings.Diameter = 2;
                // Saving stores the document with the new diameter in the database. Clearing the
                // in-memory settings afterwards proves that the reload reads the database copy.
                new MapConfigFileManager(map).SaveDefaultPieChartSettings(doc);
                map.DefaultPieChartSettings = null;

                Assert.That(new MapConfigFileManager(map).LoadConfigurationfile(map.GetmapConfigSettingFromDB()), Is.True);
                Assert.That(map.DefaultPieChartSettings.Diameter, Is.EqualTo(2));

                // Saved twice from the theme page, the range colours keep their band order.
                map.MapAppPath = ProgramFolder;
                // The constructor reads mapconfig.xml from MapAppPath, which is why that path is
                // set first.
                LANVARIOThematicShading shading = new LANVARIOThematicShading(ThemeType.Range, map, RangeApplyPrefrence.Default, OverlayApplyPrefrence.Default);
                // Two saves in a row must still leave band 1 and band 4 holding the colours that
                // the shipped order gives them.
                shading.SaveThemeSettingsInMapConfigXML();
                shading.SaveThemeSettingsInMapConfigXML();
                Assert.That(map.DefaultRangeThemeColourList.FillColor1, Is.EqualTo("255,255,178"));
                Assert.That(map.DefaultRangeThemeColourList.FillColor4, Is.EqualTo("227,26,28"));
            }
        }

        [Test]
        public void MissingMapConfigStopsTheThemeDialog()
        {
            using (MapControl map = new MapControl())
            {
                // The temporary folder holds no mapconfig.xml, so the constructor fails with
                // FileNotFoundException.
                map.MapAppPath = Path.GetTempPath();
                Assert.Throws<FileNotFoundException>(() => new LANVARIOThematicShading(ThemeType.Range, map, RangeApplyPrefrence.Default, OverlayApplyPrefrence.Default));
            }
        }

        [Test]
        public void PieThemeTakesItsSlicesFromTheDataTable()
        {
            using (MapControl map = new MapControl())
            {
                new MapConfigFileManager(map).LoadConfigurationfile(ShippedMapConfig());
                // Only the two double columns become slices; the string key and state columns do
                // not, which gives the two categories asserted below.
                DataTable table = new DataTable();
                table.Columns.Add("FIPS_55", typeof(string));
                table.Columns.Add("State", typeof(string));
                table.Columns.Add("Owner", typeof(double));
                table.Columns.Add("Renter", typeof(double));
                table.Rows.Add("17031010100", "17", 120.0, 80.0);

                ThemeManager.Instance.ShowPie("Tract", AreaType.Tract, table, false);
                Assert.That(ThemeManager.Instance.GetPieTheme.Categories.Count, Is.EqualTo(2));
                // The pie width comes from the shipped default diameter of 0.5.
                Assert.That(ThemeManager.Instance.GetPieTheme.Size.Width, Is.EqualTo(0.5));

                // Each applied pie dialog takes its preview legend off the map again.
                int legends = map.Map.Map.Legends.Count;
                ThemeManager.Instance.ShowModifyPieThemeDlg(false);
                ThemeManager.Instance.ShowPie("Tract", AreaType.Tract, table, false);
                ThemeManager.Instance.ShowModifyPieThemeDlg(false);
                Assert.That(map.Map.Map.Legends.Count, Is.EqualTo(legends - 1));

                // Restore Defaults puts the default title on the preview frame.
                ThemeManager.Instance._DefaultPieFrameThemeSettings = new LegendsFrameThemeSettings { Title = "Default pie" };
                string title = null;
                ModifyPieTheme dialog = ThemeManager.Instance.modifyPieThemeDlg;
                // The clicking is done in the Shown handler, while the dialog is open; the handler
                // closes the dialog itself so that ShowModifyPieThemeDlg can return.
                dialog.Shown += (sender, e) =>
                {
                    // The button is on the legend tab, which the user opens first (its repaint once
                    // recursed until the stack overflowed).
                    System.Windows.Forms.Control button = dialog.Controls.Find("buttonDefaults", true)[0];
                    System.Windows.Forms.Control page = button;
                    // Walks up the parents to the tab page that holds the button, so that page can
                    // be selected before the click.
                    while (!(page is System.Windows.Forms.TabPage))
                    {
                        page = page.Parent;
                    }
                    ((System.Windows.Forms.TabControl)page.Parent).SelectedTab = (System.Windows.Forms.TabPage)page;
                    ((System.Windows.Forms.Button)button).PerformClick();
                    title = dialog.Controls.Find("textBoxTitle", true)[0].Text;
                    dialog.Close();
                };
                ThemeManager.Instance.ShowModifyPieThemeDlg(true);
                Assert.That(title, Is.EqualTo("Default pie"));
                ThemeManager.Instance._DefaultPieFrameThemeSettings = null;

                // A seventh slice takes the palette's first colour again.
                foreach (string column in new[] { "C3", "C4", "C5", "C6", "C7" })
                {
                    table.Columns.Add(column, typeof(double));
                }
                ThemeManager.Instance.ShowPie("Tract", AreaType.Tract, table, false);
                MapInfo.Mapping.Thematics.PieTheme pie = ThemeManager.Instance.GetPieTheme;
                Assert.That(((MapInfo.Styles.SimpleInterior)pie.Categories[6].FillStyle).ForeColor, Is.EqualTo(((MapInfo.Styles.SimpleInterior)pie.Categories[0].FillStyle).ForeColor));
            }
        }

        [Test]
        public void DotDensityThemeIsShownOverTheDataTable()
        {
            using (MapControl map = new MapControl())
            {
                new MapConfigFileManager(map).LoadConfigurationfile(ShippedMapConfig());
                DataTable table = new DataTable();
                table.Columns.Add("FIPS_55", typeof(string));
                table.Columns.Add("State", typeof(string));
                table.Columns.Add("Fld68", typeof(double));
                table.Rows.Add("17031010100", "17", 120.0);

                ThemeManager.Instance.ShowDotDensity("Tract", AreaType.Tract, table, false);
                Assert.That(ThemeManager.Instance.IsDotDensityThemeOnMap, Is.True);
                // Removing the layer keeps the ThemeManager singleton from carrying this theme
                // into the next test.
                ThemeManager.Instance.RemoveDotDensityLayer();
            }
        }

        [Test]
        public void CustomCoordinateFileIsStoredReadBackAndDeleted()
        {
            DataTable points = new DataTable();
            foreach (string column in new[] { "CUSTCORDID", "NAME", "STATE", "MSA", "COUNTY", "CENSUSTRAC", "TRCT_INCM_CATG" })
                points.Columns.Add(column, typeof(string));
            points.Columns.Add("LAT", typeof(double));
            points.Columns.Add("LON", typeof(double));
            points.Rows.Add("AB12CD34", "Main St", "17", "16974", "031", "0101.00", "3", 41.88, -87.63);

            // With a null first argument and the id AB12CD34, this call creates the file row named
            // Branches; the same call with a new name later renames that row.
            SQLDBManager.Instance.UpdateCoustomCoordinateFileInDB(null, "Branches", "style", "AB12CD34");
            // GetCustCoordPoint finds the saved point by the same AB12CD34 held in its CUSTCORDID
            // column.
            SQLDBManager.Instance.SaveCoustomCoordinatePointInDB(points);

            Assert.That(SQLDBManager.Instance.GetAllCoustomCoordinateFileFromDB("TestLar", 0).Rows[0]["NAME"], Is.EqualTo("Branches"));
            DataTable stored = SQLDBManager.Instance.GetCustCoordPoint("AB12CD34");
            Assert.That(stored.Rows.Count, Is.EqualTo(1));
            Assert.That(Convert.ToDouble(stored.Rows[0]["LON"]), Is.EqualTo(-87.63));

            SQLDBManager.Instance.UpdateCoustomCoordinateFileInDB(null, "Branches 2016", "style", "AB12CD34");
            Assert.That(SQLDBManager.Instance.GetCoustomCoordinateFileFromDB("Branches 2016").Rows.Count, Is.EqualTo(1));

            // Deleting by id removes both the file row and its points, as the two empty results
            // show.
            SQLDBManager.Instance.DeleteCoustomCoordinateFileInDB(null, "AB12CD34");
            Assert.That(SQLDBManager.Instance.GetAllCoustomCoordinateFileFromDB("TestLar", 0).Rows.Count, Is.EqualTo(0));
            Assert.That(SQLDBManager.Instance.GetCustCoordPoint("AB12CD34").Rows.Count, Is.EqualTo(0));
        }

        [Test]
        public void ActivityYearsAreTheUsersForTheCensusYear()
        {
            // Of the four rows, only 2016 and 2014 belong to tester and census year 2010: 2022 has
            // another census year and 2015 another user. The two years come back as strings in
            // ascending order, 2014 then 2016.
            Fill("CREATE TABLE ActivityYears (ActivityYear INT, CensusYear INT, UserName TEXT);"
                + "INSERT INTO ActivityYears VALUES (2016, 2010, 'tester'), (2014, 2010, 'tester'), (2022, 2020, 'tester'), (2015, 2010, 'other')");
            Assert.That(SQLDBManager.Instance.GetActivityYears("2010"), Is.EqualTo(new[] { "2014", "2016" }));
        }
    }
}
