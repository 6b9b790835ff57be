/*
 * Drives the premium map modules (branch report, grid atlas, time scale, assessment area, print
 * selection and the licence gate) on a live map. SetUp creates a fresh database file, places the
 * map and toolbar in a form with each linked to the other, loads the shipped mapconfig.xml into
 * the map and shows the form. TearDown lets pending messages run before it disposes the form and
 * deletes the file. Tests seed tables directly, put in-memory layers on top of the map, and store
 * grid atlas saved maps as XML-serialized settings under the saved map's id.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using LANVARIO.Map;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Events;
using LANVARIO.Map.Manager;
using LANVARIO.Windows.MACUI;
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Mapping;
using NUnit.Framework;
using WKFS.Wiz.Context;

namespace CSharpTests
{
    // 004's premium maps, driven through their own classes behind the licence check: the user holds no
    // licence, and the check itself is tested last. The map and its toolbar sit in a window as the host
    // places them; the host's data is in a database file of the test's own (stubs/EnterpriseLibrary).
    [TestFixture, NonParallelizable, Apartment(System.Threading.ApartmentState.STA)]
    public class PremiumMapTests
    {
        static readonly string ProgramFolder = Path.GetDirectoryName(typeof(PremiumMapTests).Assembly.Location);
        string database;
        Form form;
        MapControl map;
        MapToolbarControl toolbar;

        [SetUp]
        public void ShowMap()
        {
            // A new file per test keeps one test's rows out of the next.
            database = Path.Combine(Path.GetTempPath(), "premium-" + Guid.NewGuid().ToString("N") + ".db");
            SQLDBManager.Instance.ConnectionString = "Data Source=" + database;
            LARMapInfo.LARInfo = new LARInfo { Database = "TestLar" };
            form = new Form();
            // The current user is set on the map itself here, and SaveGridAtlasMap stores its
            // saved map under the same id, 7.
            map = new MapControl { Dock = DockStyle.Fill, MapAppPath = ProgramFolder, CurrentUser = new UserInfo { Id = 7, Name = "tester" } };
            toolbar = new MapToolbarControl { Dock = DockStyle.Top };
            form.Controls.Add(map);
            form.Controls.Add(toolbar);
            toolbar.Map = map;
            map.MapToolControl = toolbar;
            // The map's settings, as its start reads them from the mapconfig.xml that ships with it.
            var config = new System.Xml.XmlDocument();
            config.Load(Path.Combine(ProgramFolder, "mapconfig.xml"));
            new MapConfigFileManager(map).LoadConfigurationfile(config);
            form.Show();
        }

        [TearDown]
        public void CloseMap()
        {
            // The map shows its zoom through Invoke from other threads: those calls are let through first.
            for (int i = 0; i < 20; i++)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(10);
            }
            form.Dispose();
            File.Delete(database);
        }

        void Fill(string sql)
        {
            using (var connection = SqlServerReplacement.ProcedureDatabase.Open(SQLDBManager.Instance.ConnectionString))
            using (var command = connection.CreateCommand())
            {
                command.CommandText = sql;
                command.ExecuteNonQuery();
            }
        }

        static T Find<T>(Control parent, string name) where T : Control
        {
            // Single throws when the name matches no control or more than one, so a renamed or
            // duplicated control fails the test at once.
            return (T)parent.Controls.Find(name, true).Single();
        }

        FeatureLayer AddLayer(string alias)
        {
            // The layer is backed by an empty in-memory table, and inserting at 0 puts it at the
            // top of the layer list.
            FeatureLayer layer = new FeatureLayer(Session.Current.Catalog.CreateTable(new TableInfoMemTable(alias)), alias, alias);
            map.Map.Map.Layers.Insert(0, layer);
            return layer;
        }

        // A saved grid atlas map of 3 columns by 2 rows, with its last cell shown.
        int SaveGridAtlasMap(DRect bounds)
        {
            // The insert returns the saved map's id. Both settings entries are stored against that
            // id under separate keys: the session settings, and the default grid with its bounds.
            int id = SQLDBManager.Instance.InsertSavedMapSettingsIntoDB(0, "Atlas", string.Empty, null, 7, SavedMapType.SavedMap);
            // Letters count rows and digits count columns, as the cell list A1 to B3 in the reopen
            // test shows.
            var settings = new PMMGridAtlasSettings { IsPremiumGridAtlasMapSession = true, DrawGrids = true, HorizontalGridSize = 3, VerticalGridSize = 2, SelectedGridValue = "B3" };
            SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(Xml(settings), id, MapsLayerKeys.PMMGridAtlas, "");
            SQLDBManager.Instance.InsertMapsLayerSettingsIntoDB(Xml(new GridAtlas { Col = 3, Row = 2, Bounds = bounds }), id, MapsLayerKeys.PMMGridAtlasDefault, "");
            return id;
        }

        static string Xml<T>(T value)
        {
            using (var stream = new MemoryStream())
            {
                // XmlSerializer writes UTF-8 to a stream by default, and the bytes are turned back
                // into a string for storage.
                new System.Xml.Serialization.XmlSerializer(typeof(T)).Serialize(stream, value);
                return MapState.UTF8ByteArrayToString(stream.ToArray());
            }
        }

        [Test]
        public void BranchReportAsksTheHostWithTheDrawnFilesAndRadius()
        {
            AddLayer("CustCoordLayer_Branches");
            var branchMap = new PMMBranchLocationMap(new Dictionary<string, LayerVisiblePrefrence> { { "Branches", LayerVisiblePrefrence.BranchLocation } });
            BranchLocationReportEventArgs request = null;
            // The handler keeps the last request so the test can inspect what was sent to the
            // host.
            map.BranchLocationEvent += (sender, e) => request = e;

            // The engine stand-in runs no MI SQL, so the circles hold no branches and the report no rows.
            branchMap.CircleRadius = "2.5";
            // Drawing the circles enables the report link and adds the radius layer.
            branchMap.DrawCircle(null);
            LinkLabel report = Find<LinkLabel>(branchMap, "lnkGenerateBranchReport");
            Assert.IsTrue(report.Enabled, "the report is offered once the circles are drawn");
            // The layer name is the radius, then two spaces, then "Mile Radius", built from
            // CircleRadius.
            Assert.AreEqual("2.5  Mile Radius", map.Map.Map.Layers["BranchLocationMapRadius"].Name);
            // OnLinkClicked is protected, so it is invoked by reflection to raise LinkClicked as a
            // user's click would.
            typeof(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(report, new object[] { new LinkLabelLinkClickedEventArgs(report.Links[0]) });

            // The host's report lists the files as "[name, BranchLocation]" entries.
            Assert.AreEqual("[Branches, BranchLocation]", request.FileNameList);
            Assert.AreEqual("2.5", request.Radius);
            Assert.AreSame(map.BranchLocations, request.BranchLocationReport);
        }

        [Test]
        public void GridAtlasMapReopensWithItsCellsAndShowsTheSavedCell()
        {
            DRect atlas = new DRect(-90, 30, -84, 36);
            // RestorePMMGridSettings reads both settings entries by the saved map's id and
            // rebuilds the grid from them.
            map.RestorePMMGridSettings(SaveGridAtlasMap(atlas));

            // The list starts with All, then row A columns 1 to 3, then row B columns 1 to 3.
            Assert.That(map.GetGridAtlasMapsGrids().Select(cell => cell.GridName), Is.EqualTo(new[] { "All", "A1", "A2", "A3", "B1", "B2", "B3" }));
            // B3 is the bottom right cell; the cells share what the 19 pixel rulers leave of the map's size.
            DRect view = map.Map.Map.Bounds;
            System.Drawing.Size size = map.Map.Map.Size;
            Assert.That(view.x2, Is.EqualTo(atlas.x2).Within(1e-5));
            Assert.That(view.y1, Is.EqualTo(atlas.y1).Within(1e-5));
            // For a map 419 pixels wide, the cell is 6 × 400 / 419 / 3 ≈ 1.91 wide. The height
            // follows the same pattern with 6 × (H − 19) / H / 2.
            Assert.That(view.Width(), Is.EqualTo(atlas.Width() * (size.Width - 19) / size.Width / 3).Within(1e-5));
            Assert.That(view.y2 - view.y1, Is.EqualTo((atlas.y2 - atlas.y1) * (size.Height - 19) / size.Height / 2).Within(1e-5));
        }

        [Test]
        public void SingleYearTimeScaleHasAPositionForEveryMonthBetweenTheFirstAndLast()
        {
            // Seeds the tables the time scale reads: two date fields for TestLar, a coordinate
            // check result, one action year, two months of it, and an empty data table.
            Fill("CREATE TABLE TimeScaleDateFieldList (CurrentLarDB TEXT, ColumnName TEXT);"
                + "INSERT INTO TimeScaleDateFieldList VALUES ('TestLar', 'AppDate'), ('TestLar', 'ActionDate');"
                + "CREATE TABLE CheckCordinateLAR_File (Result TEXT, CurrentLARDB TEXT);"
                + "INSERT INTO CheckCordinateLAR_File VALUES ('TRUE', 'TestLar');"
                + "CREATE TABLE TimeScaleYearValues (ActionYear INT, CurrentLarDB TEXT, analysisField TEXT);"
                + "INSERT INTO TimeScaleYearValues VALUES (2016, 'TestLar', 'ActionDate');"
                + "CREATE TABLE TimeScaleYearIntervals (ActionMonth INT, ActionMonthName TEXT, ActionYear INT, CurrentLarDB TEXT, analysisField TEXT);"
                + "INSERT INTO TimeScaleYearIntervals VALUES (3, 'March', 2016, 'TestLar', 'ActionDate'), (7, 'July', 2016, 'TestLar', 'ActionDate');"
                + "CREATE TABLE TimeScaleLARData (Applnumb TEXT, Latitude FLOAT, Longitude FLOAT, MonthNum INT, Year INT, Current_File_Name TEXT);");

            var timeScale = new PMMTimeScaleMap();
            timeScale.SelectDefaultTimeScaleDateField();

            Assert.AreEqual("ActionDate", timeScale.SelectedAnalysisField, "the action date comes first");
            MACTrackBar slider = Find<MACTrackBar>(timeScale, "macTrackBar2");
            Assert.AreEqual(SlidebarStyle.SingleYear, slider.SlidebarStyle);
            // The intervals hold only March and July, and the slider fills in April to June so
            // that every month between them has a position.
            Assert.That(slider.TrackLineValue.Rows.Cast<System.Data.DataRow>().Select(row => row["ActionMonthName"]), Is.EqualTo(new[] { "March", "April", "May", "June", "July" }));
            Assert.AreEqual(6, slider.Maximum);
        }

        [Test]
        public void AssessmentAreaTractBoxHidesTheTractsOutsideAndClosingTheModuleUnchecksIt()
        {
            FeatureLayer tracts = AddLayer("Tract");
            // The module as the map adds it once its licence check has passed.
            map.AddPremiumMappinModule(PremiumMapType.AssesmentArea);
            CheckBox includeTracts = Find<CheckBox>(map, "chkTract");

            // Checking and then unchecking makes a real change for the box to react to; setting it
            // to unchecked from the start would change nothing.
            includeTracts.Checked = true;
            includeTracts.Checked = false;
            Assert.IsFalse(tracts.Enabled, "unchecked, the tracts outside the assessment area are hidden");

            // Both the layer and the box are turned on first, so closing the module has something
            // to undo.
            tracts.Enabled = includeTracts.Checked = true;
            map.RemovePreminumMappingModule();
            Assert.IsFalse(includeTracts.Checked);
            Assert.IsFalse(tracts.Enabled);
            // Closing the module also leaves ThemeManager out of batch mode.
            Assert.IsFalse(ThemeManager.Instance.IsBatch);
        }

        [Test]
        public void UnselectingAListedAreaLeavesTheAreaOfThatNameInAnotherCountyToPrint()
        {
            var dialog = new PrintAndExportDialog();
            foreach (string county in new[] { "County A", "County B" })
            {
                // Each county has a child tract of the same name, so the two listed entries can
                // only be told apart by their parent path.
                var countyNode = new TriStateTreeNode(county) { Tag = new UserDefinedSettings { HasChild = "1" } };
                countyNode.Nodes.Add(new TriStateTreeNode("Tract 1") { Tag = new UserDefinedSettings { HasChild = "0", ItemType = "3" } });
                dialog.Tree.Nodes.Add(countyNode);
            }
            dialog.SelectAllCheckedItems(true);
            ListBox listed = Find<ListBox>(dialog, "listBoxSelectedDataLayers");
            // Both same-named tracts are listed, one entry per county.
            Assert.AreEqual(2, listed.Items.Count);

            listed.SelectedIndex = 0;
            // The handler is private, so it is invoked by reflection as the move-right button
            // would invoke it; it removes the selected first entry.
            typeof(PrintAndExportDialog).GetMethod("ButttonRightOne_Click", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(dialog, new object[] { null, EventArgs.Empty });
            Assert.AreEqual(1, listed.Items.Count);
            Assert.AreEqual(1, dialog.SelectedAssessmentAreaForPrint.Count);
            // The remaining selection matches the remaining listed entry by ParentPath, so
            // removing one county's tract leaves the other county's tract in place.
            Assert.AreEqual(listed.Items[0], dialog.SelectedAssessmentAreaForPrint[0].ParentPath);
        }

        [Test]
        public void WithoutTheLicenceThePremiumToolsAreHiddenAndOpenNoModule()
        {
            ToolStrip premiumTools = Find<ToolStrip>(toolbar, "PMMmapToolStrip");
            // A saved grid atlas map opened by a user without the licence.
            map.RestorePremiumMapSettings(SaveGridAtlasMap(new DRect(-90, 30, -84, 36)), false);

            // Without the licence, the premium tool strip stays hidden.
            Assert.IsFalse(premiumTools.Visible);
            // Its session asks the toolbar for the grid atlas module, which the map's check refuses.
            Assert.IsEmpty(map.Controls.Find("pmmGridAtlasMaps", true));
        }
    }
}
