/*
 * Checks the tri-state tree nodes and several map classes that run without a database. The tree
 * tests build one shape through LayerTree: a folder over a subfolder over two layers. They then
 * set Checked or SetCheckedState on one node and read the states and images that the change leaves
 * above and below it. The remaining tests drive the legend, the alpha-numeric sorter, the legacy
 * saved-map parser and MapConfigurationManager's custom area and loan condition builders, each on
 * objects the test creates itself.
 */
using System.Collections;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using NUnit.Framework;

namespace CSharpTests
{
    // 004: the tri-state check boxes of the layer and data trees and the rules of the map's own
    // classes that need no database.
    [TestFixture]
    public class MapControlTests
    {
        // A folder with a sub folder of two layers, in a tree as the designers set it up.
        static TriStateTreeView LayerTree(out TriStateTreeNode folder, out TriStateTreeNode subFolder, out TriStateTreeNode first, out TriStateTreeNode second)
        {
            // The view maps image indexes 4, 5 and 6 to indeterminate, unchecked and checked, as
            // the ImageIndex asserts below confirm. The two container nodes sit over the two leaf
            // layers, so one change can be traced through two levels.
            TriStateTreeView tree = new TriStateTreeView { CheckBoxes = true, UseCustomImages = true, IndeterminateImageIndex = 4, UncheckedImageIndex = 5, CheckedImageIndex = 6 };
            folder = new TriStateTreeNode("Custom Coordinates") { IsContainer = true };
            subFolder = new TriStateTreeNode("Existing Files") { IsContainer = true };
            first = new TriStateTreeNode("Branches");
            second = new TriStateTreeNode("Offices");
            subFolder.Nodes.Add(first);
            subFolder.Nodes.Add(second);
            folder.Nodes.Add(subFolder);
            tree.Nodes.Add(folder);
            return tree;
        }

        [Test]
        public void CheckingLayersSetsTheFoldersAboveThemAndUncheckingAFolderClearsItsLayers()
        {
            TriStateTreeNode folder, subFolder, first, second;
            TriStateTreeView tree = LayerTree(out folder, out subFolder, out first, out second);

            // MapControl checks the layers it finds in its lookup table; the popup's Apply takes
            // every root that is not unchecked.
            first.Checked = true;
            // One of the subfolder's two layers is checked, so the subfolder becomes
            // indeterminate, and that state climbs on to the root folder.
            Assert.AreEqual(CheckState.Indeterminate, subFolder.CheckState);
            Assert.AreEqual(CheckState.Indeterminate, folder.CheckState);
            // Checked reads false while the state is indeterminate, so code that must include
            // partly checked nodes has to look at CheckState instead.
            Assert.IsFalse(folder.Checked);
            Assert.AreEqual(4, folder.ImageIndex);
            Assert.AreEqual(6, first.ImageIndex);

            // With both layers checked, the subfolder and then the root resolve to Checked.
            second.Checked = true;
            Assert.AreEqual(CheckState.Checked, subFolder.CheckState);
            Assert.AreEqual(CheckState.Checked, folder.CheckState);

            // The popup's Clear unchecks the roots.
            folder.Checked = false;
            // Unchecking the root cascades down through the subfolder to every layer, and each
            // layer switches to the unchecked image.
            Assert.IsFalse(first.Checked || second.Checked || subFolder.Checked);
            Assert.AreEqual(CheckState.Unchecked, subFolder.CheckState);
            Assert.AreEqual(5, second.ImageIndex);

            // Checking the root cascades down the same way.
            folder.Checked = true;
            Assert.IsTrue(first.Checked && second.Checked);
            Assert.AreEqual(CheckState.Checked, subFolder.CheckState);
        }

        [Test]
        public void AChildThatRefusesTheCheckLeavesItsParentIndeterminate()
        {
            TriStateTreeNode folder, subFolder, first, second;
            TriStateTreeView tree = LayerTree(out folder, out subFolder, out first, out second);
            // The pie chart wizard grays the layers already chosen and refuses to check them.
            first.ForeColor = Color.Gray;
            // BeforeCheck cancels for gray nodes, so a check pushed down from a parent skips that
            // node and leaves it as it was.
            tree.BeforeCheck += (sender, e) => e.Cancel = e.Node.ForeColor == Color.Gray;

            // Setting the subfolder pushes the check down to both layers. The first layer refuses
            // and the second takes it, so the subfolder recomputes to indeterminate even though it
            // was set to checked.
            subFolder.Checked = true;

            Assert.IsFalse(first.Checked);
            Assert.IsTrue(second.Checked);
            Assert.AreEqual(CheckState.Indeterminate, subFolder.CheckState);
            Assert.AreEqual(CheckState.Indeterminate, folder.CheckState);
        }

        [Test]
        public void SetCheckedStateIndeterminateMarksTheFolderAloneAndUncheckedClearsIt()
        {
            TriStateTreeNode folder, subFolder, first, second;
            LayerTree(out folder, out subFolder, out first, out second);
            // LayerControlManager marks the custom coordinates folder when the current file's layer
            // is shown, before that layer's node is in the tree.
            folder.SetCheckedState(CheckState.Indeterminate);
            // SetCheckedState changes only the node itself: its layers stay unchecked, whereas
            // setting Checked would cascade to them.
            Assert.AreEqual(CheckState.Indeterminate, folder.CheckState);
            Assert.IsFalse(first.Checked || second.Checked);

            folder.SetCheckedState(CheckState.Unchecked);
            Assert.AreEqual(CheckState.Unchecked, folder.CheckState);

            // A node with no parent and no children holds an indeterminate state until Checked is
            // set, which turns it into Checked.
            TriStateTreeNode alone = new TriStateTreeNode("Current File");
            alone.SetCheckedState(CheckState.Indeterminate);
            Assert.AreEqual(CheckState.Indeterminate, alone.CheckState);
            alone.Checked = true;
            Assert.AreEqual(CheckState.Checked, alone.CheckState);
        }

        [Test]
        public void APressOnALegendItemReachesTheLegendControlWithThePictureAsSender()
        {
            LANVARIOLegendControl legend = new LANVARIOLegendControl();
            LanvarioSideLegendItem item = new LanvarioSideLegendItem(new Bitmap(40, 30), string.Empty);
            object pressed = null;
            legend.MousePressEvent += (sender, e) => pressed = sender;
            legend.Add(item);

            // OnMouseDown is protected on Control, so it is called by reflection on the item's
            // picture box to raise a press without a real mouse.
            typeof(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(item.Image, new object[] { new MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0) });

            // MapControl drags the legend control it finds up the picture's parents.
            Assert.AreSame(item.Image, pressed);
            // The picture's parent is the legend item, and the legend control sits two levels
            // above that item.
            Assert.AreSame(legend, (((PictureBox)pressed).Parent as LanvarioSideLegendItem).Parent.Parent);
        }

        [Test]
        public void AlphaNumericSorterOrdersNumbersByValue()
        {
            // Ordinal string order would put "Tract 10" and "Tract 100" before "Tract 9". The
            // sorter compares the digit runs by value, so 9 < 10 < 100, and "Tract 9A" falls right
            // after "Tract 9".
            ArrayList names = new ArrayList { "Tract 10", "Tract 9A", "Area 2", "Tract 100", "Tract 9" };
            names.Sort(new AlphaNumericSorter());
            CollectionAssert.AreEqual(new[] { "Area 2", "Tract 9", "Tract 9A", "Tract 10", "Tract 100" }, names);
        }

        [Test]
        public void LegacySavedMapIsReadWithItsControlCharacterSeparators()
        {
            // WizFilterValue's fields are separated by the character with code 1, and the XML
            // attribute values are quoted with the character with code 5 in place of double
            // quotes.
            char field = (char)1, quote = (char)5;
            string filterState = "<xml xmlns:rs=" + quote + "urn:schemas-microsoft-com:rowset" + quote + " xmlns:z=" + quote + "#RowsetSchema" + quote + ">"
                + "<rs:data><rs:insert><z:row FilterName=" + quote + "Low income" + quote + " LARType=" + quote + "HMDA" + quote + "/></rs:insert></rs:data></xml>";
            // The settings text holds [MapInfo] and [LayerInfo] sections of key=value lines; the
            // sixth WizFilterValue field carries the filter states as rowset XML.
            string settings = "[MapInfo]\r\nMapName=Branches\r\nAreaYear=2010\r\nWizFilterValue="
                + string.Join(field.ToString(), new[] { "(lar.Action='1')", "SAA", "1", "state='06'", "inst", filterState })
                + "\r\n[LayerInfo]\r\n";
            LegacySavedMapManager manager = new LegacySavedMapManager();

            // Text that opens with a <Workspace/> element does not count as legacy, even though a
            // [MapInfo] section follows it.
            Assert.IsTrue(manager.IsLegacyMapSettings(settings));
            Assert.IsFalse(manager.IsLegacyMapSettings("<Workspace/>\r\n[MapInfo]"));
            manager.ParseMapSettings(settings);

            LegacyMapInfo map = manager.MapInfoSettings;
            Assert.AreEqual("Branches", map.MapName);
            Assert.AreEqual(2010, map.AreaYear);
            // By position, the first field becomes LoanFilter, the "SAA" second field sets
            // SAAIncluded, and the fourth field becomes GeoFilter. The single z:row in the XML
            // field yields the one filter state.
            Assert.AreEqual("(lar.Action='1')", map.WizFilterValueSettings.LoanFilter);
            Assert.IsTrue(map.WizFilterValueSettings.SAAIncluded);
            Assert.AreEqual("state='06'", map.WizFilterValueSettings.GeoFilter);
            Assert.AreEqual(1, map.WizFilterValueSettings.FilterStates.Count);
            Assert.AreEqual("Low income", map.WizFilterValueSettings.FilterStates[0].FilterName);
            Assert.AreEqual("HMDA", map.WizFilterValueSettings.FilterStates[0].LARType);
        }

        [Test]
        public void ACheckedCustomAreaStandsForItselfAndAPartlyCheckedOneForItsCheckedParts()
        {
            // State node 06 holds two MSA children; state node 32 has none, so checking it checks
            // it outright.
            TriStateTreeNode state = AreaNode(new CustomArea { Type = AreaType.State, StateCode = "06" });
            TriStateTreeNode msa = AreaNode(new CustomArea { Type = AreaType.MSA, StateCode = "06", MSACode = "31080" });
            TriStateTreeNode otherMsa = AreaNode(new CustomArea { Type = AreaType.MSA, StateCode = "06", MSACode = "41860" });
            TriStateTreeNode wholeState = AreaNode(new CustomArea { Type = AreaType.State, StateCode = "32" });
            state.Nodes.Add(msa);
            state.Nodes.Add(otherMsa);
            MapConfigurationManager manager = new MapConfigurationManager();
            manager.CustomAreaMSATreeView.Add(state);
            manager.CustomAreaMSATreeView.Add(wholeState);
            TriStateTreeView tree = new TriStateTreeView { CheckBoxes = true };
            manager.SelectCustomAreasTree(tree, AreaType.MSA);

            msa.Checked = true;
            wholeState.Checked = true;
            // Node 06 is only partly checked, so it contributes its one checked MSA, 31080. Node
            // 32 is fully checked and contributes itself. That gives two areas, in that order.
            manager.SelectedCustomAreaNames(tree, new[] { state, wholeState });

            Assert.AreEqual(2, manager.CountSelectedCustomAreas);
            Assert.AreEqual("31080", manager.LastSelectedCustomArea[0].MSACode);
            Assert.AreEqual(AreaType.State, manager.LastSelectedCustomArea[1].Type);

            // Shown again, the tree checks the areas selected last.
            msa.Checked = false;
            wholeState.Checked = false;
            // Reloading the tree re-checks the nodes found in LastSelectedCustomArea, while the
            // unselected MSA under the same state stays unchecked.
            manager.SelectCustomAreasTree(tree, AreaType.MSA);
            Assert.IsTrue(msa.Checked && wholeState.Checked);
            Assert.IsFalse(otherMsa.Checked);
        }

        static TriStateTreeNode AreaNode(CustomArea area)
        {
            // The node text joins the state and MSA codes, and the Tag carries the area that the
            // manager reads back.
            return new TriStateTreeNode(area.StateCode + area.MSACode) { Tag = area };
        }

        [Test]
        public void CheckedLoanValuesMakeOneConditionAVariable()
        {
            TriStateTreeView tree = new TriStateTreeView { CheckBoxes = true };
            TriStateTreeNode loans = new TriStateTreeNode("Loan Information");
            TriStateTreeNode action = new TriStateTreeNode("Action");
            // CODEID "1,6" holds two codes, and each becomes its own equality in the condition.
            TriStateTreeNode originated = new TriStateTreeNode("Originated") { Tag = new LoanVars { VARNAME = "Action", CODEID = "1,6" } };
            TriStateTreeNode denied = new TriStateTreeNode("Denied") { Tag = new LoanVars { VARNAME = "Action", CODEID = "3" } };
            TriStateTreeNode withdrawn = new TriStateTreeNode("Withdrawn") { Tag = new LoanVars { VARNAME = "Action", CODEID = "4" } };
            TriStateTreeNode amount = new TriStateTreeNode("Amount 100-200") { Tag = new LoanVars { VARNAME = "Amount", VALUEFROM = "100", VALUETO = "200" } };
            action.Nodes.AddRange(new TreeNode[] { originated, denied, withdrawn });
            loans.Nodes.Add(action);
            loans.Nodes.Add(amount);
            tree.Nodes.Add(loans);
            MapConfigurationManager manager = new MapConfigurationManager();

            // With nothing checked, the condition is an empty string.
            Assert.AreEqual(string.Empty, manager.SelectedLoanVars(tree));

            originated.Checked = true;
            denied.Checked = true;
            amount.Checked = true;
            // Checked values of one variable are joined with or inside one group, and the groups
            // of different variables are joined with and. The range becomes >= and <= on its two
            // bounds, and the unchecked Withdrawn adds nothing.
            Assert.AreEqual("((Action = '1') or (Action = '6') or (Action = '3')) and ((Amount >= 100 and Amount <= 200))", manager.SelectedLoanVars(tree));
        }
    }
}
