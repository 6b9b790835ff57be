/*
 * Lets the user pick assessment areas from a check-box tree and collect them into a list box for
 * printing or exporting. FillAvailableAssessmentAreas loads the tree once, at construction.
 * AddToListView copies checked leaf nodes into the list box, keyed by FullPath, and
 * RemoveToListView undoes that by matching the same FullPath. The list box and the public
 * SelectedAssessmentAreaForPrint list are kept in step by these two methods. Print and Export
 * close the dialog with OK only when at least one entry is listed, so the caller can read
 * DialogType and SelectedAssessmentAreaForPrint afterwards.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;

namespace LANVARIO.Map.Controls
{
    public partial class PrintAndExportDialog : Form
    {
        /// <summary>
        /// Provides the root nodes for the tree and is then handed that same tree view back, so it
        /// works on the nodes shown here.
        /// </summary>
        private MapConfigurationManager _mapConfigManager = new MapConfigurationManager();
        UserDefinedSettings _lastSelectedDemoVars;
        UserDefinedSettings _currentSelectedDemoVars;
        TriStateTreeNode _checkFilter = new TriStateTreeNode();
        /// <summary>
        /// Holds one UserDefinedSettings per entry added to the list box; AddToListView appends to
        /// it and RemoveToListView and ClearList take entries out again.
        /// </summary>
        public List<UserDefinedSettings> SelectedAssessmentAreaForPrint = new List<UserDefinedSettings>();
        public bool nodeAdded = false;
        /// <summary>
        /// Exposes the designer's tri-state tree view so callers can reach the nodes directly.
        /// </summary>
        public TriStateTreeView Tree
        {
            get { return treeViewAvailableDataLayers; }
        }
        /// <summary>
        /// InitializeComponent must run first because FillAvailableAssessmentAreas fills the tree
        /// view that it creates.
        /// </summary>
        public PrintAndExportDialog()
        {
            InitializeComponent();
            this.ShowIcon = false;
            _lastSelectedDemoVars = new UserDefinedSettings();
            _currentSelectedDemoVars = new UserDefinedSettings();
            FillAvailableAssessmentAreas();
            ToolTip toolTip1 = new ToolTip();
            toolTip1.SetToolTip(this.btnLeftOne, "Select Single");
            toolTip1.SetToolTip(this.btnLeftAll, "Select All");
            toolTip1.SetToolTip(this.btnRightAll, "Unselect All");
            toolTip1.SetToolTip(this.btnRightOne, "Unselect Single");
        }

        /// <summary>
        /// Selects all checked items.
        /// </summary>
        /// <param name="selectAll">if set to <c>true</c> [select all].</param>
        public void SelectAllCheckedItems(bool selectAll)
        {
            // Only root nodes are visited here; AddToListView walks down into their children
            // itself.
            for (int i = 0; i < treeViewAvailableDataLayers.Nodes.Count; i++)
            {
                if (selectAll)
                {
                    treeViewAvailableDataLayers.Nodes[i].Checked = selectAll;
                    // If the node's tri-state is still not Checked after the first assignment,
                    // Checked is set a second time.
                    if ((treeViewAvailableDataLayers.Nodes[i] as TriStateTreeNode).CheckState != CheckState.Checked)
                    {
                        treeViewAvailableDataLayers.Nodes[i].Checked = selectAll;
                    }
                }

                // Both Checked and Indeterminate roots pass this test, so a partly checked branch
                // still adds its checked leaves. With selectAll false, no check state is changed
                // and only what the user already ticked is added.
                if ((treeViewAvailableDataLayers.Nodes[i] as TriStateTreeNode).CheckState != CheckState.Unchecked)
                {
                    AddToListView(treeViewAvailableDataLayers.Nodes[i] as TriStateTreeNode);
                }

            }
            // Passing nulls reuses the handler only to enable or disable the remove buttons.
            ListBoxSelectedDataLayers_SelectedIndexChanged(null, null);
        }

        /// <summary>
        /// Loads list of Assessment Area present in selected census year
        /// </summary>
        private void FillAvailableAssessmentAreas()
        {
            // With no map control the tree is left empty and the manager is not given it.
            if (ThemeManager.Instance.MapControl == null)
            {
                return;
            }

            // The root tree is fetched before CensusYear is set on the manager.
            List<TriStateTreeNode> nodes = _mapConfigManager.GetUserDefinedAssessmentAreasRootTree(string.Empty);
            _mapConfigManager.CensusYear = ThemeManager.Instance.MapControl.DefaultCensusYear;
            treeViewAvailableDataLayers.Nodes.Clear();
            Array.ForEach(nodes.ToArray(), node =>
            {
                UserDefinedSettings userDefindSettings = node.Tag as UserDefinedSettings;
                // Nodes of item type "2" are always kept. Any other node is kept only when its
                // CensusYear, converted to an integer, equals the map's default census year.
                // Convert.ToInt32 turns a null string into 0.
                if ((node.Tag is UserDefinedSettings) && ((node.Tag as UserDefinedSettings).ItemType == "2"))
                {
                    treeViewAvailableDataLayers.Nodes.Add(node);
                }
                else if (Convert.ToInt32(userDefindSettings.CensusYear) == ThemeManager.Instance.MapControl.DefaultCensusYear)
                {
                    treeViewAvailableDataLayers.Nodes.Add(node);
                }
            });
            // The nodes are sorted before the tree is passed to the manager, so the manager sees
            // them in sorted order.
            treeViewAvailableDataLayers.Sort();
            _mapConfigManager.AssessmentTreeview = treeViewAvailableDataLayers;
            // The manager is given the tree's root node collection after filtering, so nodes that
            // were dropped above are not passed to it.
            _mapConfigManager.AddAllAssessmentAreas(_mapConfigManager.AssessmentTreeview.Nodes);
        }

        /// <summary>
        /// Handles the Click event of the btnLeftAll control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void btnLeftAll_Click(object sender, System.EventArgs e)
        {
            // Checks every root node and then moves all checked leaves into the list.
            SelectAllCheckedItems(true);
        }

        /// <summary>
        /// Handles the Click event of the ButtonLeftOne control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void ButtonLeftOne_Click(object sender, System.EventArgs e)
        {
            // Moves only the nodes the user has already checked; no check state is changed.
            SelectAllCheckedItems(false);
        }

        /// <summary>
        /// Adds to list view.
        /// </summary>
        /// <param name="Node">The tree node.</param>
        private bool AddToListView(TriStateTreeNode Node)
        {
            // A null node (for example, a child that is not a TriStateTreeNode) adds nothing and
            // returns false.
            if (Node == null)
                return false;
            bool hasNode = false;
            UserDefinedSettings selectedDemoVars = Node.Tag as UserDefinedSettings;

            if (selectedDemoVars != null)
            {
                // A node counts as a selectable leaf if HasChild is null, whatever its check
                // state, or if HasChild is "0", ItemType is "3" and the node is fully Checked. For
                // example, a Checked node with HasChild "0" and ItemType "3" is added, but the
                // same node with ItemType "2" falls through to the branch case.
                if ((selectedDemoVars.HasChild == null) || ((selectedDemoVars.HasChild == "0" && Node.CheckState == CheckState.Checked && selectedDemoVars.ItemType == "3")))
                {
                    // FullPath is the key: a path already present in the list box is not added
                    // again, so repeated Select clicks cause no duplicates.
                    string hasItem = listBoxSelectedDataLayers.Items.OfType<string>().ToList().Find(item => item == Node.FullPath);
                    if (hasItem == string.Empty || hasItem == null)
                    {
                        listBoxSelectedDataLayers.Items.Add(Node.FullPath);
                        Node.ForeColor = System.Drawing.Color.Gray;
                        Node.NodeFont = new Font(treeViewAvailableDataLayers.Font, System.Drawing.FontStyle.Strikeout);
                        //Selected node parent path is added to the node object
                        selectedDemoVars.ParentPath = Node.FullPath;
                        SelectedAssessmentAreaForPrint.Add(selectedDemoVars);
                    }
                    // True for a leaf whether it was newly added or already listed. Branch nodes
                    // return false even when their children were added, because the recursive
                    // results are not collected.
                    hasNode = true;
                }
                else if (Node.Nodes.Count > 0 && Node.CheckState != CheckState.Unchecked)
                {
                    // Only children that are not Unchecked are visited, so unticked sub-branches
                    // are skipped entirely.
                    for (int i = 0; i < Node.Nodes.Count; i++)
                    {
                        if ((Node.Nodes[i] as TriStateTreeNode).CheckState != CheckState.Unchecked)
                        {
                            AddToListView(Node.Nodes[i] as TriStateTreeNode);
                        }
                    }
                }
                // Repaints the tree so the gray, struck-through style of newly listed nodes shows
                // at once.
                treeViewAvailableDataLayers.Update();
                treeViewAvailableDataLayers.Refresh();
            }
            return hasNode;
        }

        /// <summary>
        /// Handles the SelectedIndexChanged event of the ListBoxSelectedDataLayers control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void ListBoxSelectedDataLayers_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // The remove buttons are enabled only while the list box has entries.
            if (listBoxSelectedDataLayers.Items.Count > 0)
            {
                btnRightAll.Enabled = true;
                btnRightOne.Enabled = true;
            }
            else
            {
                btnRightAll.Enabled = false;
                btnRightOne.Enabled = false;
            }
        }

        /// <summary>
        /// Handles the Click event of the btCancel control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void ButtonCancel_Click(object sender, System.EventArgs e)
        {
            try
            {
                // An exception raised here is passed to the "ExceptionPolicy" handling policy, and
                // the form closes in the finally block either way.
                DialogResult = DialogResult.Cancel;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                this.Close();
            }
        }
        /// <summary>
        /// Handles the Click event of the button next .
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void ButtonNext_Click(object sender, System.EventArgs e)
        {
            try
            {
                // Print is accepted only when the list box has at least one entry; otherwise the
                // warning is shown and the dialog stays open.
                if (listBoxSelectedDataLayers.Items.Count > 0)
                {
                    // This static flag on MapControl is cleared before returning, so the print
                    // that follows is run from this dialog's selection.
                    MapControl.IsMainPrint = false;
                    DialogType = PrintExportType.Print;
                    DialogResult = DialogResult.OK;
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show("Please select at least one Assessment Area for printing.", "Print Warning", MessageBoxButtons.OK);
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // The same count test as above decides whether to close, so an empty list leaves
                // the dialog open after the warning.
                if (listBoxSelectedDataLayers.Items.Count > 0)
                {
                    this.Close();
                }
            }
        }

        /// <summary>
        /// Handles the Click event of the button export .
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void ButtonExport_Click(object sender, System.EventArgs e)
        {
            try
            {
                if (listBoxSelectedDataLayers.Items.Count > 0)
                {
                    // Same flow as Print, but MapControl.IsMainPrint is left unchanged.
                    DialogType = PrintExportType.Export;
                    DialogResult = DialogResult.OK;
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show("Please select at least one Assessment Area for exporting.", "Export Warning", MessageBoxButtons.OK);
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                if (listBoxSelectedDataLayers.Items.Count > 0)
                {
                    this.Close();
                }
            }
        }

        /// <summary>
        /// Set to Print or Export just before DialogResult becomes OK; callers read it after the
        /// dialog closes.
        /// </summary>
        public PrintExportType DialogType { get; set; }

        private void ButtonRightAll_Click(object sender, EventArgs e)
        {
            // ClearList runs first, so the list is already empty when the button state is updated
            // on the next line and both remove buttons get disabled.
            ClearList();
            ListBoxSelectedDataLayers_SelectedIndexChanged(sender, e);
            // Unchecking each root that is Checked or Indeterminate clears the check marks of the
            // whole tree from the top.
            for (int i = 0; i < treeViewAvailableDataLayers.Nodes.Count; i++)
            {
                if ((treeViewAvailableDataLayers.Nodes[i] as TriStateTreeNode).CheckState != CheckState.Unchecked)
                {
                    treeViewAvailableDataLayers.Nodes[i].Checked = false;
                }
            }
        }

        /// <summary>
        /// Walks the tree depth first. A null isTree means start from the root nodes. Nodes with
        /// children are descended into, and only nodes without children are passed to
        /// RemoveToListView with the list entry's path.
        /// </summary>
        private void ClearListUsingNodes(string item, TriStateTreeNode isTree)
        {
            if (isTree == null)
            {
                Array.ForEach(treeViewAvailableDataLayers.Nodes.OfType<TriStateTreeNode>().ToArray(), node =>
                {
                    if (node.Nodes.Count > 0)
                    {
                        ClearListUsingNodes(item, node);
                    }
                    else
                        RemoveToListView(node, item);
                });
            }
            else
            {
                Array.ForEach(isTree.Nodes.OfType<TriStateTreeNode>().ToArray(), node =>
                {
                    if (node.Nodes.Count > 0)
                    {
                        ClearListUsingNodes(item, node);
                    }
                    else
                        RemoveToListView(node, item);
                });
            }
        }

        private void ClearList()
        {
            try
            {
                // For every listed path the whole tree is walked once, so the work grows as list
                // entries times tree nodes. The items are copied to an array before the walk.
                Array.ForEach(listBoxSelectedDataLayers.Items.OfType<string>().ToArray(), item =>
                {
                    ClearListUsingNodes(item, null);
                });
                // Both lists are emptied after the walk, so the tree nodes are reset first while
                // the paths are still known.
                SelectedAssessmentAreaForPrint.Clear();
                listBoxSelectedDataLayers.Items.Clear();
                treeViewAvailableDataLayers.Refresh();
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");

            }
        }

        /// <summary>
        /// Removes to list view.
        /// </summary>
        /// <param name="Node">The tree node.</param>
        private void RemoveToListView(TriStateTreeNode Node, string removeValue)
        {
            try
            {
                if (Node == null)
                    return;
                UserDefinedSettings selectedDemoVars = Node.Tag as UserDefinedSettings;
                if (selectedDemoVars != null)
                {
                    // The same leaf test as AddToListView, except that a HasChild "0" node counts
                    // as a leaf only when it has no child nodes, and its check state is not
                    // tested.
                    if ((selectedDemoVars.HasChild == null) || ((selectedDemoVars.HasChild == "0" && Node.Nodes.Count == 0)))
                    {

                        // This matches on FullPath, which is the key of each list entry.
                        if (Node.FullPath.Equals(removeValue))
                        {
                            // Unchecks the node, removes its settings from the print list
                            // (List.Remove takes the first matching entry), and sets the gray text
                            // back to black.
                            Node.Checked = false;
                            SelectedAssessmentAreaForPrint.Remove(selectedDemoVars);
                            if (Color.Gray == Node.ForeColor)
                            {
                                Node.ForeColor = System.Drawing.Color.Black;
                            }
                        }
                    }
                    else
                    {
                        Array.ForEach(Node.Nodes.OfType<TriStateTreeNode>().ToArray(), node =>
                        {
                            // Checked leaf children are matched by FullPath alone. All other children
                            // go back through the full check.
                            if (node.Nodes.Count == 0 && node.CheckState == CheckState.Checked)
                            {
                                if ((node.CheckState == CheckState.Checked) && node.FullPath.Equals(removeValue))
                                {
                                    node.Checked = false;
                                    SelectedAssessmentAreaForPrint.Remove(node.Tag as UserDefinedSettings);
                                    if (Color.Gray == node.ForeColor)
                                    {
                                        node.ForeColor = System.Drawing.Color.Black;
                                    }
                                }
                            }
                            else RemoveToListView(node, removeValue);
                        }
                        );
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        private void ButttonRightOne_Click(object sender, EventArgs e)
        {
            // Removes only the single list entry that is selected; with nothing selected the click
            // does nothing.
            Object seletedItem = listBoxSelectedDataLayers.SelectedItem;
            if (seletedItem != null)
            {
                // The entry is taken out of the list box before the tree is searched, because the
                // search uses only the path string.
                listBoxSelectedDataLayers.Items.Remove(seletedItem);
            }
            if (seletedItem != null)
            {
                // Every root is searched because the removed path could belong to any branch.
                Array.ForEach(treeViewAvailableDataLayers.Nodes.OfType<TriStateTreeNode>().ToArray(), node =>
                {
                    RemoveToListView(node, seletedItem.ToString());
                });
                treeViewAvailableDataLayers.Refresh();
                // Updates the remove buttons, disabling them if this was the last entry.
                ListBoxSelectedDataLayers_SelectedIndexChanged(sender, e);
            }
        }
    }
}
