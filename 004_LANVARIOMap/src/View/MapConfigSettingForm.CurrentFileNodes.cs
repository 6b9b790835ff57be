/*
 * Manages user-added "current file" entries in the map configuration form's tri-state data trees,
 * plus name checks for the saved-map tree and a few option toggles. A left click on "Add New"
 * raises the filter dialog through the map control, checks that the name is unique, adds a node
 * and stores its DemogVars tag as XML in the user's settings under "ADDEDCURRENTFILE".
 * LoadCurrentFileNode reads rows under that same key and rebuilds the entries, so the save and
 * load keys must stay equal. A right click records the node in _mapConfigManager.TreeNodeToDelete,
 * and the modify menu item reads it from there to reopen the dialog prefilled. Other members
 * validate folder, map and print layout names against sibling nodes and saved items, reselect the
 * last thematic shading variable, and reset or hide the trees.
 */
using Microsoft.VisualBasic;
using MapInfo.Windows.Dialogs;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Events;
using LANVARIO.Map.Manager;
using LANVARIO.Map.Properties;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.IO;
using MapInfo.Data;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using WKFS.Wiz.Context;
using System.Collections.ObjectModel;
using LANVARIO.Map.View;

namespace LANVARIO.Map.View
{
    #region TreeViewStack

    #region CurrentFileNodeClass

    public partial class MapConfigSettingForm : BaseForm
    {
        #region Private Method

        /// <summary>
        /// Removes the first child of CurrentFileNodes whose text matches treeNodeToDelete's text,
        /// ignoring case, and whose DemogVars ParentID is equal. Text alone is not enough, because
        /// the same name can appear under different parents. Both tags must be DemogVars. Any
        /// exception is passed to the "ExceptionPolicy" handler instead of reaching the caller.
        /// </summary>
        private void RemoveNode(TreeNode CurrentFileNodes, TriStateTreeNode treeNodeToDelete)
        {
            try
            {
                foreach (TriStateTreeNode node in CurrentFileNodes.Nodes)
                {
                    DemogVars thematicShadingTreeTag = treeNodeToDelete.Tag as DemogVars;
                    DemogVars thematicShadingCurrentFileTag = node.Tag as DemogVars;
                    if (node.Text.ToUpper() == treeNodeToDelete.Text.ToUpper() && thematicShadingTreeTag.ParentID == thematicShadingCurrentFileTag.ParentID)
                    {
                        CurrentFileNodes.Nodes.Remove(node);
                        // The loop must stop right after Remove, because continuing a foreach over
                        // a collection that has just changed would throw.
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Clears the current-file entries from six tree controls, then sets every IsCurrentFile*
        /// flag on the manager to 0, so the manager no longer treats any theme as using a current
        /// file.
        /// </summary>
        public void DeleteAllCurrentFileNodes()
        {
            try
            {
                // RemoveCurrentFileNodes is called only when a tree has more than four root nodes.
                // It is called a second time if the last root node still has more than four
                // children afterwards. For example, a tree with five roots is processed, while a
                // tree with exactly four is skipped. The same pattern repeats for each of the five
                // trees below.
                if (this.TreeControlDotDensity.Tree.Nodes.Count > 4)
                {
                    RemoveCurrentFileNodes(this.TreeControlDotDensity);
                    if (this.TreeControlDotDensity.Tree.Nodes[this.TreeControlDotDensity.Tree.Nodes.Count - 1].Nodes.Count > 4)
                    {
                        RemoveCurrentFileNodes(this.TreeControlDotDensity);
                    }
                }
                if (this.selectDataLayerRangeThemeTreeControl.Tree.Nodes.Count > 4)
                {
                    RemoveCurrentFileNodes(this.selectDataLayerRangeThemeTreeControl);
                    if (this.selectDataLayerRangeThemeTreeControl.Tree.Nodes[this.selectDataLayerRangeThemeTreeControl.Tree.Nodes.Count - 1].Nodes.Count > 4)
                    {
                        RemoveCurrentFileNodes(this.selectDataLayerRangeThemeTreeControl);
                    }
                }

                if (this.selectDataLayerOverlayTreeControl.Tree.Nodes.Count > 4)
                {
                    RemoveCurrentFileNodes(this.selectDataLayerOverlayTreeControl);
                    if (this.selectDataLayerOverlayTreeControl.Tree.Nodes[this.selectDataLayerOverlayTreeControl.Tree.Nodes.Count - 1].Nodes.Count > 4)
                    {
                        RemoveCurrentFileNodes(this.selectDataLayerOverlayTreeControl);
                    }
                }
                if (CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes.Count > 4)
                {
                    RemoveCurrentFileNodes(CustomLabelHelper.Instance.TreeControlSelectDataLabel1);
                    if (CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes[CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes.Count - 1].Nodes.Count > 4)
                    {
                        RemoveCurrentFileNodes(CustomLabelHelper.Instance.TreeControlSelectDataLabel1);
                    }
                }
                if (CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes.Count > 4)
                {
                    RemoveCurrentFileNodes(CustomLabelHelper.Instance.TreeControlSelectDataLabel2);
                    if (CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes[CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes.Count - 1].Nodes.Count > 4)
                    {
                        RemoveCurrentFileNodes(CustomLabelHelper.Instance.TreeControlSelectDataLabel2);
                    }
                }
                if (CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes.Count > 4)
                {
                    RemoveCurrentFileNodes(CustomLabelHelper.Instance.TreeControlSelectDataLabel3);
                    if (CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes[CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes.Count - 1].Nodes.Count > 4)
                    {
                        RemoveCurrentFileNodes(CustomLabelHelper.Instance.TreeControlSelectDataLabel3);
                    }
                }


                _mapConfigManager.IsCurrentFileThematicShading = 0;
                _mapConfigManager.IsCurrentFileThematicOverlay = 0;
                _mapConfigManager.IsCurrentFileDotDensity = 0;
                _mapConfigManager.IsCurrentFileThematicDataLabel1 = 0;
                _mapConfigManager.IsCurrentFileThematicDataLabel2 = 0;
                _mapConfigManager.IsCurrentFileThematicDataLabel3 = 0;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Both manager fields are cleared on every click, so a left click never leaves a stale
        /// target for the modify menu.
        /// </summary>
        private void Tree_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            try
            {
                _mapConfigManager.CurrentSelectedLoanFilterEvent = null;
                _mapConfigManager.TreeNodeToDelete = null;
                if (e.Button == MouseButtons.Right)
                {
                    // A right click only records the node. modifyToolStripMenuItem_Click later
                    // reads it as the entry to edit.
                    _mapConfigManager.TreeNodeToDelete = (e.Node as TriStateTreeNode);
                }
                else if (e.Button == MouseButtons.Left && e.Node.Text == "Add New")
                {
                    ShowCurrentFileFilterDialogEventArgs newNodeEvent = new ShowCurrentFileFilterDialogEventArgs();
                    ThemeManager.Instance.MapControl.OnShowCurrentFileFilterDialogHandler(newNodeEvent);
                    if (newNodeEvent.IsOK)
                    {
                        // The empty old name and the mode 0 mark this as a new entry. The modify
                        // path passes the original name and 1 instead. A clash shows a message and
                        // returns before any node is added.
                        if (ThemeManager.Instance.MapControl.CurrentFileNameExist(string.Empty, newNodeEvent.CurrentFileName, MapState.treeNodeListForCurrentFileDataSet, 0))
                        {
                            MessageBox.Show("Current File name already exists. Please enter a unique file name.");
                            return;
                        }

                        // The new node is kept in MapState.CurrentSelectedNode and is persisted
                        // only when AddNewNodeInCurrentFileNodes returns a node.
                        MapState.CurrentSelectedNode = AddNewNodeInCurrentFileNodes(newNodeEvent);
                        if (MapState.CurrentSelectedNode != null)
                        {
                            SaveCurrentAddedNode(MapState.CurrentSelectedNode);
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
        /// Persists one added entry as XML under the "ADDEDCURRENTFILE" key, using the node text as
        /// the item name. Nothing is saved when MapState.treeNodeListForCurrentFileDataSet is null
        /// or empty, or when serialization yields an empty string.
        /// </summary>
        private void SaveCurrentAddedNode(TriStateTreeNode node)
        {
            if (MapState.treeNodeListForCurrentFileDataSet != null && MapState.treeNodeListForCurrentFileDataSet.Count > 0)
            {
                string xml = string.Empty;
                xml = GetCurrentNodeString(node);
                if (!string.IsNullOrEmpty(xml))
                {
                    SQLDBManager.Instance.SaveUsersSettings(xml, MapState.CurrentUser.Id, "ADDEDCURRENTFILE", node.Text, 0);
                }
            }
        }

        /// <summary>
        /// Serializes the node's DemogVars tag with XmlSerializer and converts the bytes through
        /// MapState.UTF8ByteArrayToString. A null tag returns an empty string. A tag of any other
        /// type makes the hard cast throw InvalidCastException.
        /// </summary>
        private string GetCurrentNodeString(TriStateTreeNode node)
        {
            string xml = string.Empty;
            if (node.Tag != null)
            {
                DemogVars currentNodeDemogVar = (DemogVars)node.Tag;
                using (MemoryStream stream = new MemoryStream())
                {
                    XmlSerializer serializer = new XmlSerializer(typeof(DemogVars));
                    serializer.Serialize(stream, currentNodeDemogVar);
                    // ToArray copies the whole buffer whatever the stream position is, so the
                    // Flush and Close that follow do not affect the result.
                    xml = MapState.UTF8ByteArrayToString(stream.ToArray());
                    stream.Flush();
                    stream.Close();
                }
            }

            return xml;
        }

        /// <summary>
        /// Rebuilds the saved current-file entries for MapState.CurrentUser. The first column of
        /// each row returned for "ADDEDCURRENTFILE" is read as one serialized DemogVars, and
        /// AddThemeCurrentFile is called for it. Empty rows are skipped. There is no catch here, so
        /// XML that cannot be deserialized throws out of this method, and later rows are not
        /// loaded.
        /// </summary>
        public void LoadCurrentFileNode()
        {
            string userXml = string.Empty;
            DemogVars currentFileDemogVar = null;

            DataTable dtCurrentFiles = null;
            dtCurrentFiles = SQLDBManager.Instance.GetUserSettings(MapState.CurrentUser.Id, "ADDEDCURRENTFILE");

            if (dtCurrentFiles != null && dtCurrentFiles.Rows.Count > 0)
            {
                for (int currentFiles = 0; currentFiles < dtCurrentFiles.Rows.Count; currentFiles++)
                {
                    userXml = dtCurrentFiles.Rows[currentFiles][0].ToString();

                    if (!string.IsNullOrEmpty(userXml))
                    {
                        // The "&#x1" text is removed before parsing, because XmlSerializer rejects
                        // that character reference in XML 1.0.
                        userXml = userXml.Replace("&#x1", ""); //Replace for invalid characters in xml string.
                        // The reset keeps a value from the previous row from being added again.
                        currentFileDemogVar = null;
                        using (MemoryStream stream = new MemoryStream(MapState.StringToUTF8ByteArray(userXml)))
                        {
                            XmlSerializer serializer = new XmlSerializer(typeof(DemogVars));
                            currentFileDemogVar = (DemogVars)serializer.Deserialize(stream);
                            stream.Flush();
                            stream.Close();
                        }
                        if (currentFileDemogVar != null)
                        {
                            AddThemeCurrentFile(currentFileDemogVar);
                        }

                    }
                }
            }
        }

        /// <summary>
        /// Shows the shared currentFileMapData panel next to the tree view that raised the event. A
        /// sender that is not a TriStateTreeView does nothing. The panel is added to Panel1 only if
        /// it is not there yet, which avoids adding it twice. It is placed 20 pixels right and 20
        /// pixels down from the sender's parent, and it takes the back color of the assessment area
        /// tree.
        /// </summary>
        public void DisplayLoansForTesting(object sender)
        {
            try
            {
                TriStateTreeView selectedTreeNode = sender as TriStateTreeView;

                if (selectedTreeNode != null)
                {
                    if (!splitContainerMapSettings.Panel1.Controls.Contains(CustomLabelHelper.Instance.currentFileMapData))
                    {
                        splitContainerMapSettings.Panel1.Controls.Add(CustomLabelHelper.Instance.currentFileMapData);
                    }

                    int xlocation = selectedTreeNode.Parent.Location.X;
                    int ylocation = selectedTreeNode.Parent.Location.Y;

                    CustomLabelHelper.Instance.currentFileMapData.Location = new Point(xlocation + 20, ylocation + 20);

                    CustomLabelHelper.Instance.currentFileMapData.BackColor = assessmentAreaTreeControl.BackColor;

                    if (CustomLabelHelper.Instance.currentFileMapData.Controls["lblColumnValues"] != null)
                    {
                        // lblColumnValues goes 10 pixels below the bottom of the panel's tree,
                        // which is the tree's Y position plus its height.
                        CustomLabelHelper.Instance.currentFileMapData.Controls["lblColumnValues"].Location = new Point(CustomLabelHelper.Instance.currentFileMapData.Tree.Location.X, CustomLabelHelper.Instance.currentFileMapData.Tree.Height + CustomLabelHelper.Instance.currentFileMapData.Tree.Location.Y + 10);
                    }
                    if (CustomLabelHelper.Instance.currentFileMapData.Controls["cmbColValues"] != null)
                    {
                        // The next three controls are stacked under the control at index 5, at
                        // offsets of 20, 50 and 70. For example, if that control is at Y=100, the
                        // combo box goes to Y=120, the name label to 150 and the text box to 170.
                        // If the panel has fewer than six controls, the index throws and the
                        // exception goes to the handler.
                        CustomLabelHelper.Instance.currentFileMapData.Controls["cmbColValues"].Location = new Point(CustomLabelHelper.Instance.currentFileMapData.Controls[5].Location.X, CustomLabelHelper.Instance.currentFileMapData.Controls[5].Location.Y + 20);
                    }
                    if (CustomLabelHelper.Instance.currentFileMapData.Controls["lblCurrentFileName"] != null)
                    {
                        CustomLabelHelper.Instance.currentFileMapData.Controls["lblCurrentFileName"].Location = new Point(CustomLabelHelper.Instance.currentFileMapData.Controls[5].Location.X, CustomLabelHelper.Instance.currentFileMapData.Controls[5].Location.Y + 50);
                    }
                    if (CustomLabelHelper.Instance.currentFileMapData.Controls["txtColumnValues"] != null)
                    {
                        CustomLabelHelper.Instance.currentFileMapData.Controls["txtColumnValues"].Location = new Point(CustomLabelHelper.Instance.currentFileMapData.Controls[5].Location.X, CustomLabelHelper.Instance.currentFileMapData.Controls[5].Location.Y + 70);
                    }

                    // The filter is refreshed before BringToFront and Show, so the panel appears
                    // with its current content, drawn above its siblings in Panel1.
                    _mapConfigManager.SimpleCurrentFileFilter(CustomLabelHelper.Instance.currentFileMapData, null);

                    CustomLabelHelper.Instance.currentFileMapData.BringToFront();
                    CustomLabelHelper.Instance.currentFileMapData.Show();
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Reopens the filter dialog for the node recorded by the last right click, prefilled from
        /// its DemogVars tag: the WHERE clause, the tables and the filter state. A FieldName of
        /// "COUNT" in any case selects the Count column value, and any other name selects Amount.
        /// </summary>
        private void modifyToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (_mapConfigManager.TreeNodeToDelete != null)
            {
                DemogVars currentNodeDemogVar = _mapConfigManager.TreeNodeToDelete.Tag as DemogVars;

                if (currentNodeDemogVar != null)
                {
                    ShowCurrentFileFilterDialogEventArgs newNodeEvent = new ShowCurrentFileFilterDialogEventArgs();
                    Filter filter = new Filter();
                    filter.WHEREClause = currentNodeDemogVar.AggregateExpr;
                    filter.TableAlias = currentNodeDemogVar.Tables;
                    newNodeEvent.Filters = new Collection<Filter>();
                    newNodeEvent.Filters.Add(filter);
                    newNodeEvent.FilterState = currentNodeDemogVar.FilterState;
                    if (currentNodeDemogVar.FieldName.ToUpper() == "COUNT")
                    {
                        newNodeEvent.ColumnVlaue = ColumnValueType.Count;
                    }
                    else
                    {
                        newNodeEvent.ColumnVlaue = ColumnValueType.Amount;
                    }

                    // The original name is kept before the dialog runs, because the dialog may
                    // overwrite CurrentFileName. The name check needs the old name so that it can
                    // tell a rename from a clash.
                    string nodeName = newNodeEvent.CurrentFileName = currentNodeDemogVar.VarName;
                    ThemeManager.Instance.MapControl.OnShowCurrentFileFilterDialogHandler(newNodeEvent);
                    if (newNodeEvent.IsOK)
                    {
                        if (ThemeManager.Instance.MapControl.CurrentFileNameExist(nodeName, newNodeEvent.CurrentFileName, MapState.treeNodeListForCurrentFileDataSet, 1))
                        {
                            MessageBox.Show("Current File name already exists. Please enter a unique file name.");
                            return;
                        }

                        // Unlike the Add New path, the returned node is neither stored in MapState
                        // nor saved through SaveCurrentAddedNode here.
                        AddNewNodeInCurrentFileNodes(newNodeEvent);
                    }
                }
            }
        }

        /// <summary>
        /// Clears the selection in the custom area tree. It repaints seven tree controls and then
        /// hides all eight, including the three label trees owned by CustomLabelHelper.
        /// </summary>
        public void HideTreeControls()
        {
            customAreaTreeControl.Tree.SelectedNode = null;

            selectDataLayerRangeThemeTreeControl.Refresh();
            TreeControlDotDensity.Refresh();
            selectDataLayerOverlayTreeControl.Refresh();
            assessmentAreaTreeControl.Refresh();
            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Refresh();
            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Refresh();
            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Refresh();

            customAreaTreeControl.Hide();
            selectDataLayerRangeThemeTreeControl.Hide();
            TreeControlDotDensity.Hide();
            selectDataLayerOverlayTreeControl.Hide();
            assessmentAreaTreeControl.Hide();
            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Hide();
            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Hide();
            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Hide();
        }
        #endregion Private Method
        #region Save&UpdateInDB Method

        /// <summary>
        /// Creates a saved-map item through a SavedMapManager bound to this form's workspace
        /// manager, and returns whatever integer CreateNewItem gives back.
        /// </summary>
        private int SaveItem(string FullPath, string MapName, SavedMapType ItemType)
        {
            SavedMapManager itemManager = new SavedMapManager();
            itemManager.WorkspaceManager = this._workspaceManager;
            return itemManager.CreateNewItem(FullPath, MapName, ItemType);
        }

        /// <summary>
        /// Looks among ParentNode's direct children for one whose text matches NodeText exactly,
        /// case included, and whose Tag parses as the given SavedMapType. The first such child
        /// decides the result. Its Name is parsed as the ID, unless Name contains
        /// TEMPORARY_NAME_SUFFIX after position 0, in which case the result stays -1. For example,
        /// a child "North" tagged Folder and named "42" gives 42 for Folder and -1 for SavedMap.
        /// Each matching child's Tag must hold an enum name, and its Name must be an integer, or
        /// the parse throws.
        /// </summary>
        private int IsDuplicateNode(TreeNode ParentNode, string NodeText, SavedMapType OperationalNodeType)
        {
            int NodeID = -1;

            TreeNode[] DuplicateNodes = ParentNode.Nodes.Cast<TreeNode>().Where(r => r.Text == NodeText).ToArray();

            if (DuplicateNodes.Length > 0)
            {
                foreach (TreeNode node in DuplicateNodes)
                {
                    if ((SavedMapType)Enum.Parse(typeof(SavedMapType), node.Tag.ToString()) == OperationalNodeType)
                    {
                        if (node.Name.IndexOf(TEMPORARY_NAME_SUFFIX) > 0)
                        {
                            break;
                        }
                        NodeID = int.Parse(node.Name);
                        break;
                    }
                }
            }

            return NodeID;
        }

        /// <summary>
        /// Returns true only when ItemText may be used for a folder, map or print layout under the
        /// target parent. Otherwise it shows a message and returns false. The text "0", "1" or "2"
        /// passed to IsDuplicateItem depends on the type. Any other type leaves all the messages
        /// empty.
        /// </summary>
        private bool IsValidToProceed(TreeNode node, string ItemText, SavedMapType OperationalNodeType)
        {
            string DuplicateExistingItemMessage = string.Empty, InvalidCharMessage = string.Empty, BlankNameMessage = string.Empty, IsFolderOrMap = string.Empty;

            TreeNode ParentNode = node;

            switch (OperationalNodeType)
            {
                case SavedMapType.Folder:
                    DuplicateExistingItemMessage = "Folder, '" + ItemText + "' already exists. Please select another name.";
                    InvalidCharMessage = "Invalid folder name. Cannot have '; : ? / \\ ' , * & ^ %' as part of folder name. Use another name.";
                    BlankNameMessage = "Folder name cannot be blank. Please select another name.";
                    IsFolderOrMap = "0";
                    break;
                case SavedMapType.SavedMap:
                    DuplicateExistingItemMessage = "Map, '" + ItemText + "' already exists. Please select another name.";
                    InvalidCharMessage = "Invalid filename. Cannot have '; : ? / \\ ' , * & ^ %' as part of filename. Use another name.";
                    BlankNameMessage = "Mapname cannot be blank. Please select another name.";
                    IsFolderOrMap = "1";
                    break;
                case SavedMapType.PrintLayout:
                    DuplicateExistingItemMessage = "Print Layout, '" + ItemText + "' already exists. Please select another name.";
                    InvalidCharMessage = "Invalid Print Layout name. Cannot have '; : ? / \\ ' , * & ^ %' as part of Print Layout name. Use another name.";
                    BlankNameMessage = "Print Layout name cannot be blank. Please select another name.";
                    IsFolderOrMap = "2";
                    break;
            }


            SavedMapManager SMM = new SavedMapManager();
            SMM.WorkspaceManager = this._workspaceManager;

            // The blank and invalid-character checks run only outside cut mode. Outside cut mode
            // the parent of node is searched, while in cut mode node itself is the parent that
            // gets checked.
            if (!_isCutSelected)
            {
                if (ItemText == string.Empty)
                {
                    MessageBox.Show(BlankNameMessage, "CRA Wiz® Mapping");
                    return false;
                }

                if (!SMM.IsValidName(ItemText))
                {
                    // node.Text is set to the rejected text before the message, so the tree keeps
                    // what the user typed.
                    node.Text = ItemText;
                    MessageBox.Show(InvalidCharMessage, "CRA Wiz® Mapping");
                    return false;
                }
                ParentNode = node.Parent;
            }

            //Check if duplicate item exists in new map objects
            int DuplicateNodeID = IsDuplicateNode(ParentNode, ItemText, OperationalNodeType);

            // An ID of 0 or less counts as no duplicate, which matches the -1 that IsDuplicateNode
            // returns.
            if (DuplicateNodeID > 0)
            {
                if (_isCutSelected)
                {
                    // In cut mode a clash shows no message. It records the ID in
                    // _nodeIdToOverwrite and returns false, which leaves the next step to the
                    // caller.
                    _nodeIdToOverwrite = DuplicateNodeID;
                    return false;
                }

                // A clash is ignored when the new text equals _OldNodeText apart from case. For
                // example, "North" renamed to "NORTH" passes this check.
                if (_OldNodeText.ToUpper() != ItemText.ToUpper())
                {
                    MessageBox.Show(DuplicateExistingItemMessage, "CRA Wiz® Mapping", MessageBoxButtons.OK);
                    _nodeIdToOverwrite = DuplicateNodeID;
                    node.Text = ItemText;
                    return false;
                }
            }

            //Check if duplicate item exists in existing saved items
            int DuplicateItemID = SMM.IsDuplicateItem(ParentNode, ItemText, IsFolderOrMap);

            if (DuplicateItemID > 0)
            {
                // A new folder whose name matches a saved item is always rejected, whatever the
                // old text is.
                if (this._isNewFolder)
                {
                    node.Text = ItemText;
                    MessageBox.Show(DuplicateExistingItemMessage, "CRA Wiz® Mapping", MessageBoxButtons.OK);
                    return false;
                }

                if (_isCutSelected)
                {
                    _nodeIdToOverwrite = DuplicateItemID;
                    return false;
                }

                if (_OldNodeText.ToUpper() != ItemText.ToUpper())
                {
                    node.Text = ItemText;
                    MessageBox.Show(DuplicateExistingItemMessage, "CRA Wiz® Mapping", MessageBoxButtons.OK);
                    return false;
                }
            }

            return true;
        }
        #endregion Save&UpdateInDB Method
        #region Thematic Shading

        /// <summary>
        /// Reselects _mapConfigManager.LastSelectedThematicShading in the range theme tree. It
        /// returns early when there is no saved selection or no tree. An empty ParentID matches by
        /// name only, and any other ParentID matches by both name and parent.
        /// </summary>
        private void SelectThematicShadingInTree()
        {
            if (_mapConfigManager.LastSelectedThematicShading == null)
            {
                return;
            }
            if (this.selectDataLayerRangeThemeTreeControl == null || this.selectDataLayerRangeThemeTreeControl.Tree == null)
            {
                return;
            }

            string name = _mapConfigManager.LastSelectedThematicShading.VarName;
            string parent = _mapConfigManager.LastSelectedThematicShading.ParentID;
            if (String.IsNullOrEmpty(parent))
            {
                DoSelectThematicShadingInTree(this.selectDataLayerRangeThemeTreeControl.Tree.Nodes, name);
            }
            else
            {
                DoSelectThematicShadingInTree(this.selectDataLayerRangeThemeTreeControl.Tree.Nodes, name, parent);
            }
        }

        /// <summary>
        /// Searches depth-first, parents before children, for the first node whose text equals
        /// name, ignoring case. The match is selected in the tree and cached in
        /// _treeNodeThematicShading. Returning true stops the recursion at every level. Every node
        /// visited must be a TriStateTreeNode, or the foreach cast throws.
        /// </summary>
        private bool DoSelectThematicShadingInTree(TreeNodeCollection treeNodes, string name)
        {
            foreach (TriStateTreeNode node in treeNodes)
            {
                if (String.Compare(node.Text, name, true) == 0)
                {
                    this.selectDataLayerRangeThemeTreeControl.Tree.SelectedNode = node;
                    _treeNodeThematicShading = this.selectDataLayerRangeThemeTreeControl.Tree.SelectedNode as TriStateTreeNode;
                    return true;
                }

                if (node.Nodes != null)
                {
                    if (DoSelectThematicShadingInTree(node.Nodes, name))
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Does the same search as the name-only overload, but also requires the tag's ParentID to
        /// equal parent, ignoring case. Because &amp;&amp; stops early, a node's tag is read only
        /// when its text already matches. That means only nodes with a matching name need a
        /// DemogVars tag.
        /// </summary>
        private bool DoSelectThematicShadingInTree(TreeNodeCollection treeNodes, string name, string parent)
        {
            foreach (TriStateTreeNode node in treeNodes)
            {
                DemogVars tag = node.Tag as DemogVars;
                if (String.Compare(node.Text, name, true) == 0 && String.Compare(tag.ParentID, parent, true) == 0)
                {
                    this.selectDataLayerRangeThemeTreeControl.Tree.SelectedNode = node;
                    _treeNodeThematicShading = this.selectDataLayerRangeThemeTreeControl.Tree.SelectedNode as TriStateTreeNode;
                    return true;
                }

                if (node.Nodes != null)
                {
                    if (DoSelectThematicShadingInTree(node.Nodes, name, parent))
                    {
                        return true;
                    }
                }
            }
            return false;
        }
        #endregion Thematic Shading
        /// <summary>
        /// All geographic breakdown radio buttons share this handler, so any change in the checked
        /// option recomputes the dependent options.
        /// </summary>
        private void GeographicBreakdown_CheckedChanged(object sender, EventArgs e)
        {
            GeographicBreakdownOptionedChanged();
        }

        /// <summary>
        /// When MSA is checked, the user-defined assessment option, its link and its label are
        /// disabled. The current-file option is then selected, unless the custom area option is
        /// checked.
        /// </summary>
        private void GeographicBreakdownOptionedChanged()
        {
            if (this.radioBtnMSA.Checked == true)
            {
                radioBtnUserDefineAssessment.Enabled = false;
                linkLblChangeAssArea.Enabled = false;
                labelCurrent.Enabled = false;
                if (!this.radioBtnCustomArea.Checked)
                {
                    radioBtnCurrentFile.Checked = true;
                }
            }
            else
            {
                radioBtnUserDefineAssessment.Enabled = true;
                linkLblChangeAssArea.Enabled = true;
                labelCurrent.Enabled = true;
                // Otherwise the options are enabled again. The user-defined assessment option is
                // restored only if the saved form state had it selected and the saved breakdown
                // text equals the checked census tract, country or state button, with custom area
                // unchecked. For example, if the saved GeoBreakDownArea equals radioBtnState.Text
                // and State is checked, the option comes back.
                if (CustomLabelHelper.Instance.StateOfForm.DataFileDisplay == "radioBtnUserDefineAssessment")
                {
                    if (this.radioBtnCensusTract.Checked && CustomLabelHelper.Instance.StateOfForm.GeoBreakDownArea == radioBtnCensusTract.Text && !this.radioBtnCustomArea.Checked)
                    {
                        radioBtnUserDefineAssessment.Checked = true;
                    }
                    if (this.radioBtnCountry.Checked && CustomLabelHelper.Instance.StateOfForm.GeoBreakDownArea == radioBtnCountry.Text && !this.radioBtnCustomArea.Checked)
                    {
                        radioBtnUserDefineAssessment.Checked = true;
                    }
                    if (this.radioBtnState.Checked && CustomLabelHelper.Instance.StateOfForm.GeoBreakDownArea == radioBtnState.Text && !this.radioBtnCustomArea.Checked)
                    {
                        radioBtnUserDefineAssessment.Checked = true;
                    }
                }
            }
        }

        /// <summary>
        /// Disposes the components container only when called with disposing true, then passes the
        /// call to the base form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
    #endregion CurrentFileNodeClass

    #endregion TreeViewStack
}
