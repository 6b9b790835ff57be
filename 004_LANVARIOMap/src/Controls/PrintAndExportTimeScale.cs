/*
 * Shows the map's time intervals in two tri-state trees so the user can choose which ones to print
 * or export. The left tree is built from the map control's print/export table: in multi-year mode
 * it has one root per distinct year with quarter children, and in single-year mode it has one flat
 * node per month row. The interval currently shown on the map is pre-checked. Moving an entry
 * copies cloned nodes into the right tree and greys out the source, and moving it back unchecks
 * the source. Print and Export gather the Tag objects of checked right-tree entries into
 * SelectedTimeScaleForPrintOrExport, set DialogType and close with OK.
 */
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using MapInfo.Data;
using System.Drawing.Printing;

namespace LANVARIO.Map.Controls
{
    public partial class PrintAndExportTimeScale : Form
    {
        /// <summary>
        /// Set once in the constructor from the slidebar style. Every tree-building, moving and
        /// collecting method branches on it, so the two trees always hold either year/quarter pairs
        /// or flat months, never a mix.
        /// </summary>
        private bool _isSingleYear = false;

        /// <summary>
        /// Result read by the caller after the dialog closes with OK.
        /// AddTimeScaleMapToPrintExportList appends to it, and ClearSelectedIntervals empties it.
        /// </summary>
        public List<TimeScaleSelectedMaps> SelectedTimeScaleForPrintOrExport = new List<TimeScaleSelectedMaps>();

        /// <summary>
        /// Tag of the node that matched the map's current time scale when the form opened. It stays
        /// null if SelectInterval found no match or failed.
        /// </summary>
        public TimeScaleSelectedMaps LastSelectedTimeScaleOnMap = null;

        /// <summary>
        /// The order matters: the controls must exist and _isSingleYear must be set before
        /// FillAvailableIntervals runs, because tree building branches on that flag.
        /// </summary>
        public PrintAndExportTimeScale()
        {
            InitializeComponent();
            this.ShowIcon = false;

            // Only the SingleYear slidebar style gives the flat month layout. Any other style
            // gives years with quarters.
            if (LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.SlidebarStyle == LANVARIO.Windows.MACUI.SlidebarStyle.SingleYear)
                _isSingleYear = true;

            FillAvailableIntervals();

            // Tooltips describe the four move buttons: the "Left" pair adds to the selection and
            // the "Right" pair removes from it.
            ToolTip toolMove = new ToolTip();            
            toolMove.SetToolTip(btnLeftOne, "Select Single");
            toolMove.SetToolTip(btnLeftAll, "Select All");
            toolMove.SetToolTip(btnRightAll, "Unselect All");
            toolMove.SetToolTip(btnRightOne, "Unselect Single");


        }

        #region Fill and select Intervals
        /// <summary>
        /// Fill All Available or User selected Intervals
        /// </summary>
        private void FillAvailableIntervals()
        {
            // Any failure while building or pre-selecting goes to the exception policy, so the
            // left tree may be left partly filled.
            try
            {
                List<TriStateTreeNode> intevalRootTreeNodes = GetAvailableIntervalsRootTree();

                // Clearing first keeps a repeated call from adding the roots twice.
                treeViewAvailableIntervals.Nodes.Clear();
                Array.ForEach((intevalRootTreeNodes.ToArray <TriStateTreeNode>()), node =>
                {
                    treeViewAvailableIntervals.Nodes.Add(node);
                });

                // SelectInterval checks the node for the interval on the map. Passing false then
                // moves only nodes that are already checked, which at this point is just that one,
                // into the right tree.
                SelectInterval(this.treeViewAvailableIntervals);
                SelectAllCheckedItems(false);
            }
            catch (System.Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Create root levle tri state tree nodes
        /// </summary>
        /// <returns></returns>
        private List<TriStateTreeNode> GetAvailableIntervalsRootTree()
        {
            // Returns this list empty when the map has no print/export table or when an exception
            // is handled below.
            List<TriStateTreeNode> rootTreeNodes = new List<TriStateTreeNode>();
            try
            {
                if (LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.TimeScaleDataForPrintExport != null)
                {
                    if (!_isSingleYear)
                    {
                        //create root node for years
                        DataView dv = new DataView(LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.TimeScaleDataForPrintExport);
                        // ToTable with distinct=true reduces the table to one row per ActionYear.
                        // For example, rows for 2014 Q1, 2014 Q2 and 2015 Q1 give two year roots.
                        DataTable dtDistinctYears = dv.ToTable(true, "ActionYear");

                        TriStateTreeNode triTreeNode = null;
                        foreach (DataRow row in dtDistinctYears.Rows)
                        {
                            triTreeNode = null;
                            // Text, Name and tooltip are all the year string. Name matters because
                            // TreeNodeCollection.Find, used later to locate year nodes in the
                            // right tree, searches by Name.
                            triTreeNode = new TriStateTreeNode(row[0].ToString());
                            triTreeNode.Text = row[0].ToString();
                            triTreeNode.Name = row[0].ToString();
                            triTreeNode.ToolTipText = row[0].ToString();
                            //populated with default values for the future use
                            triTreeNode.Tag = LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.pmmTimeScaleMaps.TagValueForSelectedTimeScaleMap(0, string.Empty, 0, string.Empty, 0, _isSingleYear);
                            // Marking the year as a container makes AddToSelectedIntervalList
                            // recurse into its quarters rather than copy the year itself.
                            triTreeNode.IsContainer = true;
                            //get child nodes for a year
                            DataRow[] childNodeData = LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.TimeScaleDataForPrintExport.Select("ActionYear=" + Convert.ToInt16(row[0]));

                            // The child rows come from filtering the full table by the numeric
                            // year, for example "ActionYear=2015". So each year root gets every
                            // quarter row of that year, in table order.
                            if (childNodeData != null && childNodeData.Length > 0)
                            {
                                foreach (DataRow child in childNodeData)
                                {
                                    // Quarters are named by ActionQuarter, so the same quarter
                                    // name can appear under several years. FindNode and the
                                    // removal code therefore also compare the parent's text.
                                    TriStateTreeNode childTreeNode = new TriStateTreeNode(child["ActionQuarter"].ToString());
                                    childTreeNode.IsContainer = false;
                                    childTreeNode.Text = child["ActionQuarter"].ToString();
                                    childTreeNode.Name = child["ActionQuarter"].ToString();
                                    childTreeNode.ToolTipText = child["ActionQuarter"].ToString();
                                    // The quarter's Tag carries its quarter number, quarter name
                                    // and year. This object is what ends up in
                                    // SelectedTimeScaleForPrintOrExport.
                                    childTreeNode.Tag = LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.pmmTimeScaleMaps.TagValueForSelectedTimeScaleMap(0, string.Empty, Convert.ToInt16(child["ActionQuarterNum"]), child["ActionQuarter"].ToString(), Convert.ToInt16(child["ActionYear"]), _isSingleYear);
                                    triTreeNode.Nodes.Add(childTreeNode);
                                }
                            }

                            rootTreeNodes.Add(triTreeNode);
                        }
                    }
                    else
                    {
                        //create root node for single years
                        TriStateTreeNode triTreeNode = null;
                        // Single-year mode does no grouping: each table row becomes its own root,
                        // so duplicate month rows would give duplicate roots.
                        foreach (DataRow row in LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.TimeScaleDataForPrintExport.Rows)
                        {
                            triTreeNode = null;
                            triTreeNode = new TriStateTreeNode(row["ActionMonthName"].ToString());
                            triTreeNode.Text = row["ActionMonthName"].ToString();
                            triTreeNode.Name = row["ActionMonthName"].ToString();
                            triTreeNode.ToolTipText = row["ActionMonthName"].ToString();
                            // Month number, month name and year go into the Tag. GetTreeNodeByTag
                            // later matches on the name and year.
                            triTreeNode.Tag = LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.pmmTimeScaleMaps.TagValueForSelectedTimeScaleMap(Convert.ToInt16(row["ActionMonth"]), row["ActionMonthName"].ToString(), 0, string.Empty, Convert.ToInt16(row["ActionYear"]), _isSingleYear);
                            // Month roots are leaves, so AddToSelectedIntervalList copies them
                            // directly.
                            triTreeNode.IsContainer = false;
                            rootTreeNodes.Add(triTreeNode);
                        }
                    }
                }

            }
            catch (System.Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            return rootTreeNodes;
        }

        /// <summary>
        /// On Cancel Form
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ButtonCancel_Click(object sender, EventArgs e)
        {
            try
            {
                // Assigning DialogResult on a modal form already ends the dialog. Close in the
                // finally block also covers the case where that assignment throws.
                DialogResult = System.Windows.Forms.DialogResult.Cancel;
            }
            catch (System.Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                Close();
            }
        }

        /// <summary>
        /// Select or Mark unmark all available Tree nodes check boxes
        /// </summary>
        /// <param name="selectAll"></param>
        public void SelectAllCheckedItems(bool selectAll)
        {
            // Walks only the root nodes. Quarters are reached through AddToSelectedIntervalList,
            // which recurses into any root that is not fully unchecked.
            for (int i = 0; i < this.treeViewAvailableIntervals.Nodes.Count; i++)
            {
                if (selectAll)
                {
                    // With selectAll true, every root is checked first, so the test below sends
                    // every interval across. With false, only what the user or SelectInterval
                    // already checked is moved.
                    treeViewAvailableIntervals.Nodes[i].Checked = selectAll;
                    // The assignment is repeated through a TriStateTreeNode reference for year
                    // roots. The two assignments differ only if that type redeclares Checked.
                    if (!_isSingleYear)
                    {
                        (treeViewAvailableIntervals.Nodes[i] as TriStateTreeNode).Checked = selectAll;
                    }
                }

                // Both Checked and Indeterminate roots pass, so a year with just some quarters
                // ticked still has those quarters moved.
                if ((treeViewAvailableIntervals.Nodes[i] as TriStateTreeNode).CheckState != System.Windows.Forms.CheckState.Unchecked)
                {
                    AddToSelectedIntervalList(treeViewAvailableIntervals.Nodes[i] as TriStateTreeNode);
                }

                if (!_isSingleYear)
                {
                    // TreeView.Sort with no custom sorter orders the right tree's roots by text.
                    // It runs after each root, so years stay in ascending string order.
                    this.treeViewSelectedIntervals.Sort();
                }
            }

            // Sets the unselect buttons' Enabled state from whether the right tree now has any
            // roots.
            EnableDisableControls();
        }
        /// <summary>
        /// Reports whether the given left-tree node already has a copy in the right tree.
        /// AddToSelectedIntervalList uses it to avoid duplicates.
        /// </summary>
        private bool FindNode(
            TriStateTreeNode Node)
        {
            TreeNode[] triChildNode = null;
            bool nodeExist = false;

            //Find node exits or not
            Array.ForEach((this.treeViewSelectedIntervals.Nodes.OfType<TriStateTreeNode>().ToArray()), node =>
             {
                 // In single-year mode the right tree holds only month roots, so matching root
                 // text is enough. The return only ends this lambda call, but nodeExist stays true
                 // for the rest of the scan.
                 if (_isSingleYear && Node.Text == node.Text)
                 {
                     nodeExist = true;
                     return;
                 }

                 // For single-year roots with no children, Find returns an empty array, so the
                 // parent check below is never reached with a null Parent.
                 triChildNode = node.Nodes.Find(Node.Text, true);
                 if (!nodeExist)
                 {
                     if (triChildNode != null && triChildNode.Length > 0)
                     {
                         // A quarter found by name only counts if it sits directly under this
                         // right-tree root and that root has the same text as the node's own year.
                         // For example, Q1 under 2014 does not match Q1 of 2015.
                         if (triChildNode[0].Parent == node && Node.Parent.Text == triChildNode[0].Parent.Text)
                         {
                             nodeExist = true;
                         }
                     }
                 }
             });

            return nodeExist;

        }
        /// <summary>
        /// Add Selected interval to Selected Maps for Export
        /// </summary>
        /// <param name="timeScaleNode"></param>
        /// <returns></returns>
        private bool AddToSelectedIntervalList(TriStateTreeNode timeScaleNode)
        {
            // A null node (for example, a failed cast from a plain TreeNode) is reported as not
            // added.
            if (timeScaleNode == null)
                return false;

            bool status = false;
            // Only fully checked leaves are copied. Containers fall through to the recursive
            // branch, so the method returns true only for a checked leaf.
            if (timeScaleNode.IsContainer == false && timeScaleNode.CheckState == System.Windows.Forms.CheckState.Checked)
            {
                // An already-present leaf is skipped but still returns true. The caller cannot
                // tell a new copy from an existing one.
                if (!FindNode(timeScaleNode))
                {
                    TreeNode[] resultantChldNodes = null;
                    TriStateTreeNode TriTreeParentNode = null;

                    if (timeScaleNode.Parent != null)
                    {
                        // Looks up the quarter's year in the right tree by Name. This works
                        // because year nodes are named after their text when built.
                        resultantChldNodes = treeViewSelectedIntervals.Nodes.Find(timeScaleNode.Parent.Text, true);
                        if (resultantChldNodes == null || resultantChldNodes.Length == 0)
                        {
                            // The year is not there yet. Clone copies a node's whole subtree, so
                            // the clone's children are cleared and only this quarter's clone is
                            // added back, checked.
                            TriTreeParentNode = timeScaleNode.Parent.Clone() as TriStateTreeNode;
                            TriTreeParentNode.Nodes.Clear();
                            TriTreeParentNode.IsContainer = true;
                            TriStateTreeNode timeScaleNodeLocal = timeScaleNode.Clone() as TriStateTreeNode;
                            timeScaleNodeLocal.Checked = true;
                            TriTreeParentNode.Nodes.Add(timeScaleNodeLocal);
                            TriTreeParentNode.Checked = true;
                            treeViewSelectedIntervals.Nodes.Add(TriTreeParentNode);
                        }
                        else
                        {
                            // The year already exists: a cloned quarter is added under it. The
                            // year node is then removed and reinserted at the same index, and the
                            // new quarter is found by text and checked.
                            timeScaleNode.IsContainer = false;
                            int index = treeViewSelectedIntervals.Nodes.IndexOf(resultantChldNodes[0]);
                            if (index >= 0)
                            {
                                TriStateTreeNode newChildNode = timeScaleNode.Clone() as TriStateTreeNode;
                                treeViewSelectedIntervals.Nodes[index].Nodes.Add(newChildNode);
                                //code to sort
                                TriStateTreeNode TriTreeParentNodeQuarters = treeViewSelectedIntervals.Nodes[index] as TriStateTreeNode;
                                treeViewSelectedIntervals.Nodes[index].Remove();
                                treeViewSelectedIntervals.Nodes.Insert(index, TriTreeParentNodeQuarters);
                                treeViewSelectedIntervals.Update();
                                treeViewSelectedIntervals.Refresh();
                                foreach (TriStateTreeNode treeNode in (treeViewSelectedIntervals.Nodes[index] as TriStateTreeNode).Nodes)
                                {
                                    if (treeNode.Text == newChildNode.Text)
                                    {
                                        treeNode.Checked = true;
                                    }
                                }

                            }
                        }

                    }
                    else
                    {
                        // A leaf with no parent is a single-year month root, so it is cloned
                        // straight into the right tree as a checked leaf.
                        TriTreeParentNode = timeScaleNode.Clone() as TriStateTreeNode;
                        TriTreeParentNode.IsContainer = false;
                        TriTreeParentNode.Checked = true;
                        treeViewSelectedIntervals.Nodes.Add(TriTreeParentNode);
                    }

                    //make status to disable
                    timeScaleNode.ForeColor = Color.Gray;
                    timeScaleNode.NodeFont = new Font(treeViewAvailableIntervals.Font, FontStyle.Strikeout);
                }
                status = true;
            }
            else if (timeScaleNode.Nodes.Count > 0)
            {
                // Recurses into every child that is checked or indeterminate. The children's
                // return values are ignored, so status stays false for containers.
                if (timeScaleNode.CheckState != System.Windows.Forms.CheckState.Unchecked)
                {
                    for (int i = 0; i < timeScaleNode.Nodes.Count; i++)
                    {
                        if ((timeScaleNode.Nodes[i] as TriStateTreeNode).CheckState != System.Windows.Forms.CheckState.Unchecked)
                        {
                            AddToSelectedIntervalList(timeScaleNode.Nodes[i] as TriStateTreeNode);
                        }
                    }
                }
            }

            //Refresh available tri tree node check boxes
            treeViewAvailableIntervals.Update();
            // Repaints the left tree so the grey and strikeout styling appears at once.
            treeViewAvailableIntervals.Refresh();

            return status;
        }

        /// <summary>
        /// Enable Disable Middle Colum Controls 
        /// </summary>
        private void EnableDisableControls()
        {
            // Only the unselect buttons depend on the right tree's contents. The select buttons
            // are never disabled here.
            if (treeViewSelectedIntervals.Nodes.Count > 0)
            {
                this.btnRightAll.Enabled = true;
                this.btnRightOne.Enabled = true;
            }
            else
            {
                this.btnRightAll.Enabled = false;
                this.btnRightOne.Enabled = false;
            }
        }

        public void SelectInterval(TriStateTreeView tree)
        {
            try
            {
                // Logs the declaring type and method name through the logging block before
                // matching.
                Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType,
                          System.Reflection.MethodBase.GetCurrentMethod()));

                // Reads the slidebar style again, here into a local, rather than using
                // _isSingleYear.
                bool isSingleYear = false;
                if (LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.SlidebarStyle == LANVARIO.Windows.MACUI.SlidebarStyle.SingleYear)
                {
                    isSingleYear = true;
                }
                // Searches the given tree for the node whose Tag matches the time scale currently
                // selected on the map control.
                TriStateTreeNode selectedTimeScaleMapNode = GetTreeNodeByTag(tree.Nodes.OfType<TriStateTreeNode>().ToArray()
                   , LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.selectedTimeScale, isSingleYear);

                if (selectedTimeScaleMapNode != null)
                {
                    // Checking the node here is what lets the following
                    // SelectAllCheckedItems(false) call carry it into the right tree.
                    LastSelectedTimeScaleOnMap = selectedTimeScaleMapNode.Tag as TimeScaleSelectedMaps;
                    selectedTimeScaleMapNode.Checked = true;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Recursively Search a node 
        /// </summary>
        /// <param name="treeNodes"></param>
        /// <param name="tagValue"></param>
        /// <returns></returns>
        public TriStateTreeNode GetTreeNodeByTag(TriStateTreeNode[] treeNodes, TimeScaleSelectedMaps tagValue, bool isSingleYear)
        {
            // Depth-first search: each node's children are searched before the node itself, and
            // the first match ends every level through the break statements.
            TriStateTreeNode foundnode = null;
            
            try
            {
                foreach (TriStateTreeNode t in treeNodes)
                {
                    
                    if (t.Nodes.Count > 0)
                    {
                        // A match found deeper in the tree stops the loop at this level too, so
                        // the result travels back up unchanged.
                        foundnode = GetTreeNodeByTag(t.Nodes.OfType<TriStateTreeNode>().ToArray(), tagValue, isSingleYear);
                        if (foundnode != null)
                        {
                            break;
                        }
                    }

                    // Single-year nodes match on month name plus year. Other nodes match on
                    // quarter name plus year. For example, with the map on Q2 2015, 2014's Q2
                    // fails on the year, and the search goes on to 2015's Q2.
                    if (isSingleYear)
                        {
                            // A node without a TimeScaleSelectedMaps Tag, or a null tagValue,
                            // throws here. That exception goes to the policy below, and foundnode
                            // is returned as it stood.
                            if ((t.Tag as TimeScaleSelectedMaps).MonthName == tagValue.MonthName)
                            { 
                            if ((t.Tag as TimeScaleSelectedMaps).Year == tagValue.Year)
                            {
                                foundnode = t;
                                break;
                            }
                            }
                        }
                    else
                    {
                        if ((t.Tag as TimeScaleSelectedMaps).QuarterName == tagValue.QuarterName)
                        { 
                        if ((t.Tag as TimeScaleSelectedMaps).Year == tagValue.Year)
                        {
                            foundnode = t;
                            break;
                        }
                        }
                    }
                    
                    
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return foundnode;
        }
        #endregion
        #region Button Click Events

        /// <summary>
        /// Select all tree nodes
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ButtonLeftAll_Click(object sender, EventArgs e)
        {
            // Checks every left-tree root and moves all intervals across.
            SelectAllCheckedItems(true);
        }

        /// <summary>
        /// Select none
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ButtonLeftOne_Click(object sender, EventArgs e)
        {
            // Moves only the intervals already checked in the left tree.
            SelectAllCheckedItems(false);
        }

        /// <summary>
        /// Clear All Selected Nodes
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ButtonRightAll_Click(object sender, EventArgs e)
        {
            // ClearSelectedIntervals unchecks left-tree leaves and empties both the right tree and
            // the result list. The unselect buttons are then disabled.
            ClearSelectedIntervals();
            EnableDisableControls();

            // UncheckIntervals skips containers, so year roots that are still checked or
            // indeterminate are cleared here instead.
            for (int i = 0; i < this.treeViewAvailableIntervals.Nodes.Count; i++)
            {
                if ((treeViewAvailableIntervals.Nodes[i] as TriStateTreeNode).CheckState != System.Windows.Forms.CheckState.Unchecked)
                {
                    treeViewAvailableIntervals.Nodes[i].Checked = false;
                }
            }
        }

        /// <summary>
        /// Clear Selected nodes  / Deselect Nodes
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ButtonRightOne_Click(object sender, EventArgs e)
        {
            //DeSelect Nodes
            ClearAvailableIntervals();
        }

        /// <summary>
        /// Clear selected interval nodes
        /// </summary>
        private void ClearSelectedIntervals()
        {
            // Used only by the "Unselect All" button, and the right tree is emptied completely.
            try
            {
                // The null argument starts the recursive uncheck from the left tree's roots. It
                // runs before the right tree is cleared.
                ClearSelectedIntervalsUsingNodes(null);
                treeViewSelectedIntervals.Nodes.Clear();
                // Also drops results gathered by an earlier Print or Export attempt.
                SelectedTimeScaleForPrintOrExport.Clear();

                //Refresh available tri tree node check boxes
                treeViewAvailableIntervals.Refresh();
            }
            catch (System.Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Recursively Clear tri state tree Nodes
        /// </summary>
        /// <param name="isTree"></param>
        private void ClearSelectedIntervalsUsingNodes(TriStateTreeNode isTree)
        {

            // A null argument means "start at the left tree's roots". Otherwise the given node's
            // children are walked. Both branches uncheck leaves and recurse into nodes that have
            // children.
            if (isTree == null)
            {
                Array.ForEach((treeViewAvailableIntervals.Nodes.OfType<TriStateTreeNode>().ToArray()), node =>
                {
                    if (node.Nodes.Count > 0)
                    {
                        ClearSelectedIntervalsUsingNodes(node);
                    }
                    else
                    {
                        UncheckIntervals(node);
                    }
                });
            }
            else
            {
                // Iterating a snapshot array keeps the walk stable even if unchecking changes the
                // live collection.
                Array.ForEach((isTree.Nodes.OfType<TriStateTreeNode>().ToArray()), node =>
                {
                    if (node.Nodes.Count > 0)
                    {
                        ClearSelectedIntervalsUsingNodes(node);
                    }
                    else
                    {
                        UncheckIntervals(node);
                    }
                });
            }
        }


        /// <summary>
        /// Recursively clear Selected intervals
        /// </summary>
        /// <param name="Node"></param>
        private void UncheckIntervals(TriStateTreeNode Node)
        {
            try
            {
                // A null node, for example from a failed cast, is ignored.
                if (Node == null)
                {
                    return;
                }

                // Only leaves (quarters, or single-year months) are unchecked. Year containers are
                // left for the caller to handle.
                if (Node.IsContainer == false)
                {
                    Node.Checked = false;

                    // Only nodes greyed by AddToSelectedIntervalList get their colour reset to
                    // black.
                    if (Color.Gray == Node.ForeColor)
                    {
                        Node.ForeColor = Color.Black;
                    }
                }
            }
            catch (System.Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        

        /// <summary>
        /// Clear Available intervals
        /// </summary>
        private void ClearAvailableIntervals()
        {
            // Moves every checked right-tree entry back. The matching left-tree nodes are
            // unchecked and the entry is removed from the right tree.
            try
            {
                bool isAllCheckedNodesRemoved = false;
                TimeScaleSelectedMaps timeData = null;
                // The loop runs over a snapshot array, so right-tree roots and quarters can be
                // removed from the live collections inside it.
                Array.ForEach((treeViewSelectedIntervals.Nodes.OfType<TriStateTreeNode>().ToArray()), timeScaleNode =>
                {

                    if (!_isSingleYear)
                    {
                        Array.ForEach((timeScaleNode.Nodes.OfType<TriStateTreeNode>().ToArray()), quarterNode =>
                        {

                            if (quarterNode.Checked)
                            {
                                timeData = new TimeScaleSelectedMaps();
                                // The left-tree quarter is found by its own text together with its
                                // year's text, so equal quarter names in different years are not
                                // confused.
                                ClearAvailableIntervalsUsingNodes(quarterNode.Text, timeScaleNode.Text, false);
                                timeScaleNode.Nodes.Remove(quarterNode);
                                isAllCheckedNodesRemoved = true;
                            }
                        });

                        // Once a quarter has been removed, a year that still has quarters is set
                        // to Unchecked.
                        if (isAllCheckedNodesRemoved && timeScaleNode.Nodes.Count > 0)
                        {
                            timeScaleNode.SetCheckedState(CheckState.Unchecked);
                        }

                        // A year left with no quarters is removed from the right tree altogether.
                        if (timeScaleNode.Nodes.Count == 0)
                        {
                            treeViewSelectedIntervals.Nodes.Remove(timeScaleNode);
                        }
                    }
                    else
                    {
                        if (timeScaleNode.Checked)
                        {
                            timeData = new TimeScaleSelectedMaps();
                            // In single-year mode the month text alone identifies the left-tree
                            // root, so the parent text is passed as empty.
                            ClearAvailableIntervalsUsingNodes(timeScaleNode.Text, string.Empty, true);
                            treeViewSelectedIntervals.Nodes.Remove(timeScaleNode);
                        }
                    }

                });

                // Both trees are repainted after the loop so the colour and check changes show
                // together.
                treeViewAvailableIntervals.Refresh();
                treeViewSelectedIntervals.Update();
                treeViewSelectedIntervals.Refresh();
            }
            catch (System.Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Recursively Clear Nodes from Available Intervals
        /// </summary>
        /// <param name="childNode"></param>
        /// <param name="parentNode"></param>
        /// <param name="isSingleYear"></param>
        private void ClearAvailableIntervalsUsingNodes(string childNode, string parentNode, bool isSingleYear)
        {
            // Matches left-tree nodes by text only, not by Tag. Only nodes that match are
            // unchecked.
            Array.ForEach((treeViewAvailableIntervals.Nodes.OfType<TriStateTreeNode>().ToArray()), timeScaleNode =>
            {
                // In multi-year mode a quarter is unchecked only when both its text and its year's
                // text match the given pair.
                if (!isSingleYear)
                {
                    Array.ForEach((timeScaleNode.Nodes.OfType<TriStateTreeNode>().ToArray()), quarterNode =>
                    {
                        if (quarterNode.Text.Equals(childNode) && timeScaleNode.Text.Equals(parentNode))
                        {
                            UncheckIntervals(quarterNode);
                        }

                    });

                    if (timeScaleNode.Nodes.Count == 0)
                    {
                        UncheckIntervals(timeScaleNode);
                    }
                }

                // This test runs in both modes. In single-year mode it is the branch that finds
                // the month root.
                if (timeScaleNode.Text.Equals(childNode))
                {
                    UncheckIntervals(timeScaleNode);
                }
            });
        }

        /// <summary>
        /// Export Time Scale Maps
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ButtonExport_Click(object sender, EventArgs e)
        {
            try
            {
                // An empty right tree shows the warning without building the result list.
                if (treeViewSelectedIntervals.Nodes.Count > 0)
                {
                    // Fails, with the same warning, when no right-tree leaf is checked, for
                    // example when every moved quarter was unchecked by hand.
                    if (!AddTimeScaleMapToPrintExportList())
                    {
                        MessageBox.Show("Please select at least one time interval for exporting.", "Export Warning", MessageBoxButtons.OK);
                        return;
                    }

                    // The caller reads DialogType and SelectedTimeScaleForPrintOrExport once
                    // ShowDialog returns OK.
                    DialogType = PrintExportTimeScaleType.Export;
                    DialogResult = System.Windows.Forms.DialogResult.OK;
                    Close();
                }
                else
                {
                    MessageBox.Show("Please select at least one time interval for exporting.", "Export Warning", MessageBoxButtons.OK);
                }

            }
            catch (System.Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                // On any exception the form closes without setting DialogResult to OK.
                Close();
            }
        }

        /// <summary>
        /// Mirrors the Export handler, but it also sets MapControl.IsMainPrint to false and reports
        /// Print as the DialogType.
        /// </summary>
        private void ButtonPrint_Click(object sender, EventArgs e)
        {
            try
            {
                if (treeViewSelectedIntervals.Nodes.Count > 0)
                {
                    if (!AddTimeScaleMapToPrintExportList())
                    {
                        MessageBox.Show("Please select at least one time interval for printing.", "Print Warning", MessageBoxButtons.OK);
                        return;
                    }
                    // Sets MapControl's IsMainPrint flag to false before the dialog closes with
                    // OK.
                    MapControl.IsMainPrint = false;
                    DialogType = PrintExportTimeScaleType.Print;
                    DialogResult = System.Windows.Forms.DialogResult.OK;
                    Close();
                }
                else
                {
                    MessageBox.Show("Please select at least one time interval for printing.", "Print Warning", MessageBoxButtons.OK);
                }
            }
            catch (System.Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                Close();
            }
        }

        /// <summary>
        /// Add All Time Scale Maps to a generic list
        /// </summary>
        /// <returns></returns>
        private bool AddTimeScaleMapToPrintExportList()
        {
            // Appends the Tag of each checked right-tree leaf. For example, 2015 with Q1 and Q3
            // checked adds two entries and returns true.
            bool isChecked = false;
            try
            {
                TimeScaleSelectedMaps timeScaleMap = null;
                Array.ForEach((treeViewSelectedIntervals.Nodes.OfType<TriStateTreeNode>().ToArray()), timeScaleNode =>
                {
                    // In multi-year mode only the quarters are collected. The year nodes' own
                    // tags, built with zero values, are never added.
                    if (!_isSingleYear)
                    {
                        Array.ForEach((timeScaleNode.Nodes.OfType<TriStateTreeNode>().ToArray()), quarterNode =>
                        {
                            if (quarterNode.Checked)
                            {
                                timeScaleMap = quarterNode.Tag as TimeScaleSelectedMaps;
                                if (timeScaleMap != null)
                                {
                                    // Nodes whose Tag is not a TimeScaleSelectedMaps are skipped
                                    // and do not count toward the true result.
                                    SelectedTimeScaleForPrintOrExport.Add(timeScaleMap);
                                    isChecked = true;
                                }
                            }
                        });
                    }
                    else
                    {
                        if (timeScaleNode.Checked)
                        {
                            timeScaleMap = timeScaleNode.Tag as TimeScaleSelectedMaps;
                            if (timeScaleMap != null)
                            {
                                SelectedTimeScaleForPrintOrExport.Add(timeScaleMap);
                                isChecked = true;
                            }
                        }
                    }
                });
            }
            catch (System.Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                // On failure the form is closed, and whatever was collected before the exception
                // still decides the return value.
                Close();
            }
            return isChecked;
        }
        /// <summary>
        /// Set only by the Print and Export handlers just before they close with OK. Otherwise it
        /// keeps the enum's default value.
        /// </summary>
        public PrintExportTimeScaleType DialogType { get; set; }
        #endregion
    }

  
}
