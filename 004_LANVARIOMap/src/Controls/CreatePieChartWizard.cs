/*
 * Runs a modal dialog where the user picks up to six data layers for a pie chart, either from a
 * database-backed tree of variables or from a "Current File" tree of loan filters. Choosing a
 * dataset in the combo loads the root nodes. Clicking or checking a container replaces its
 * "Loading...." placeholder with children from SQLDBManager or with preset and saved filters.
 * Moving checked nodes into the list box writes them into
 * ThemeManager.Instance.PieColumnsInformation and greys the tree node, so the list, that
 * dictionary and node colours must stay in step. ShowPieChatDialog snapshots the list so that
 * Cancel can undo additions.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Events;
using LANVARIO.Map.Manager;
using LANVARIO.Map.View;
using WKFS.Wiz.Context;

#endregion

namespace LANVARIO.Map.Controls
{
    public partial class CreatePieChartWizard : Form
    {
        /// <summary>
        /// Top-level dataset rows shown in the combo, plus the appended "Current File" entry.
        /// cmbDataset_SelectedIndexChanged looks the selected name up here, so this must be filled
        /// before the combo selection changes.
        /// </summary>
        private List<DemogVars> demogTable;
        /// <summary>
        /// Row of the most recently added layer. Its ParentID is compared with each new selection,
        /// and a different ParentID clears the list, which keeps every layer of one chart within a
        /// single subcategory.
        /// </summary>
        private DemogVars lastSelectedDemoVars;
        private DemogVars currentSelectedDemoVars;

       
        /// <summary>
        /// Set to true once AddNew_CurrentFileNode inserts a new custom current-file node into the
        /// tree. It is public so the caller can read it after the dialog closes.
        /// </summary>
        public bool nodeAdded;
        /// <summary>
        /// Static, so the chosen dataset name outlives a single dialog instance.
        /// UpdateSelectedDataLayers records it and Setup tries to reselect it.
        /// </summary>
        private static string lastselectedDataSet = null;
        /// <summary>
        /// Counts the checked children under the node being processed. Grey ones are already in the
        /// list; the others are new picks. AddToListView resets and refills these counts on each
        /// call, then reads them again when it handles a selection over the limit.
        /// </summary>
        private int GrayNodeCount;        
        private int BlackNodeCount;
        /// <summary>
        /// Gate for ClearList, which does nothing while this is false. Setup sets it from its
        /// argument, and any dataset change sets it to true.
        /// </summary>
        private bool CList;
        private TriStateTreeNode CheckFilter = new TriStateTreeNode();
        /// <summary>
        /// Holds TreeNodeToDelete, the node last right-clicked in the tree. The Modify and Delete
        /// menu items act on it, and AddNew_CurrentFileNode uses it to choose between editing and
        /// creating.
        /// </summary>
        public MapConfigurationManager mapConfigMgr = new MapConfigurationManager();
        /// <summary>
        /// Snapshot of the list box entries, taken by CloneTree when the dialog is shown.
        /// CleanHistory and CleanAddHistory treat any name missing from it as added during this
        /// session.
        /// </summary>
        private List<string> CloneTreeValues = new List<string>();
        public CreatePieChartWizard()
        {
            InitializeComponent();
            ShowIcon = false;
            // Tooltips for the move buttons. The ">" button that stays visible is btnLeftAll;
            // btnLeftOne is hidden by the designer.
            var dialog = new ToolTip();
            dialog.SetToolTip(btnLeftAll, "Select Single");
            dialog.SetToolTip(btnRightAll, "Unselect All");
            dialog.SetToolTip(btnRightOne, "Unselect Single");
            lastSelectedDemoVars = new DemogVars();
            currentSelectedDemoVars = new DemogVars();

            // Every node click first clears the right-click target. A following left click on "Add
            // New" therefore reaches AddNew_CurrentFileNode in create mode rather than edit mode.
            treeViewAvailableDataLayers.NodeMouseClick += (sender, e) =>
            {
                mapConfigMgr.CurrentSelectedLoanFilterEvent = null;
                mapConfigMgr.TreeNodeToDelete = null;
                if (e.Button == MouseButtons.Right)
                {
                    // A right click only records the node. The context menu attached to custom
                    // nodes then reads it for Modify or Delete.
                    mapConfigMgr.TreeNodeToDelete = e.Node as TriStateTreeNode;
                    
                }
                else
                {
                    var demoVars = e.Node.Tag as DemogVars;

                    // The LOAN container is filled with the preset and saved current-file filters
                    // rather than with database rows.
                    if (e.Node.Text.ToUpper() == "LOAN")
                    {
                        // An unloaded container holds only the "Loading...." placeholder. More
                        // than one child means it was filled before, so it is left as it is and
                        // existing checks survive.
                        if (e.Node.Nodes.Count > 1) return; // If nodes.count:1, it has loaded from the DB
                        var currentParentID = "LOAN";

                        FillTreePieChartForCurrentFile(e.Node as TriStateTreeNode, currentParentID);
                        CustomLabelHelper.Instance.currentFileMapData.Hide();
                    }
                    else if (demoVars != null && demoVars.HasChild != "0")
                    {
                        if (e.Node.Nodes.Count > 1) return;
                        // Builds the backslash path used as the parent id of the database query.
                        // For example, a node with VarName "Income" and ParentID "Census" gives
                        // "Census\Income"; a root with an empty ParentID gives just "Income".
                        var currentParentID = demoVars.ParentID == "" ? demoVars.VarName : demoVars.ParentID + "\\" + demoVars.VarName;
                        FillTreePieChartMapData(e.Node as TriStateTreeNode, currentParentID);
                        CustomLabelHelper.Instance.currentFileMapData.Hide();
                    }
                    else if (e.Node.Text == "Add New")
                    {
                        var sndr = sender as TriStateTreeView;
                        if (sndr != null)
                        {
                            var evnt = new ShowCurrentFileFilterDialogEventArgs();
                            // The map control shows the current-file filter dialog and fills evnt
                            // with the name, filters and column value. IsOK reports whether the
                            // user confirmed.
                            ThemeManager.Instance.MapControl.OnShowCurrentFileFilterDialogHandler(evnt);
                            var isOk = evnt.IsOK;
                            if (isOk)
                            {
                                // The name is checked against the saved current-file nodes in
                                // MapState. On a clash the user is told and nothing is added.
                                if (ThemeManager.Instance.MapControl.CurrentFileNameExist(string.Empty, evnt.CurrentFileName, MapState.treeNodeListForCurrentFileDataSet, 0))
                                {
                                    MessageBox.Show("Current File name already exists. Please enter a unique file name.");
                                    return;
                                }
                                AddNew_CurrentFileNode(evnt);
                            }
                        }
                    }
                    else CustomLabelHelper.Instance.currentFileMapData.Hide();
                }
            };

            // Blocks checking a grey node, which is already in the list. It also blocks checking a
            // parent while any of its checked children is grey, so an already added child is not
            // picked up again through its parent.
            treeViewAvailableDataLayers.BeforeCheck += (sender, e) =>
                                                           {

                                                               if (Color.Gray == e.Node.ForeColor)
                                                               {
                                                                   e.Cancel = true;
                                                               }
                                                               if (e.Node.Nodes.Count > 0)
                                                               {
                                                                   foreach (TriStateTreeNode node in e.Node.Nodes)
                                                                   {
                                                                       if (node.CheckState == CheckState.Checked)
                                                                       {
                                                                           if (node.ForeColor == Color.Gray)
                                                                           {
                                                                               MessageBox.Show("The parent node will not be selected if any of its child node(s) are already added in Selected Data Layers list.");
                                                                               e.Cancel = true;
                                                                               break;
                                                                           }
                                                                       }
                                                                   }
                                                                   
                                                               }

                                                           };

            // Cancel handling, which undoes this session's additions, runs on FormClosing.
            FormClosing += CreatePieChartWizard_FormClosing;
        }

        /// <summary>
        /// Prepares the dialog before it is shown. clarList decides whether the current selection
        /// is wiped now and whether later ClearList calls take effect. The tree, combo and button
        /// states are rebuilt, and a previous pie configuration is reapplied.
        /// </summary>
        public void Setup(bool clarList)
        {
            CList = clarList;
            if (clarList)
            {
                ClearList();
            }

            if (lastselectedDataSet != null)
            {
                // Tries to reselect the dataset remembered from a previous instance before the
                // combo is refilled.
                cmbDataset.SelectedItem = lastselectedDataSet;
            }

            // Reloads the combo. Its index-0 selection triggers cmbDataset_SelectedIndexChanged,
            // which rebuilds the tree. RestorePieChartWizard then reapplies any saved pie columns.
            FillComboPieChartMapData(string.Empty);

             // disable the all right button when initialy dialog loads
            btnRightAll.Enabled = false;

            // disable the right button when initialy dialog loads
            btnRightOne.Enabled = false;
        
            // Collapses the whole tree before any node expands, so only one branch is open at a
            // time.
            treeViewAvailableDataLayers.BeforeExpand += (sender, e) =>
                                                            {
                                                                treeViewAvailableDataLayers.CollapseAll();
                                                            };
            // The popup's Apply button creates a current-file filter node from the loan variables
            // ticked in the popup.
            currentFilePieChartTreeViewPopup.ApplyButtonClicked += TreeControl_ApplyButtonClicked;
            // Children also load on check, not only on click. A container checked without being
            // clicked first then has real children for AddToListView to walk, instead of the
            // placeholder.
            treeViewAvailableDataLayers.BeforeCheck += (sender, e) =>
                                                           {
                                                               var demoVars = e.Node.Tag as DemogVars;

                                                               if (e.Node.Text.ToUpper() == "LOAN")
                                                               {
                                                                   if (e.Node.Nodes.Count > 1) return; // If nodes.count:1, it has loaded from the DB
                                                                   var currentParentID = "LOAN";
                                                                   FillTreePieChartForCurrentFile(e.Node as TriStateTreeNode, currentParentID);
                                                                   CustomLabelHelper.Instance.currentFileMapData.Hide();
                                                               }
                                                               else if (demoVars != null && demoVars.HasChild != "0")
                                                               {
                                                                   if (e.Node.Nodes.Count > 1) return;
                                                                   var currentParentID = demoVars.ParentID == "" ? demoVars.VarName : demoVars.ParentID + "\\" + demoVars.VarName;
                                                                   FillTreePieChartMapData(e.Node as TriStateTreeNode, currentParentID);
                                                               }
                                                           };

            // Sets the button states for whatever the list now holds, and records the dataset
            // name.
            UpdateSelectedDataLayers();

        }

        /// <summary>
        /// Fills the dataset combo from the top-level rows under parentId and appends the synthetic
        /// "Current File" entry. It then selects the first entry, which loads its tree, and
        /// restores the saved configuration.
        /// </summary>
        void FillComboPieChartMapData(string parentId)
        {
            // An empty parentId asks for the top level. At least one row must come back, because
            // the first row's fields seed the synthetic entry below.
            demogTable = SQLDBManager.Instance.GetMapDataTree(parentId);

            // Synthetic dataset entry. HasChild "4" marks it as a container, and selecting it
            // switches the tree to loan filters instead of a database query.
            var demogVars = new DemogVars
                {
                    DisplayOrder = 0,
                    ParentID = demogTable[0].ParentID,
                    VarName = "Current File",
                    FieldName = "",
                    AggregateExpr = demogTable[0].AggregateExpr,
                    Tables = "",
                    USCensusYear = demogTable[0].USCensusYear,
                    IsNumaric = demogTable[0].IsNumaric,
                    HasChild = "4"
                };

            demogTable.Add(demogVars);

            if (cmbDataset.Items.Count > 0)
            {
                // Old entries are removed so repeated Setup calls don't duplicate datasets.
                cmbDataset.Items.Clear();
            }

            // Combo items are the trimmed VarName strings. cmbDataset_SelectedIndexChanged later
            // matches them back against demogTable.
            Array.ForEach(demogTable.ToArray(), (DemogVars) => cmbDataset.Items.Add(DemogVars.VarName.Trim()));

            if (cmbDataset.Items.Count > 0)
            {
                // Selecting index 0 raises SelectedIndexChanged, which loads that dataset's root
                // nodes into the tree.
                cmbDataset.SelectedIndex = 0;
            }
            RestorePieChartWizard();
        }

        /// <summary>
        /// Rebuilds the dataset list from scratch without selecting index 0. It then selects
        /// selectedDataSet by name, which raises SelectedIndexChanged and loads the tree for the
        /// dataset being restored.
        /// </summary>
        public void RestoreComboPieChartMapData(string selectedDataSet)
        {
            // The rows, the current selection and the combo items are all dropped before the
            // reload, so nothing from the earlier state remains.
            ClearDemogTable();
            ClearList();
            cmbDataset.Items.Clear();

            demogTable = SQLDBManager.Instance.GetMapDataTree(string.Empty);

            var demogVars = new DemogVars
            {
                DisplayOrder = 0,
                ParentID = demogTable[0].ParentID,
                VarName = "Current File",
                FieldName = "",
                AggregateExpr = demogTable[0].AggregateExpr,
                Tables = "",
                USCensusYear = demogTable[0].USCensusYear,
                IsNumaric = demogTable[0].IsNumaric,
                HasChild = "4"
            };

            demogTable.Add(demogVars);

            Array.ForEach(demogTable.ToArray(), (DemogVars) => cmbDataset.Items.Add(DemogVars.VarName.Trim()));

            // No selection is made when the name is empty, which leaves the tree as it was.
            if (cmbDataset.Items.Count > 0 && !string.IsNullOrEmpty(selectedDataSet))
            {
                cmbDataset.SelectedItem = selectedDataSet;
            }
        }

        /// <summary>
        /// Empties the selection: for each listed name every tree root is searched, and the
        /// matching node is unchecked and turned back to black. Then the shared
        /// PieColumnsInformation and the list box are cleared. It is skipped while CList is false.
        /// </summary>
        private void ClearList()
        {
            if (!CList) return;
            // The ToArray copies fix the sets being walked, so the list box can be cleared right
            // after without disturbing the loop.
            Array.ForEach(listBoxSelectedDataLayers.Items.OfType<string>().ToArray(),
                          item => Array.ForEach(treeViewAvailableDataLayers.Nodes.OfType<TriStateTreeNode>().ToArray(),
                                                node => RemoveToListView(node, item.ToString()))
                );

            // PieColumnsInformation mirrors the list box, so it is cleared together with it.
            ThemeManager.Instance.PieColumnsInformation.Clear();
            listBoxSelectedDataLayers.Items.Clear();
            treeViewAvailableDataLayers.Refresh();
        }

        /// <summary>
        /// Drops the dataset rows so the next fill starts from a fresh query result.
        /// </summary>
        public void ClearDemogTable()
        {
            if (demogTable != null)
            {
                demogTable.Clear();
                demogTable = null;
            }
        }

        /// <summary>
        /// Undoes AddToListView's marking for one name. The node itself, or one of its direct
        /// children, whose text equals removeValue is unchecked, and a grey one is set back to
        /// black.
        /// </summary>
        private void RemoveToListView(TriStateTreeNode Node, string removeValue)
        {
           
            if (Node == null) return;
         
            var selectedDemoVars = Node.Tag as DemogVars;

            LoanVars selectedLoanVars = null;

            // Nodes tagged with LoanVars are turned into a temporary DemogVars, so the same leaf
            // test below applies to them.
            if (selectedDemoVars == null)
            {
                 selectedLoanVars = Node.Tag as LoanVars;

                 if (selectedLoanVars != null)
                 {
                     var _ActionIds = new StringBuilder();

                     // CODEID is a comma list of action codes. For example, "1,6" becomes "(Action
                     // = '1') or (Action = '6')".
                     var _ActIDs = selectedLoanVars.CODEID.Split(',');

                     int act = 0;

                     foreach (var _ActID in _ActIDs)
                     {
                         if (act == 0)
                             _ActionIds.Append("(Action = '" + _ActID + "')");

                         else
                             _ActionIds.Append(" or (Action = '" + _ActID + "')");
                         act++;
                     }

                     // The temporary DemogVars has no HasChild value, so it takes the leaf branch
                     // below.
                     selectedDemoVars = new DemogVars
                     {
                         AggregateExpr = _ActionIds.ToString(),
                         Tables = "USCENSUS",
                         VarName = Node.Text
                     };
                 }
            }
            // Leaf test: HasChild is null, or HasChild is "0" and the node is checked. Any other
            // node is treated as a container, and only its direct children, one level deep, are
            // searched for the name.
            if (selectedDemoVars != null)
            {
                // if not parent node and checkbox is already checked; break...
                if (selectedDemoVars.HasChild == null || (selectedDemoVars.HasChild == "0"
                    && Node.CheckState == CheckState.Checked))
                {
                    if (Node.Text.Equals(removeValue))
                    {
                        Node.Checked = false;
                        if (Color.Gray == Node.ForeColor)
                        {
                            Node.ForeColor = Color.Black;
                        }
                    }
                }
                else
                {
                    // Only children that are both checked and named removeValue are reset.
                    // Unchecked ones are left alone even if their colour is grey.
                    Array.ForEach(Node.Nodes.OfType<TriStateTreeNode>().ToArray(), node =>
                    {
                        if (node.CheckState == CheckState.Checked && node.Text.Equals(removeValue))
                        {
                            node.Checked = false;
                            if (Color.Gray == node.ForeColor)
                            {
                                node.ForeColor = Color.Black;
                            }
                        }
                    });
                }
            }
        }

        /// <summary>
        /// Loads the database rows under parentId as child nodes. It replaces the children of
        /// treeNodes, or all root nodes when treeNodes is null. Containers get a placeholder child
        /// so they can be loaded later.
        /// </summary>
        private void FillTreePieChartMapData(TriStateTreeNode treeNodes, string parentId)
        {
            var treeChildNodes = new List<TriStateTreeNode>();

            try
            {
                Logger.Write(
                    string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
                                  MethodInfo.GetCurrentMethod()));

                // This local list shadows the demogTable field, so loading children leaves the
                // combo's dataset rows intact.
                var demogTable = SQLDBManager.Instance.GetMapDataTree(parentId);
                treeChildNodes = new List<TriStateTreeNode>();

                Array.ForEach(demogTable.ToArray(), demogVars =>
                {
                    TriStateTreeNode treeChildNode = null;

                    // Non-leaf rows get a "Loading...." placeholder child and the folder and
                    // folder-open images (indexes 0 and 1 in the image list). The placeholder is
                    // what makes the "Nodes.Count > 1" loaded test work.
                    if (demogVars.HasChild != "0")
                    {
                        treeChildNode = new TriStateTreeNode(demogVars.VarName.Trim(),
                                                             0, 1, new TriStateTreeNode("Loading....")) { IsContainer = true, CheckboxVisible = true };
                    }
                    else treeChildNode = new TriStateTreeNode(demogVars.VarName.Trim(), 7, 7);

                    // The Tag carries the DemogVars row that AddToListView and RemoveToListView
                    // read later.
                    treeChildNode.Tag = demogVars;
                    treeChildNode.ToolTipText = demogVars.VarName.Trim();
                    treeChildNodes.Add(treeChildNode);
                });
            }
            catch (Exception ex)
            {
                // The exception policy handles any error and execution continues. The target below
                // is then still cleared and receives the nodes built before the error.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            // A null target means a whole dataset was chosen, so the root nodes are replaced.
            if (treeNodes == null)
            {
                treeViewAvailableDataLayers.Nodes.Clear();
                treeViewAvailableDataLayers.Nodes.AddRange(treeChildNodes.ToArray());
                    
            }
            else
            {
                treeNodes.Nodes.Clear();
                treeNodes.Nodes.AddRange(treeChildNodes.ToArray());
            }
        }

        /// <summary>
        /// Rebuilds the tree and list from the saved ThemeManager.Instance.PieColumnsInformation.
        /// The first saved column gives the dataset path, and every column's VarName is re-checked
        /// under the last level of that path.
        /// </summary>
        public void RestorePieChartWizard()
        {
            if (ThemeManager.Instance.PieColumnsInformation != null && ThemeManager.Instance.PieColumnsInformation.Count > 0)
            {
                var dataSetHierarchy = new List<string>();
                var dataSetVariables = new List<string>();
                string currentColumnValue = string.Empty;
           
                    bool isFirstDemVars = true;
                    // Only the first entry decides the dataset path. Every entry contributes its
                    // VarName to the names to re-check.
                    foreach (var column in ThemeManager.Instance.PieColumnsInformation.Keys)
                    {
                        var columnDemVarValue = ThemeManager.Instance.PieColumnsInformation[column];

                        if (isFirstDemVars)
                        {
                            
                            // A Tables value of "lardata" or "lar", in any case, marks a
                            // current-file layer. Its path is fixed as the "Current File" dataset
                            // and then the LOAN node, and the column name is kept so its saved
                            // filter can be recreated.
                            if (!string.IsNullOrEmpty(columnDemVarValue.Tables) && (string.Compare(columnDemVarValue.Tables, "lardata", true) == 0 || string.Compare(columnDemVarValue.Tables, "lar", true) == 0)) // It is current file
                            {
                                dataSetHierarchy.Add("Current File");
                                dataSetHierarchy.Add("LOAN");
                                currentColumnValue = column;
                            }
                            else if (!string.IsNullOrEmpty(columnDemVarValue.ParentID))  // census file
                            {
                                // For other layers ParentID is the backslash path. For example,
                                // "Census\Income" gives ["Census", "Income"].
                                dataSetHierarchy = columnDemVarValue.ParentID.Split('\\').ToList();
                            }
                            isFirstDemVars = false;
                        }

                        if (!String.IsNullOrEmpty(columnDemVarValue.VarName))
                        {
                            dataSetVariables.Add(columnDemVarValue.VarName);
                        }
                    }
          
                if (dataSetHierarchy.Count > 0)
                {
                    // This copy is needed because the restore goes through ClearList and
                    // AddToListView, which clear and refill PieColumnsInformation. The copy is
                    // written back afterwards, so every saved entry survives, even one whose node
                    // was not found.
                    var previousPieChartConfig = new Dictionary<string, DemogVars>();

                    foreach (string currentColumn in ThemeManager.Instance.PieColumnsInformation.Keys)
                    {
                        previousPieChartConfig.Add(currentColumn, ThemeManager.Instance.PieColumnsInformation[currentColumn]);
                    }

                    ThemeManager.Instance.PieColumnsInformation.Clear();

                    listBoxSelectedDataLayers.Items.Clear();

                    DemogVars currentColumnInformation = null;
                    if (!string.IsNullOrEmpty(currentColumnValue))
                    {
                        // For current-file layers, the saved filter of the first column is passed
                        // down so a missing custom node can be recreated under LOAN.
                        currentColumnInformation = previousPieChartConfig[currentColumnValue];
                    }

                    // Element 0 names the dataset. Selecting it in the combo loads the root nodes
                    // that the loop below searches.
                    RestoreComboPieChartMapData(dataSetHierarchy[0]);

                    // Each later level is loaded in turn, and only the last one also gets the
                    // saved names checked. For example, ["Census", "Income"] selects "Census" and
                    // then loads and checks under "Income"; ["Current File", "LOAN"] loads LOAN
                    // and checks there.
                    for (int i = 1; i < dataSetHierarchy.Count; i++)
                    {
                        if(i == dataSetHierarchy.Count - 1)
                            RestoreSelectedDataLayer(dataSetHierarchy[i], dataSetVariables, currentColumnInformation);
                        else
                            RestoreSelectedDataLayer(dataSetHierarchy[i], null, currentColumnInformation);
                        
                    }

                    // Flags that the saved pie theme applies again. The dictionary is then
                    // refilled from the copy taken before the restore.
                    ThemeManager.Instance.ApplyPieTheme = true;
                    ThemeManager.Instance.IsLastPieThemeDlgOpen = false;
                    ThemeManager.Instance.PieColumnsInformation.Clear();

                    foreach (var curent in previousPieChartConfig.Keys)
                    {
                        ThemeManager.Instance.PieColumnsInformation.Add(curent, previousPieChartConfig[curent]);
                    }

                    previousPieChartConfig.Clear();
                }
            }
        }

        /// <summary>
        /// Finds the root node named datalayer and loads its children, through the current-file
        /// path for LOAN. It checks each child named in datavars and moves the checked nodes into
        /// the list through the normal add path.
        /// </summary>
        public void RestoreSelectedDataLayer(string datalayer, List<string> datavars, DemogVars curfileDV)
        {
            if (string.IsNullOrEmpty(datalayer) || treeViewAvailableDataLayers == null || treeViewAvailableDataLayers.Nodes == null)
            {
                return;
            }
            TriStateTreeNode treeNode = null;
            bool foundLayer = false;
            for(int i = 0; i < treeViewAvailableDataLayers.Nodes.Count; i++)
            {
                treeNode = treeViewAvailableDataLayers.Nodes[i] as TriStateTreeNode;
                var demoVars = treeNode.Tag as DemogVars;

                // For datalayer "LOAN" the second test is true on every root, so the first root is
                // taken. In the current-file tree that root is LOAN.
                if (string.Compare(demoVars.VarName, datalayer, true) == 0 ||
                   ( string.Compare("LOAN", datalayer, true) == 0))
                {

                    if (treeNode.Text.ToUpper() == "LOAN")
                    {

                        var currentParentID = "LOAN";

                        FillTreePieChartForCurrentFile(treeNode, currentParentID);
                        CustomLabelHelper.Instance.currentFileMapData.Hide();
                        if (curfileDV != null)
                        {
                            // The saved custom filter is recreated only when no child of LOAN
                            // already has its name.
                            if (!ThemeManager.Instance.MapControl.CurrentFileNameExist(curfileDV.VarName, treeNode.Nodes))
                            {
                                AddThemeCurrentFile(curfileDV);
                            }
                        }
                        
                    }
                    else
                    {
                        var currentParentID = demoVars.ParentID == "" ? demoVars.VarName : demoVars.ParentID + "\\" + demoVars.VarName;

                        FillTreePieChartMapData(treeNode, currentParentID);
                        CustomLabelHelper.Instance.currentFileMapData.Hide();
                    }

                    foundLayer = true;
                    break;
                }
            }

            // Checking and moving happen only when a root was found and there are names to
            // restore, which is only the last level of the path.
            if(foundLayer && treeNode != null && treeNode.Nodes != null && datavars != null && datavars.Count > 0)
            {
                for (int j = 0; j < datavars.Count; j++)
                {
                    // Each saved name checks the first child that matches by DemogVars VarName,
                    // ignoring case, or by node text for children without a DemogVars tag.
                    for (int i = 0; i < treeNode.Nodes.Count; i++)
                    {
                        var mySubNode = treeNode.Nodes[i] as TriStateTreeNode;
                        var demoVars = mySubNode.Tag as DemogVars;
                        if (demoVars != null && String.Compare(demoVars.VarName, datavars[j], true) == 0)
                        {
                            mySubNode.Checked = true;
                            break;
                        }
                        if (String.Compare(mySubNode.Text, datavars[j], true) == 0)
                        {
                            mySubNode.Checked = true;
                            break;
                        }
                    }
                }
                // This uses the same path as the ">" button, so the single-root rule, the
                // six-layer limit and the subcategory rule all apply to restored selections.
                AddNodesOnLeftOneButton();
                UpdateSelectedDataLayers();
            }

        }

        /// <summary>
        /// Builds the current-file tree. With an empty ParentID it makes only the LOAN root.
        /// Otherwise it makes LOAN's children: an "Add New" link, four preset lar filters and a
        /// copy of each saved custom filter from MapState, all placed under treeNodes or as roots.
        /// </summary>
        private void FillTreePieChartForCurrentFile(TriStateTreeNode treeNodes, string ParentID)
        {
            var treeChildNodes = new List<TriStateTreeNode>();
            Font newFont = null;
            try
            {
                Logger.Write(
                    string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
                                  MethodInfo.GetCurrentMethod()));
                TriStateTreeNode treeChildNode = null;

                // The LOAN root gets a placeholder child and a DemogVars tag with HasChild "4", so
                // the click and check handlers treat it as a container to load.
                if (ParentID == string.Empty)
                {
                   
                        treeChildNode = new TriStateTreeNode("LOAN",
                                                             0, 1, new TriStateTreeNode("Loading....")) { Tag = new DemogVars { HasChild = "4" }, IsContainer = true, CheckboxVisible = true };
                        treeChildNodes.Add(treeChildNode);
                }
                else
                {
                                  
                    // newFont is disposed in finally. The node keeps fonts derived from it, which
                    // are separate objects.
                    newFont = new Font("courier", 8, FontStyle.Underline);
                    Font underlineFont = new Font(newFont, FontStyle.Underline);
                    // The "Add New" link has no checkbox. A left click on it opens the filter
                    // dialog through the NodeMouseClick handler.
                    treeChildNode = new TriStateTreeNode("Add New", 7, 7);
                    treeChildNode.NodeFont = underlineFont;
                    treeChildNode.ForeColor = Color.Blue;
                    treeChildNode.NodeFont = new Font(treeChildNode.NodeFont.FontFamily, treeChildNode.NodeFont.Size,
                                                      FontStyle.Underline);
                    // A string tag instead of a DemogVars means the add and remove paths skip this
                    // node.
                    treeChildNode.Tag = "AddNew1";
                    treeChildNode.ToolTipText = "Add New";
                    treeChildNodes.Add(treeChildNode);
                    treeChildNode.CheckboxVisible = false;

                    treeChildNode = new TriStateTreeNode("Current File: All", 7, 7);
                    // This AggregateExpr matches lar rows with Action 1 through 8. FieldName
                    // "COUNT" marks the value as a count; FieldName "COUNT" and IsFromCurrentFile
                    // "1" are shared by the presets below.
                    var demogVars = new DemogVars
                    {
                        Tables = "lar",
                        AggregateExpr = "(lar.Action = '1') or (lar.Action='2') or (lar.Action='3') or (lar.Action='4') or (lar.Action='5') or (lar.Action='6') or (lar.Action='7') or (lar.Action='8')",
                        VarName = "Current File: All",
                        FieldName = "COUNT",
                        IsFromCurrentFile = "1"
                    };

                    treeChildNode.Tag = demogVars;
                    treeChildNode.ToolTipText = "Current File: All";
                    treeChildNodes.Add(treeChildNode);

                    treeChildNode = new TriStateTreeNode("Current File: Active Filter", 7, 7);
                    // The active system filter is read when the branch is built, so later filter
                    // changes show only after the branch is rebuilt.
                    var systemFilter = ThemeManager.Instance.MapControl.GetSystemFilter();

                    demogVars = new DemogVars
                    {
                        Tables = "lar",
                        AggregateExpr = systemFilter,
                        VarName = "Current File: Active Filter",
                        FieldName = "COUNT",
                        IsFromCurrentFile = "1"
                    };

                    treeChildNode.Tag = demogVars;
                    treeChildNode.ToolTipText = "Current File: Active Filter";
                    treeChildNodes.Add(treeChildNode);


                    treeChildNode = new TriStateTreeNode("Current File: Originated", 7, 7);

                    demogVars = new DemogVars
                    {
                        Tables = "lar",
                        AggregateExpr = "(lar.Action = '1')",
                        VarName = "Current File: Originated",
                        FieldName = "COUNT",
                        IsFromCurrentFile = "1"
                    };

                    treeChildNode.Tag = demogVars;
                    treeChildNode.ToolTipText = "Current File: Originated";
                    treeChildNodes.Add(treeChildNode);

                    treeChildNode = new TriStateTreeNode("Current File: Originated and Purchased", 7, 7);

                    demogVars = new DemogVars
                    {
                        Tables = "lar",
                        AggregateExpr = "(lar.Action = '1') or (lar.Action='6')",
                        VarName = "Current File: Originated and Purchased",
                        FieldName = "COUNT",
                        IsFromCurrentFile = "1"
                    };

                    treeChildNode.Tag = demogVars;
                    treeChildNode.ToolTipText = "Current File: Originated and Purchased";
                    treeChildNodes.Add(treeChildNode);
                    // Saved custom filters are sorted by text in both shared lists before copying,
                    // so they appear in alphabetical order after the presets.
                    if (MapState.treeNodeListForCurrentFileDataSet.Count > 0)
                    {
                        MapState.treeNodeListForCurrentFileInPie.Sort((t1, t2) => t1.Text.CompareTo(t2.Text));
                        MapState.treeNodeListForCurrentFileDataSet.Sort((t1, t2) => t1.Text.CompareTo(t2.Text));
                        foreach (var node in MapState.treeNodeListForCurrentFileDataSet)
                        {
                            // A saved node is copied in when TriStateTreeNodeTagComparer finds it
                            // missing from treeNodeListForCurrentFileInPie or from the nodes built
                            // so far.
                            if (!MapState.treeNodeListForCurrentFileInPie.Contains(node, new TriStateTreeNodeTagComparer()) ||
                                   !treeChildNodes.Contains(node, new TriStateTreeNodeTagComparer()))
                            {
                                treeChildNode = new TriStateTreeNode(node.Text, 7, 7);
                                treeChildNode.Tag = node.Tag;
                                treeChildNode.ToolTipText = node.Text;
                                // Only custom nodes get the Modify/Delete context menu. The
                                // presets and "Add New" can't be edited or deleted.
                                treeChildNode.ContextMenuStrip = MenuStripCurrentFileForPie;
                                treeChildNodes.Add(treeChildNode);
                            }
                        }
                    }                  
                }
                // A null target replaces the root nodes; otherwise the container's placeholder is
                // replaced.
                if (treeNodes == null)
                {
                    treeViewAvailableDataLayers.Nodes.Clear();
                    treeViewAvailableDataLayers.Nodes.AddRange(treeChildNodes.ToArray());
                }
                else
                {
                    treeNodes.Nodes.Clear();
                    treeNodes.Nodes.AddRange(treeChildNodes.ToArray());
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                if (newFont != null)
                {
                    newFont.Dispose();
                }
            }

        }
        /// <summary>
        /// Moves checked selections under one root into the list box and PieColumnsInformation,
        /// marking each moved node grey. It enforces the same-subcategory rule and the six-layer
        /// limit, and returns true when any checked node was found under this root.
        /// </summary>
        private bool AddToListView(TriStateTreeNode Node)
        {
            bool MaxPieChart = false;
            if (Node == null) return false;

            bool isFoundSelected = false;
            var selectedDemoVars = Node.Tag as DemogVars;

           if (selectedDemoVars != null)
            {
                GrayNodeCount = 0;
                BlackNodeCount = 0;
                // Example: three checked children, one already grey, give GrayNodeCount 1 and
                // BlackNodeCount 2. A checked "Add New" node is not counted.
                foreach (var node in Node.Nodes.OfType<TriStateTreeNode>())
                {
                    if (node.CheckState == CheckState.Checked)
                    {
                        if (node.ForeColor == Color.Gray)
                        {
                            GrayNodeCount += 1;
                        }
                        else
                        {
                            if(node.Text != "Add New")
                            BlackNodeCount += 1;
                        }
                    }
                }
            }
         

            if (selectedDemoVars != null)
            {
                // Leaf roots are added themselves. A root whose ParentID differs from the last
                // added layer's first clears the list.
                if (selectedDemoVars.HasChild == null || (selectedDemoVars.HasChild == "0"
                    && Node.CheckState == CheckState.Checked))
                {
                    if (selectedDemoVars.ParentID != null && selectedDemoVars.ParentID != lastSelectedDemoVars.ParentID)
                    {
                        ClearList();

                    }

                    // Find returns null when the name is absent, so a null result means the name
                    // is new to the list.
                    string isFound = listBoxSelectedDataLayers.Items.OfType<string>()
                             .ToList().Find(item => (item == selectedDemoVars.VarName));

                    if (isFound == string.Empty || isFound == null)
                    {
                        // added for filter list coulum names
                        if (!ThemeManager.Instance.PieColumnsInformation.Keys.Contains(selectedDemoVars.VarName))
                        {
                            listBoxSelectedDataLayers.Items.Add(selectedDemoVars.VarName);
                            ThemeManager.Instance.PieColumnsInformation.Add(selectedDemoVars.VarName, selectedDemoVars);
                        }
                        // Grey plus strikeout marks a node as listed. BeforeCheck then refuses to
                        // check it again.
                        Node.ForeColor = Color.Gray;
                        Node.NodeFont = new Font(treeViewAvailableDataLayers.Font, FontStyle.Strikeout);
                    }
                    isFoundSelected = true;
                }
                else
                {

                    // For containers, each checked child is considered, and the limits below
                    // decide whether it is added.
                    Array.ForEach(Node.Nodes.OfType<TriStateTreeNode>().ToArray(), node =>
                    {
                        if (node.CheckState == CheckState.Checked)
                        {
                            var selectedChildDemoVars = node.Tag as DemogVars;

                            if (selectedChildDemoVars != null)
                            {
                                // LOAN children skip the ParentID test. Each custom filter has its
                                // own Guid ParentID, so the test would otherwise clear the list
                                // between two current-file filters.
                                if (Node.Text.ToUpper() != "LOAN" && selectedChildDemoVars.ParentID != lastSelectedDemoVars.ParentID)
                                {
                                    ClearList();
                                }
                                string isFound = listBoxSelectedDataLayers.Items.OfType<string>()
                                .ToList().Find(item => (item == selectedChildDemoVars.VarName));

                                if (isFound == string.Empty || isFound == null)
                                {
                                    // A child is added only while fewer than seven children are
                                    // checked under this root and the list holds at most five
                                    // entries. Example: with five listed, a sixth is added; with
                                    // six listed, another checked child is neither added nor
                                    // flagged; seven checked children set MaxPieChart.
                                    if ((BlackNodeCount + GrayNodeCount) < 7)
                                    {
                                        if (listBoxSelectedDataLayers.Items.Count <= 5)
                                        {
                                            // added for filter list coulum names
                                            if (!ThemeManager.Instance.PieColumnsInformation.Keys.Contains(selectedChildDemoVars.VarName))
                                            {
                                                listBoxSelectedDataLayers.Items.Add(selectedChildDemoVars.VarName);
                                                ThemeManager.Instance.PieColumnsInformation.Add(selectedChildDemoVars.VarName, selectedChildDemoVars);
                                            }
                                            node.ForeColor = Color.Gray;
                                        }
                                    }
                                    else
                                    {
                                        MaxPieChart = true;
                                    }
                                }
                                isFoundSelected = true;
                                // Remembered even when the name was already listed, so the next
                                // ParentID comparison uses this child.
                                lastSelectedDemoVars = selectedChildDemoVars;
                            }
                        }

                    });

                    treeViewAvailableDataLayers.Update();
                    treeViewAvailableDataLayers.Refresh();

                    // Over the limit: if nothing under the root was listed before, the whole
                    // selection is cleared and all roots are unchecked. Otherwise only the new,
                    // non-grey checks under partly checked roots are undone, and earlier picks are
                    // kept.
                    if (MaxPieChart)
                    {
                        MessageBox.Show("You have selected more than six data layers for display; please reduce the number of layers selected");
                        if (GrayNodeCount == 0)
                        {
                            ClearList();
                            foreach (TriStateTreeNode root in treeViewAvailableDataLayers.Nodes)
                            {
                                if (root.CheckState != CheckState.Unchecked)
                                {
                                    // The root's Tag is cast to DemogVars here, so roots are
                                    // expected to carry one.
                                    RemoveToListView(root, (root.Tag as DemogVars).VarName);
                                    root.Checked = false;
                                }
                            }
                        }
                        else
                        {
                            foreach (TriStateTreeNode root in treeViewAvailableDataLayers.Nodes)
                            {
                                if (root.CheckState == CheckState.Indeterminate)
                                {
                                    foreach (TriStateTreeNode node in root.Nodes)
                                    {
                                        if(node.CheckState == CheckState.Checked && node.ForeColor != Color.Gray)
                                        {
                                            node.Checked = false;
                                        }
                                    }
                                }
                            }
                        }
                        treeViewAvailableDataLayers.Refresh();
                    }
                }

            }

            return isFoundSelected;
        }

        /// <summary>
        /// Swaps the entries at the two indexes and selects newIndex. Example: items [A, B, C] with
        /// oldIndex 2 and newIndex 1 become [A, C, B], with C selected. Both indexes must lie
        /// within the list.
        /// </summary>
        private void MoveItems(ListBox list, int oldIndex, int newIndex)
        {
            // Get the item
            var item = list.Items[newIndex];

            // Move the item
            list.Items[newIndex] = list.Items[oldIndex];
            list.Items[oldIndex] = item;

            // Show the item is still selected
            list.SelectedIndex = newIndex;

            // Redraw
            list.Refresh();
        }

        /// <summary>
        /// Runs on Cancel. It removes every listed name missing from the CloneTree snapshot from
        /// the list box and PieColumnsInformation, and unmarks its tree node. With an empty
        /// snapshot this removes every listed layer.
        /// </summary>
        private void CleanHistory()
        {
            // Iterating a ToArray copy lets entries be removed from the list box inside the loop.
            Array.ForEach(listBoxSelectedDataLayers.Items.OfType<string>().ToArray(), item =>
            {
                if (CloneTreeValues.Find(itm => itm == item) == null)
                {
                    Array.ForEach(treeViewAvailableDataLayers.Nodes.OfType<TriStateTreeNode>().ToArray(),
                                  node => RemoveToListView(node, item.ToString()));

                    ThemeManager.Instance.PieColumnsInformation.Remove(item.ToString());
                    listBoxSelectedDataLayers.Items.Remove(item.ToString());
                }
            });
            listBoxSelectedDataLayers.Refresh();
            treeViewAvailableDataLayers.Refresh();
        }

        /// <summary>
        /// Syncs against the keys of PieColumnsInformation, not against the list box. Keys missing
        /// from the snapshot are removed everywhere; keys in the snapshot are re-added to the tree
        /// and list through the name-based AddToListView.
        /// </summary>
        public void CleanAddHistory()
        {
            Array.ForEach(ThemeManager.Instance.PieColumnsInformation.Keys.OfType<string>().ToArray(),item =>
                              {
                                  if (CloneTreeValues.Find(itm => itm == item) == null)
                                  {
                                      Array.ForEach(treeViewAvailableDataLayers.Nodes.OfType<TriStateTreeNode>().ToArray(),
                                              node => RemoveToListView(node, item.ToString()));
                                      ThemeManager.Instance.PieColumnsInformation.Remove(item.ToString());
                                      listBoxSelectedDataLayers.Items.Remove(item.ToString());
                                  }
                                  else
                                  {
                                      // Every root is offered the name. The overload itself finds
                                      // the node whose VarName matches.
                                      Array.ForEach(treeViewAvailableDataLayers.Nodes.OfType<TriStateTreeNode>().ToArray(),
                                              node => AddToListView(node, item.ToString()));
                                  }

                              });
            listBoxSelectedDataLayers.Refresh();
            treeViewAvailableDataLayers.Refresh();
                      
        }
        /// <summary>
        /// Name-based variant of AddToListView used when re-adding saved layers. It adds only the
        /// node, or the direct child, whose VarName equals nodeName, and it also sets that node's
        /// check, which the other overload leaves to the user.
        /// </summary>
        private bool AddToListView(TriStateTreeNode Node, string nodeName)
        {
            bool MaxPieChart = false;
            if (Node == null) return false;

            bool isFoundSelected = false;
            var selectedDemoVars = Node.Tag as DemogVars;

            if (selectedDemoVars != null)
            {
                GrayNodeCount = 0;
                BlackNodeCount = 0;
                foreach (var node in Node.Nodes.OfType<TriStateTreeNode>())
                {
                    if (node.CheckState == CheckState.Checked)
                    {
                        // Children are counted only when the container itself is named nodeName.
                        // Otherwise both counts stay zero, and the limit test below sees no
                        // checked children.
                        if (selectedDemoVars.VarName == nodeName)
                        {
                            if (node.ForeColor == Color.Gray)
                            {
                                GrayNodeCount += 1;
                            }
                            else
                            {
                                BlackNodeCount += 1;
                            }
                        }
                    }
                }
            }

            if (selectedDemoVars != null)
            {
                // Unlike the other overload, the leaf test ignores the check state. A leaf
                // matching by name is added and checked.
                if ((selectedDemoVars.HasChild == null || selectedDemoVars.HasChild == "0")
                    && selectedDemoVars.VarName == nodeName)
                {
                    if (selectedDemoVars.ParentID != null && selectedDemoVars.ParentID != lastSelectedDemoVars.ParentID)
                    {
                        ClearList();
                    }
                    string isFound = listBoxSelectedDataLayers.Items.OfType<string>()
                             .ToList().Find(item => (item == selectedDemoVars.VarName));

                    if (isFound == string.Empty || isFound == null)
                    {
                        if (!ThemeManager.Instance.PieColumnsInformation.Keys.Contains(selectedDemoVars.VarName))
                        {
                            ThemeManager.Instance.PieColumnsInformation.Add(selectedDemoVars.VarName,
                                                                            selectedDemoVars);
                        }
                     
                            listBoxSelectedDataLayers.Items.Add(selectedDemoVars.VarName);
                            // Checking the node makes the tree agree with the restored list, since
                            // the user never ticked it in this session.
                            Node.Checked = true;
                            Node.ForeColor = Color.Gray;
                            Node.NodeFont = new Font(treeViewAvailableDataLayers.Font, FontStyle.Strikeout);

                    }
                    isFoundSelected = true;
                }
                else
                {

                    Array.ForEach(Node.Nodes.OfType<TriStateTreeNode>().ToArray(), node =>
                    {
                        if (node != null) 
                        {
                            var selectedChildDemoVars = node.Tag as DemogVars;

                            // Only the child whose VarName equals nodeName is considered, whatever
                            // its current check state.
                            if (selectedChildDemoVars != null && selectedChildDemoVars.VarName == nodeName &&
                                selectedChildDemoVars != null)
                            {
                                if (Node.Text.ToUpper() != "LOAN" && selectedChildDemoVars.ParentID != lastSelectedDemoVars.ParentID)
                                {
                                    ClearList();
                                }
                                string isFound = listBoxSelectedDataLayers.Items.OfType<string>()
                                .ToList().Find(item => (item == selectedChildDemoVars.VarName));

                                if (isFound == string.Empty || isFound == null)
                                {
                                    if ((BlackNodeCount + GrayNodeCount) < 7)
                                    {
                                        if (listBoxSelectedDataLayers.Items.Count <= 5)
                                        {
                                            // added for filter list coulum names
                                            if (
                                                !ThemeManager.Instance.PieColumnsInformation.Keys.Contains(
                                                    selectedChildDemoVars.VarName))
                                            {
                                                ThemeManager.Instance.PieColumnsInformation.Add(
                                                    selectedChildDemoVars.VarName,
                                                    selectedChildDemoVars);
                                            }

                                            node.ForeColor = Color.Gray;
                                            // Colour, check and list entry are set together, so
                                            // RemoveToListView can later find and unmark this
                                            // node.
                                            node.Checked = true;
                                            listBoxSelectedDataLayers.Items.Add(selectedChildDemoVars.VarName);
                                        }
                                    }
                                    else
                                    {
                                        MaxPieChart = true;
                                    }
                                }
                                isFoundSelected = true;
                                lastSelectedDemoVars = selectedChildDemoVars;
                            }
                        }
                        

                    });

                    treeViewAvailableDataLayers.Update();
                    treeViewAvailableDataLayers.Refresh();

                    // Over the limit, this overload resets everything only when no child was grey.
                    // Otherwise it keeps the current state.
                    if (MaxPieChart)
                    {
                        MessageBox.Show(
                            "You have selected more than six data layers for display; please reduce the number of layers selected");
                        if (GrayNodeCount == 0)
                        {
                            ClearList();
                            foreach (TriStateTreeNode root in treeViewAvailableDataLayers.Nodes)
                            {
                                if (root.CheckState != CheckState.Unchecked)
                                {
                                    RemoveToListView(root, (root.Tag as DemogVars).VarName);
                                    root.Checked = false;
                                }
                            }
                        }
                        treeViewAvailableDataLayers.Refresh();
                    }
                }

            }

            return isFoundSelected;
        }
        /// <summary>
        /// Records the list box entries as the baseline for Cancel.
        /// </summary>
        private void CloneTree()
        {
            CloneTreeValues.Clear();
            if (listBoxSelectedDataLayers.Items.Count > 0)
            {
                Array.ForEach(listBoxSelectedDataLayers.Items.OfType<string>().ToArray(),
                              item => CloneTreeValues.Add(item));

            }
        }

        /// <summary>
        /// Takes the snapshot before showing the dialog modally. Showing the form another way skips
        /// it, and a Cancel then removes every listed layer.
        /// </summary>
        public DialogResult ShowPieChatDialog()
        {
            CloneTree();
            return ShowDialog();
        }

       
        #region TreeControl Events

        /// <summary>
        /// Handles Apply in the current-file popup. The ticked loan variables are turned into a lar
        /// WHERE clause and passed on as a filter event, the popup's name and value fields are
        /// read, a custom node is created or updated, and the popup closes.
        /// </summary>
        private void TreeControl_ApplyButtonClicked(object sender, ApplyEventArgs e)
        {
            var selectedNode = e.Tree.SelectedNode;

            // Acts only when the popup's tree is the loan-information tree, detected by the text
            // of its top node or its first root.
            if (e.Tree.TopNode.Text == "Loan Information" || e.Tree.Nodes[0].Text == "Loan Information")
            {
                var filterStr = mapConfigMgr.SelectedLoanVars(e.Tree);
                if (filterStr == string.Empty)
                {
                    // " 1 = 1 " matches every row, so ticking no loan variables gives an
                    // unfiltered layer.
                    filterStr = " 1 = 1 ";
                }
                var filterEvtArg = new ShowCurrentFileFilterDialogEventArgs();
                var filter = new Filter
                {
                    WHEREClause = filterStr,
                    TableAlias = "lar"
                };
                filterEvtArg.Filters = new System.Collections.ObjectModel.Collection<Filter>();
                filterEvtArg.Filters.Add(filter);
                OnShowCurrentFileMapData(sender, filterEvtArg);
                currentFilePieChartTreeViewPopup.Hide();
            }
        }

        void OnShowCurrentFileMapData(object sender, ShowCurrentFileFilterDialogEventArgs e)
        {
            MapConfigSettingForm_ShowCurrentFileFilterDialog(sender, e);
        }

        /// <summary>
        /// Fills the event args from the popup controls: the name from the text box and Count or
        /// Amount from the combo. It sets IsOK, then creates or updates the node.
        /// </summary>
        public void MapConfigSettingForm_ShowCurrentFileFilterDialog(object sender, ShowCurrentFileFilterDialogEventArgs e)
        {
            e.IsOK = true;
            // The controls are looked up by name among the popup's direct children. A missing or
            // differently typed control gives null, and that value stays unset.
            var txtcolVlues = currentFilePieChartTreeViewPopup.Controls["txtColumnValues"] as TextBox;

            if (txtcolVlues != null)
            {
                e.CurrentFileName = txtcolVlues.Text;
            }

            var combox = currentFilePieChartTreeViewPopup.Controls["cmbColValues"] as ComboBox;
            if (combox != null)
            {
                var _ColValues = string.Empty;

                // With neither typed text nor a selected item, the value falls back to COUNT and
                // the combo is set to its first entry. Typed text is used first, then the selected
                // item, both upper-cased.
                if (combox.SelectedText == null || combox.SelectedText == "")
                {
                    if (combox.SelectedItem == null || combox.SelectedItem.ToString() == "")
                    {
                        _ColValues = "COUNT";
                        combox.SelectedIndex = 0;
                    }

                }
                if (combox.SelectedText != null && combox.SelectedText != String.Empty)
                {
                    _ColValues = combox.SelectedText.ToUpper();
                }
                else if (combox.SelectedItem != null && combox.SelectedItem.ToString() != String.Empty)
                {
                    _ColValues = combox.SelectedItem.ToString().ToUpper();
                }
                // Only "COUNT" and "AMOUNT" map to a value. Any other text leaves ColumnVlaue as
                // it was.
                if (_ColValues == "COUNT")
                {
                    e.ColumnVlaue = ColumnValueType.Count;
                }
                else if (_ColValues == "AMOUNT")
                {
                    e.ColumnVlaue = ColumnValueType.Amount;
                }

            }

            AddNew_CurrentFileNode(e);
        }


        /// <summary>
        /// Recreates a saved current-file layer as a custom node. It acts only for Tables
        /// "lardata", and only when no saved node already has that name. FieldName "count", in any
        /// case, maps to Count; anything else maps to Amount.
        /// </summary>
        private void AddThemeCurrentFile(DemogVars demogVars)
        {
            if (string.Compare(demogVars.Tables, "lardata", true) == 0)
            {
                var filterEvtArg = new ShowCurrentFileFilterDialogEventArgs();
                filterEvtArg.IsOK = true;
                filterEvtArg.ColumnVlaue = string.Compare(demogVars.FieldName, "count", true) == 0 ? ColumnValueType.Count : ColumnValueType.Amount;
                filterEvtArg.CurrentFileName = demogVars.VarName;
                filterEvtArg.FilterState = demogVars.FilterState;
                var filter = new Filter
                {
                    WHEREClause = demogVars.AggregateExpr,
                    Description = "",
                    TableAlias = demogVars.Tables,
                    Type = FilterType.Where
                };
                filterEvtArg.Filters = new System.Collections.ObjectModel.Collection<Filter>();
                filterEvtArg.Filters.Add(filter);

                // The add-path duplicate check (empty old name, mode 0) keeps a restore from
                // creating a second node with the same name.
                if (!ThemeManager.Instance.MapControl.CurrentFileNameExist(string.Empty, filterEvtArg.CurrentFileName, MapState.treeNodeListForCurrentFileDataSet, 0))
                {
                    AddNew_CurrentFileNode(filterEvtArg);
                }
            }
        }
        /// <summary>
        /// Creates or edits a custom current-file node from the filter event. With a right-clicked
        /// node recorded, that node, its tree copy and both MapState lists are updated. Otherwise a
        /// new node with a unique ParentID is added to both lists and inserted alphabetically under
        /// the last root.
        /// </summary>
        private void AddNew_CurrentFileNode(ShowCurrentFileFilterDialogEventArgs evnt)
        {
            try
            {
                // A recorded TreeNodeToDelete means edit mode, set by a right click followed by
                // Modify.
                if (mapConfigMgr.TreeNodeToDelete != null)
                {
                    var demVars = mapConfigMgr.TreeNodeToDelete.Tag;
                    // The clone is only read for the old text and ParentID, which identify the
                    // entries to replace.
                    var treeNodeToUpdate = mapConfigMgr.TreeNodeToDelete.Clone() as TreeNode;
                    string oldTreeNodeText = treeNodeToUpdate.Text;
                    string ParentId = (treeNodeToUpdate.Tag as DemogVars).ParentID;
                    // UpdateNode changes the matching child of the first root in place and returns
                    // it, or returns null if none matches.
                    TreeNode updatedNode = UpdateNode(treeViewAvailableDataLayers, oldTreeNodeText, evnt, ParentId);
                    if (updatedNode != null)
                    {
                        RemoveNode(MapState.treeNodeListForCurrentFileInPie, oldTreeNodeText, ParentId);
                        RemoveNode(MapState.treeNodeListForCurrentFileDataSet, oldTreeNodeText, ParentId);
                        // The updated node replaces the old entry in both shared lists. The
                        // data-set copy gets images 8 and 9 instead of 7, and both lists are
                        // re-sorted by text.
                        MapState.treeNodeListForCurrentFileInPie.Add(updatedNode as TriStateTreeNode);
                        var cloneTreeNode = updatedNode.Clone() as TriStateTreeNode;
                        cloneTreeNode.ImageIndex = 8;
                        cloneTreeNode.SelectedImageIndex = 9;
                        MapState.treeNodeListForCurrentFileDataSet.Add(cloneTreeNode);
                        MapState.treeNodeListForCurrentFileInPie.Sort((t1, t2) => t1.Text.CompareTo(t2.Text));
                        MapState.treeNodeListForCurrentFileDataSet.Sort((t1, t2) => t1.Text.CompareTo(t2.Text));
                    }
                    ((DemogVars)this.mapConfigMgr.TreeNodeToDelete.Tag).AggregateExpr = evnt.Filters[0].WHEREClause;
                    ((DemogVars)this.mapConfigMgr.TreeNodeToDelete.Tag).VarName = evnt.CurrentFileName;
                    ((DemogVars)this.mapConfigMgr.TreeNodeToDelete.Tag).FieldName = evnt.ColumnVlaue.ToString();
                    // The right-clicked node gets the new values too, since it may be a different
                    // object from the one UpdateNode changed.
                    this.mapConfigMgr.TreeNodeToDelete.Text = evnt.CurrentFileName;
                }
                else
                {
                    // An empty name creates nothing and shows a message instead.
                    if (evnt.CurrentFileName != string.Empty)
                    {
                        TriStateTreeNode tsc = null;
                        tsc = new TriStateTreeNode(evnt.CurrentFileName, 7, 7);
                        tsc.CheckboxVisible = true;
                        tsc.ContextMenuStrip = this.MenuStripCurrentFileForPie;
                        if (tsc != null)
                        {
                            // A new Guid as ParentID gives each custom node a unique id.
                            // RemoveNode and UpdateNode match on text plus this id.
                            string parBuilder = Guid.NewGuid().ToString();
                            DemogVars dv = new DemogVars();
                            dv.ParentID = parBuilder;
                            dv.AggregateExpr = evnt.Filters[0].WHEREClause;
                            dv.Tables = evnt.Filters[0].TableAlias;
                            dv.FieldName = evnt.ColumnVlaue.ToString();
                            dv.VarName = evnt.CurrentFileName;
                            dv.FilterState = evnt.FilterState;
                            dv.IsFromCurrentFile = "1";
                            tsc.Tag = dv;
                            // The node is stored in treeNodeListForCurrentFileInPie, and a clone
                            // with different images goes to treeNodeListForCurrentFileDataSet, so
                            // the two lists hold separate objects.
                            MapState.treeNodeListForCurrentFileInPie.Add(tsc);
                            var cloneTreeNode = tsc.Clone() as TriStateTreeNode;
                            cloneTreeNode.ImageIndex = 8;
                            cloneTreeNode.SelectedImageIndex = 9;
                            MapState.treeNodeListForCurrentFileDataSet.Add(cloneTreeNode);
                            MapState.treeNodeListForCurrentFileInPie.Sort((t1, t2) => t1.Text.CompareTo(t2.Text));
                            MapState.treeNodeListForCurrentFileDataSet.Sort((t1, t2) => t1.Text.CompareTo(t2.Text));
                            // Finds the insertion point under the last root. Indexes 0 to 3 are
                            // skipped, and from index 4 on the node goes before the first child
                            // whose text compares greater than or equal to the new name; with no
                            // such child it is appended. Example: with five fixed children and a
                            // saved "Zeta", the name "Beta" compares lower than "Current File:
                            // Originated and Purchased" at index 4, so it is inserted at 4.
                            int i = -1;
                            int j = 0;
                            foreach (TriStateTreeNode item in this.treeViewAvailableDataLayers.Nodes[this.treeViewAvailableDataLayers.Nodes.Count - 1].Nodes)
                            {
                                int r = -1;
                                if (j > 3)
                                {
                                    r = item.Text.CompareTo(tsc.Text);

                                }
                                if (r > -1)
                                {
                                    i = j;
                                    break;
                                }
                                j++;
                            }
                            if (i > -1)
                            {
                                this.treeViewAvailableDataLayers.Nodes[this.treeViewAvailableDataLayers.Nodes.Count - 1].Nodes.Insert(i, tsc);
                            }
                            else
                            {
                                this.treeViewAvailableDataLayers.Nodes[this.treeViewAvailableDataLayers.Nodes.Count - 1].Nodes.Add(tsc);
                            }
                            // Tells the caller a node was added.
                            nodeAdded = true;                            
                        }
                        // Clears the name box of the shared popup and resets the click state, so
                        // the next "Add New" starts empty in create mode.
                        CustomLabelHelper.Instance.currentFileMapData.Controls["txtColumnValues"].Text = null;
                        this.mapConfigMgr.CurrentSelectedLoanFilterEvent = null;
                        this.mapConfigMgr.TreeNodeToDelete = null;
                    }
                    else
                    {
                        MessageBox.Show("Please enter Column values");
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Opens the filter dialog prefilled from the right-clicked node's DemogVars. After a
        /// confirmed, non-duplicate result, AddNew_CurrentFileNode runs in edit mode, because
        /// TreeNodeToDelete is still set.
        /// </summary>
        private void modifyToolStripMenuItemForPie_Click(object sender, EventArgs e)
        {
            if (mapConfigMgr.TreeNodeToDelete != null)
            {
                DemogVars demVars = mapConfigMgr.TreeNodeToDelete.Tag as DemogVars;

                if (demVars != null)
                {
                    ShowCurrentFileFilterDialogEventArgs current = new ShowCurrentFileFilterDialogEventArgs();
                    Filter evntFilter = new Filter
                    {
                        WHEREClause = demVars.AggregateExpr,
                        TableAlias = demVars.Tables
                    };
                    current.Filters = new System.Collections.ObjectModel.Collection<Filter>();
                    current.Filters.Add(evntFilter);
                    // A FieldName of "COUNT", in any case, maps to Count; any other value maps to
                    // Amount.
                    if (demVars.FieldName.ToUpper() == "COUNT")
                    {
                        current.ColumnVlaue = ColumnValueType.Count;
                    }
                    else
                    {
                        current.ColumnVlaue = ColumnValueType.Amount;
                    }
                    // The old name is kept for the duplicate check below.
                    string oldfilename = current.CurrentFileName = demVars.VarName;
                    current.FilterState = demVars.FilterState;
                    ThemeManager.Instance.MapControl.OnShowCurrentFileFilterDialogHandler(current);
                    if (current.IsOK)
                    {
                        // Passes the old name and mode 1, where the add path passes an empty name
                        // and 0.
                        if (ThemeManager.Instance.MapControl.CurrentFileNameExist(oldfilename, current.CurrentFileName, MapState.treeNodeListForCurrentFileDataSet, 1))
                        {
                            MessageBox.Show("Current File name already exists. Please enter a unique file name.");
                            return;
                        }
                        this.AddNew_CurrentFileNode(current);
                    }
                }
            }
        }

        /// <summary>
        /// Deletes the right-clicked custom node after confirmation. It refuses while the node is
        /// in the selected list. Otherwise it removes the node from both MapState lists, from
        /// PieColumnsInformation and from the tree.
        /// </summary>
        private void deleteToolStripMenuItemForPie_Click(object sender, EventArgs e)
        {
            if (mapConfigMgr.TreeNodeToDelete != null)
            {
                // A listed node must be removed from the selection first, so the list box and
                // PieColumnsInformation never name a node that no longer exists.
                if (listBoxSelectedDataLayers.Items.Contains(mapConfigMgr.TreeNodeToDelete.Text))
                {
                    MessageBox.Show("Please remove the node from Selected Layer list before deleting.","Information",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                    DialogResult response = MessageBox.Show("Want to Delete the item from the list?", "Confirm delete", MessageBoxButtons.YesNo);
                    if (response == DialogResult.Yes)
                    {
                        if (mapConfigMgr.TreeNodeToDelete != null && mapConfigMgr.TreeNodeToDelete.Tag as DemogVars != null)
                        {
                            // Both shared lists are matched by text and the node's Guid ParentID,
                            // so only this custom filter is dropped.
                            RemoveNode(MapState.treeNodeListForCurrentFileInPie, mapConfigMgr.TreeNodeToDelete.Text, (mapConfigMgr.TreeNodeToDelete.Tag as DemogVars).ParentID);
                            RemoveNode(MapState.treeNodeListForCurrentFileDataSet, mapConfigMgr.TreeNodeToDelete.Text, (mapConfigMgr.TreeNodeToDelete.Tag as DemogVars).ParentID);
                            if (ThemeManager.Instance.PieColumnsInformation.Keys.Contains(mapConfigMgr.TreeNodeToDelete.Text))
                            {
                                ThemeManager.Instance.PieColumnsInformation.Remove(mapConfigMgr.TreeNodeToDelete.Text);
                            }
                            if (ThemeManager.Instance.LastPieColumnsInformation.Keys.Contains(mapConfigMgr.TreeNodeToDelete.Text))
                            {
                                ThemeManager.Instance.PieColumnsInformation.Remove(mapConfigMgr.TreeNodeToDelete.Text);
                            }
                            // Removes the node from its parent in the tree and clears the
                            // right-click target.
                            mapConfigMgr.TreeNodeToDelete.Remove();
                            mapConfigMgr.TreeNodeToDelete = null;
                          
                        }
                        else 
                            MessageBox.Show("Parent id is not valid or null", "Confirm delete", MessageBoxButtons.OK);
                    }
            }
        }

        /// <summary>
        /// Removes the first entry whose text matches, ignoring case, and whose DemogVars ParentID
        /// is equal. Errors go to the exception policy.
        /// </summary>
        private void RemoveNode(List<TriStateTreeNode> CurrentFileNode, string treeNodeText, string treeNodeParentID)
        {
            try
            {
                if (CurrentFileNode.Count > 0)
                {
                    if (CurrentFileNode != null)
                    {
                        foreach (TriStateTreeNode node in CurrentFileNode)
                        {
                            DemogVars nodeVarobj = node.Tag as DemogVars;
                            if (node.Text.ToUpper() == treeNodeText.ToUpper() && nodeVarobj.ParentID == treeNodeParentID)
                            {
                                // The loop stops right after Remove, because changing a List
                                // during foreach makes the enumerator throw on its next step.
                                CurrentFileNode.Remove(node);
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
        }
        /// <summary>
        /// Tree-node version of RemoveNode. It removes the first child of CurrentFileNode that
        /// matches treeNodeToDelete by text, ignoring case, and by DemogVars ParentID.
        /// </summary>
        private void RemoveNode(TreeNode CurrentFileNode, TriStateTreeNode treeNodeToDelete)
        {
            try
            {
                if (CurrentFileNode.Nodes.Count > 0)
                {
                    if (CurrentFileNode != null)
                    {
                        foreach (TriStateTreeNode node in CurrentFileNode.Nodes)
                        {
                            DemogVars deletedNodeVarsobj = treeNodeToDelete.Tag as DemogVars;
                            DemogVars currentFileNodeVarsobj = node.Tag as DemogVars;
                            if (node.Text.ToUpper() == treeNodeToDelete.Text.ToUpper() &&
                                deletedNodeVarsobj.ParentID == currentFileNodeVarsobj.ParentID)
                            {
                                CurrentFileNode.Nodes.Remove(node);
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
        }
        /// <summary>
        /// Finds the child of the first root matching the old text and ParentID and rewrites its
        /// DemogVars and text from the event. It returns that node, or null when there is no match
        /// or an error occurs.
        /// </summary>
        private TreeNode UpdateNode(TriStateTreeView treeView, string oldTreeNodeText, ShowCurrentFileFilterDialogEventArgs evnt, string ParentId)
        {
            try
            {
                if (treeView != null)
                {
                    // Only the first root's children are searched. In the current-file tree that
                    // root is LOAN.
                    foreach (TreeNode node in treeView.Nodes[0].Nodes)
                    {
                        if (node.Text.ToUpper() == oldTreeNodeText.ToUpper() && (((DemogVars)node.Tag).ParentID) == ParentId)
                        {
                            ((DemogVars)node.Tag).AggregateExpr = evnt.Filters[0].WHEREClause;
                            ((DemogVars)node.Tag).VarName = evnt.CurrentFileName;
                            ((DemogVars)node.Tag).FieldName = evnt.ColumnVlaue.ToString();
                            ((DemogVars)node.Tag).FilterState = evnt.FilterState;
                            node.Text = evnt.CurrentFileName;

                            return node;
                        }
                    }
                    return null;
                }
                else return null;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                return null;
            }
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Moves the checked nodes into the list, then refreshes the button states.
        /// </summary>
        private void btnLeftOne_Click(object sender, EventArgs e)
        {
            AddNodesOnLeftOneButton();
            UpdateSelectedDataLayers();
        }

        /// <summary>
        /// Refuses when checks span more than one root. Otherwise it offers each root to
        /// AddToListView in order and stops at the first that had checked content.
        /// </summary>
        private void AddNodesOnLeftOneButton()
        {
            // A root counts if it is checked or partly checked. Example: partial checks under two
            // roots show the message and add nothing.
            if (treeViewAvailableDataLayers.Nodes.OfType<TriStateTreeNode>().ToArray()
                .Where(node => node.CheckState != CheckState.Unchecked).Count() > 1)
            {
                MessageBox.Show(
                    "For an accurate comparison, pie charts must be created using layers from the same data subcategory. Please alter your current selection and try again");
                return;
            }

            for (int rootCount = 0; rootCount < treeViewAvailableDataLayers.Nodes.Count; rootCount++)
            {
                var rootSelectedNode = treeViewAvailableDataLayers.Nodes[rootCount] as TriStateTreeNode;

                // AddToListView returns true once it finds checked content, so later roots are not
                // processed.
                bool result = AddToListView(rootSelectedNode);

                if (result)
                {
                    break;
                }

            }
        }

        /// <summary>
        /// The visible "&gt;" button; it does the same as btnLeftOne.
        /// </summary>
        private void btnLeftAll_Click(object sender, EventArgs e)
        {
            AddNodesOnLeftOneButton();
            UpdateSelectedDataLayers();
        }

        private void listBoxSelectedDataLayers_SelectedIndexChanged(object sender, EventArgs e)
        {
            UpdateSelectedDataLayers();
        }

        /// <summary>
        /// Enables Remove, Up and Down by list size and selected position. It also marks the pie
        /// theme as pending in this dialog and remembers the dataset name.
        /// </summary>
        private void UpdateSelectedDataLayers()
        {
            if (listBoxSelectedDataLayers.Items.Count > 0)
            {
                // enable the remvoe button
                btnRightAll.Enabled = true;
                btnRightOne.Enabled = true;
                btnUp.Enabled = true;
                btnDown.Enabled = true;

                // Example with three items: index 0 gives Up off and Down on; index 2 gives Up on
                // and Down off; no selection (-1) leaves both on; a single item turns both off.
                if (listBoxSelectedDataLayers.SelectedIndex == 0)
                {
                    btnUp.Enabled = false;
                    btnDown.Enabled = true;
                }

                if (listBoxSelectedDataLayers.SelectedIndex == listBoxSelectedDataLayers.Items.Count - 1)
                {
                    btnUp.Enabled = true;
                    btnDown.Enabled = false;
                }

                if (listBoxSelectedDataLayers.Items.Count == 1)
                {
                    btnUp.Enabled = false;
                    btnDown.Enabled = false;
                }
            }
            else
            {
                btnRightAll.Enabled = false;
                btnRightOne.Enabled = false;

                btnUp.Enabled = false;
                btnDown.Enabled = false;
            }

            // The dialog state is now unsaved. The close handler and RestorePieChartWizard set
            // ApplyPieTheme back to true.
            ThemeManager.Instance.ApplyPieTheme = false;
            ThemeManager.Instance.IsLastPieThemeDlgOpen = true;
            // Requires a selected dataset; SelectedItem must not be null here.
            lastselectedDataSet = cmbDataset.SelectedItem.ToString();
        }

        /// <summary>
        /// Removes every listed layer: each name is unmarked in the tree, and then the dictionary
        /// and list are emptied.
        /// </summary>
        private void btnRightAll_Click(object sender, EventArgs e)
        {

            Array.ForEach(listBoxSelectedDataLayers.Items.OfType<string>().ToArray(),
                          item => Array.ForEach(treeViewAvailableDataLayers.Nodes.OfType<TriStateTreeNode>().ToArray(),
                                                node => RemoveToListView(node, item.ToString()))
                 );

            ThemeManager.Instance.PieColumnsInformation.Clear();
            listBoxSelectedDataLayers.Items.Clear();
            treeViewAvailableDataLayers.Refresh();
            // Update button states
            UpdateSelectedDataLayers();
        }

        /// <summary>
        /// Removes the selected list entry from the list box and PieColumnsInformation, then
        /// unmarks its tree node. With nothing selected it does nothing.
        /// </summary>
        private void btnRightOne_Click(object sender, EventArgs e)
        {

            var seletedItem = listBoxSelectedDataLayers.SelectedItem;
            if (seletedItem != null)
            {
                listBoxSelectedDataLayers.Items.Remove(seletedItem);
                ThemeManager.Instance.PieColumnsInformation.Remove(seletedItem.ToString());
            }

            if (seletedItem == null)
                return;

            Array.ForEach(treeViewAvailableDataLayers.Nodes.OfType<TriStateTreeNode>().ToArray(),
                          node => RemoveToListView(node, seletedItem.ToString())
                 );
            treeViewAvailableDataLayers.Refresh();
            // Update button states
            UpdateSelectedDataLayers();
        }

        /// <summary>
        /// Reloads the tree for the newly selected dataset after clearing the current selection.
        /// "Current File" builds the LOAN root; any other dataset queries its backslash path.
        /// </summary>
        private void cmbDataset_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The combo text is matched exactly against VarName. With no match, nothing is
            // reloaded, but CList and the button states are still updated.
            var selectedDataset = demogTable.Find(item => item.VarName.Equals(cmbDataset.SelectedItem));

            if (selectedDataset != null)
            {
                if (selectedDataset.VarName == "Current File")
                {
                    ClearList();
                    FillTreePieChartForCurrentFile(null, string.Empty);
                    
                }
                else
                {
                    ClearList();
                    var currentParentID = selectedDataset.ParentID == "" ? selectedDataset.VarName : selectedDataset.ParentID + "\\" + selectedDataset.VarName;
                    FillTreePieChartMapData(null, currentParentID);
                    
                }
            }
            // After a dataset change, later ClearList calls take effect even if Setup passed
            // false.
            CList = true;
            UpdateSelectedDataLayers();
        }

        private void btCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }
        
        /// <summary>
        /// On Cancel, which is also the result when a modal form is closed with the close box, this
        /// session's additions are undone and the dialog is hidden. If an earlier pie configuration
        /// exists, it is flagged to apply again and the settings form restores its wizard.
        /// </summary>
        private void CreatePieChartWizard_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (DialogResult == DialogResult.Cancel)
            {
                CleanHistory();
                this.Hide();
                
                if (ThemeManager.Instance.LastPieColumnsInformation.Count > 0)
                {
                    ThemeManager.Instance.ApplyPieTheme = true;
                    ThemeManager.Instance.MapConfigSetting.RestorePieWizardDialogBox();

                }
            }
        }

        private void btnUp_Click(object sender, EventArgs e)
        {
            if (listBoxSelectedDataLayers.SelectedItem != null)
            {
                int oldIndex = listBoxSelectedDataLayers.SelectedIndex;
                // Index 0 is clamped, so Up on the first item swaps it with itself.
                int newIndex = oldIndex > 0 ? oldIndex - 1 : 0;
                MoveItems(listBoxSelectedDataLayers, oldIndex, newIndex);
            }
        }

        private void btnDown_Click(object sender, EventArgs e)
        {
            if (listBoxSelectedDataLayers.SelectedItem != null)
            {
                int oldIndex = listBoxSelectedDataLayers.SelectedIndex;
                // oldIndex is always below Count, so the next index is used.
                // UpdateSelectedDataLayers turns Down off when the last item is selected.
                int newIndex = oldIndex < listBoxSelectedDataLayers.Items.Count
                              ? oldIndex + 1
                              : listBoxSelectedDataLayers.Items.Count - 1;
                MoveItems(listBoxSelectedDataLayers, oldIndex, newIndex);
            }
        }


        /// <summary>
        /// Accepts only with at least one listed layer. It records whether the layers come from the
        /// current file (1) or a database dataset (0), then closes with OK.
        /// </summary>
        private void btnNext_Click(object sender, EventArgs e)
        {
            if (listBoxSelectedDataLayers.Items.Count > 0)
            {
                if (cmbDataset.SelectedItem.ToString().ToUpper() == "Current File".ToUpper())
                    ThemeManager.Instance.isCurrentFileMapData = 1;
                else
                    ThemeManager.Instance.isCurrentFileMapData = 0;
                // The form is hidden before the result is set. Setting DialogResult ends the modal
                // loop.
                Visible = false;
                DialogResult = DialogResult.OK;
            }
            else
            {
                MessageBox.Show("Please select a layer from Available Data layers:");
                // None keeps the modal dialog open so the user can pick a layer.
                DialogResult = DialogResult.None;
                
            }
        }

        #endregion
    }
}
