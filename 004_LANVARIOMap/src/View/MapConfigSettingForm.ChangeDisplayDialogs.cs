/*
 * Handles the map configuration form's link-label and radio-button events and applies the result
 * of the current-file filter dialog. Link clicks are dispatched by control name either to modal
 * change-display dialogs, which on OK mark the matching setting as Custom, or to data-layer tree
 * pickers that set MapState.CurrentType before showing a tree control.
 * AddNewNodeInCurrentFileNodes later reads that same CurrentType to decide which tree receives a
 * new or renamed current-file node, keeps MapState.treeNodeListForCurrentFileDataSet sorted by
 * text and, when editing, writes the rename to the database through SQLDBManager. Each method
 * catches its exceptions and hands them to the Enterprise Library exception policy instead of
 * letting them propagate.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using MapInfo.Engine;
using MapInfo.Geometry;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Events;
using LANVARIO.Map.Manager;
using DataGridView = System.Windows.Forms.DataGridView;
using Point = System.Drawing.Point;
using TreeView = System.Windows.Forms.TreeView;



namespace LANVARIO.Map.View
{
    public partial class MapConfigSettingForm : BaseForm
    {

        #region CurrentFileDialogEvents
         
        /// <summary>
        /// Applies the current-file filter dialog result in one of two modes. When
        /// _mapConfigManager.TreeNodeToDelete is set the call is an edit: the matching node in the
        /// tree chosen by MapState.CurrentType is renamed, the manager's node and its DemogVars are
        /// overwritten, the database entry is modified and null is returned. Otherwise a new node
        /// with a fresh ParentID is built, added to the shared sorted list, inserted into the
        /// active tree and returned; an empty file name only shows a message and returns null.
        /// </summary>
        private TriStateTreeNode AddNewNodeInCurrentFileNodes(ShowCurrentFileFilterDialogEventArgs evnt)
        {
            // Stays null on the edit path and on an empty name, so callers get null in both cases;
            // if an exception is thrown after construction, the node built so far is still
            // returned.
            TriStateTreeNode treeNode = null;
            try
            {
                // A non-null TreeNodeToDelete selects edit mode. Both the edit and add paths read
                // evnt.Filters[0], so the event must carry at least one filter.
                if (_mapConfigManager.TreeNodeToDelete != null)
                {
                    // The old text and ParentID are read from a clone before TreeNodeToDelete is
                    // renamed below, because UpdateNode and the database call both need the name
                    // as it was before the edit.
                    var nodes = _mapConfigManager.TreeNodeToDelete.Clone() as TreeNode;
                    string nodeText = nodes.Text;

                    // The Tag must hold DemogVars; any other tag makes this cast throw into the
                    // catch block.
                    string parentId = ((DemogVars)nodes.Tag).ParentID;
                    TreeNode currTreeNode = null;
                    // Only the tree tied to the link label that last opened a picker is searched;
                    // a CurrentType matching none of these six values, such as the pie chart,
                    // leaves currTreeNode null.
                    if (MapState.CurrentType == "linkLblSelectALayerThematicOverlay")
                    {
                        currTreeNode = UpdateNode(selectDataLayerOverlayTreeControl.Tree, nodeText, evnt, parentId);
                    }

                    if (MapState.CurrentType == "linkLblSelectALayerDotDensity")
                    {
                        currTreeNode = UpdateNode(TreeControlDotDensity.Tree, nodeText, evnt, parentId);
                    }

                    if (MapState.CurrentType == "linkLblSelectALayerThematicShading")
                    {
                        currTreeNode = UpdateNode(selectDataLayerRangeThemeTreeControl.Tree, nodeText, evnt, parentId);
                    }

                    if (MapState.CurrentType == "linkLblSelectALayerAddDataLabel1")
                    {
                        currTreeNode = UpdateNode(CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree, nodeText, evnt, parentId);
                    }

                    if (MapState.CurrentType == "linkLblSelectALayerAddDataLabel2")
                    {
                        currTreeNode = UpdateNode(CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree, nodeText, evnt, parentId);
                    }

                    if (MapState.CurrentType == "linkLblSelectALayerAddDataLabel3")
                    {
                        currTreeNode = UpdateNode(CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree, nodeText, evnt, parentId);
                    }

                    // UpdateNode has already removed the old entry from the shared list, so
                    // re-adding the renamed node and re-sorting keeps one entry for it, in text
                    // order.
                    if (currTreeNode != null)
                    {
                        MapState.treeNodeListForCurrentFileDataSet.Add(currTreeNode as TriStateTreeNode);
                        // string.CompareTo is culture-sensitive, so this ordering matches the
                        // comparisons used for tree insertion in the add path below.
                        MapState.treeNodeListForCurrentFileDataSet.Sort((t1, t2) => t1.Text.CompareTo(t2.Text));
                    }

                    ((DemogVars)_mapConfigManager.TreeNodeToDelete.Tag).AggregateExpr = evnt.Filters[0].WHEREClause;
                    ((DemogVars)_mapConfigManager.TreeNodeToDelete.Tag).VarName = evnt.CurrentFileName;
                    ((DemogVars)_mapConfigManager.TreeNodeToDelete.Tag).FieldName = evnt.ColumnVlaue.ToString();
                    ((DemogVars)_mapConfigManager.TreeNodeToDelete.Tag).FilterState = evnt.FilterState;
                    // The DemogVars of TreeNodeToDelete are overwritten above and its text renamed
                    // here, apart from whatever node UpdateNode found, so the node held by the
                    // manager reflects the edit even when no tree node matched.
                    _mapConfigManager.TreeNodeToDelete.Text = evnt.CurrentFileName;

                    if (_mapConfigManager.TreeNodeToDelete != null)
                    {
                        // Passes the user id, the old name captured before renaming, the new name
                        // and the string built by GetCurrentNodeString, so the stored current-file
                        // entry is changed from the old name to the new one.
                        SQLDBManager.Instance.DeleteORModifyCurrentFileInDB(MapState.CurrentUser.Id, nodeText,
                            _mapConfigManager.TreeNodeToDelete.Text,
                            "ADDEDCURRENTFILE", GetCurrentNodeString(_mapConfigManager.TreeNodeToDelete), 1);
                    }

                    // Edit mode returns here without clearing TreeNodeToDelete, the column-values
                    // box or the pending filter event, which only the add path resets.
                    return null;
                }

                // A file name is required; when it is empty no node is built and treeNode stays
                // null.
                if (evnt.CurrentFileName != string.Empty)
                {

                    // index is the insert position in the target tree, with -1 meaning append;
                    // count walks the children; flag holds the latest comparison result.
                    int index = -1, count = 0, flag = -1;

                    if (MapState.CurrentType == "linkLblSelectALayerPieChart")
                    {
                        TriStateTreeNode pieChartNode = new TriStateTreeNode(evnt.CurrentFileName, 2, 3) { CheckboxVisible = true };
                    }
                    // New current-file nodes use image indexes 8 and 9, hide their checkbox and
                    // share the MenuStripCurrentFile context menu.
                    treeNode = new TriStateTreeNode(evnt.CurrentFileName, 8, 9);
                    treeNode.CheckboxVisible = false;
                    treeNode.ContextMenuStrip = MenuStripCurrentFile;
                    if (treeNode != null)
                    {
                        // A fresh GUID gives the node a ParentID that UpdateNode and RemoveNode
                        // later match together with the text, so two entries with the same name
                        // can still be told apart.
                        string parentID = Guid.NewGuid().ToString();
                        DemogVars demogVars = new DemogVars();
                        demogVars.ParentID = parentID;
                        // Only the first filter's WHERE clause and table alias are stored on the
                        // node.
                        demogVars.AggregateExpr = evnt.Filters[0].WHEREClause;
                        demogVars.Tables = evnt.Filters[0].TableAlias;
                        demogVars.FieldName = evnt.ColumnVlaue.ToString();
                        demogVars.VarName = evnt.CurrentFileName;
                        demogVars.FilterState = evnt.FilterState;
                        demogVars.IsFromCurrentFile = "1";
                        treeNode.Tag = demogVars;

                        // The node joins the shared list before any tree placement, so it is
                        // listed even when CurrentType matches none of the trees below.
                        MapState.treeNodeListForCurrentFileDataSet.Add(treeNode);
                        MapState.treeNodeListForCurrentFileDataSet.Sort((t1, t2) => t1.Text.CompareTo(t2.Text));
                    }


                    // Each of the following blocks inserts the same node alphabetically among the
                    // children of that tree's last root node.
                    if (MapState.CurrentType == "linkLblSelectALayerThematicOverlay")
                    {
                        index = -1;
                        count = 0;

                        // The first four children (count 0 to 3) are never compared, so the new
                        // node is placed at index 4 or later, before the first later child whose
                        // text compares equal or greater. Example: children A, B, C, D, Apple,
                        // Cherry and new node Banana give flag -1 for Apple and 1 for Cherry, so
                        // index becomes 5. Each child is cast to TriStateTreeNode, so any other
                        // node type here throws.
                        foreach (TriStateTreeNode node in selectDataLayerOverlayTreeControl.Tree.Nodes[selectDataLayerOverlayTreeControl.Tree.Nodes.Count - 1].Nodes)
                        {
                            flag = -1;
                            if (count > 3)
                            {
                                flag = node.Text.CompareTo(treeNode.Text);
                            }

                            if (flag > -1)
                            {
                                index = count;
                                break;
                            }
                            else
                                count++;
                        }

                        // When no later child sorts at or after the new name, or there are four or
                        // fewer children, index stays -1 and the node is appended at the end.
                        if (index > -1)
                        {
                            selectDataLayerOverlayTreeControl.Tree.Nodes[selectDataLayerOverlayTreeControl.Tree.Nodes.Count - 1].Nodes.Insert(index, treeNode);
                        }
                        else
                            selectDataLayerOverlayTreeControl.Tree.Nodes[selectDataLayerOverlayTreeControl.Tree.Nodes.Count - 1].Nodes.Add(treeNode);
                    }

                    // Same alphabetical insertion rule, applied to the last root node of the dot
                    // density tree.
                    if (MapState.CurrentType == "linkLblSelectALayerDotDensity")
                    {
                        index = -1;
                        count = 0;
                        foreach (TriStateTreeNode node in TreeControlDotDensity.Tree.Nodes[TreeControlDotDensity.Tree.Nodes.Count - 1].Nodes)
                        {
                            flag = -1;
                            if (count > 3)
                            {
                                flag = node.Text.CompareTo(treeNode.Text);
                            }

                            if (flag > -1)
                            {
                                index = count;
                                break;
                            }
                            else
                                count++;
                        }

                        if (index > -1)
                        {
                            TreeControlDotDensity.Tree.Nodes[TreeControlDotDensity.Tree.Nodes.Count - 1].Nodes.Insert(index, treeNode);
                        }
                        else
                            TreeControlDotDensity.Tree.Nodes[TreeControlDotDensity.Tree.Nodes.Count - 1].Nodes.Add(treeNode);
                    }

                    // Same insertion rule for the thematic shading tree.
                    if (MapState.CurrentType == "linkLblSelectALayerThematicShading")
                    {
                        index = -1;
                        count = 0;

                        foreach (TriStateTreeNode node in selectDataLayerRangeThemeTreeControl.Tree.Nodes[selectDataLayerRangeThemeTreeControl.Tree.Nodes.Count - 1].Nodes)
                        {
                            flag = -1;
                            if (count > 3)
                            {
                                flag = node.Text.CompareTo(treeNode.Text);
                            }

                            if (flag > -1)
                            {
                                index = count;
                                break;
                            }
                            else
                                count++;
                        }

                        if (index > -1)
                        {
                            selectDataLayerRangeThemeTreeControl.Tree.Nodes[selectDataLayerRangeThemeTreeControl.Tree.Nodes.Count - 1].Nodes.Insert(index, treeNode);
                        }
                        else
                            selectDataLayerRangeThemeTreeControl.Tree.Nodes[selectDataLayerRangeThemeTreeControl.Tree.Nodes.Count - 1].Nodes.Add(treeNode);
                    }

                    // The data label trees belong to the CustomLabelHelper singleton rather than
                    // to this form, but follow the same insertion rule.
                    if (MapState.CurrentType == "linkLblSelectALayerAddDataLabel1")
                    {
                        index = -1;
                        count = 0;

                        foreach (TriStateTreeNode node in CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes[CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes.Count - 1].Nodes)
                        {
                            flag = -1;
                            if (count > 3)
                            {
                                flag = node.Text.CompareTo(treeNode.Text);
                            }

                            if (flag > -1)
                            {
                                index = count;
                                break;
                            }
                            else
                                count++;
                        }

                        if (index > -1)
                        {
                            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes[CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes.Count - 1].Nodes.Insert(index, treeNode);
                        }
                        else
                            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes[CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes.Count - 1].Nodes.Add(treeNode);
                    }

                    // Same insertion rule for the second data label tree.
                    if (MapState.CurrentType == "linkLblSelectALayerAddDataLabel2")
                    {
                        index = -1;
                        count = 0;

                        foreach (TriStateTreeNode node in CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes[CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes.Count - 1].Nodes)
                        {
                            flag = -1;
                            if (count > 3)
                            {
                                flag = node.Text.CompareTo(treeNode.Text);
                            }

                            if (flag > -1)
                            {
                                index = count;
                                break;
                            }
                            else
                                count++;
                        }

                        if (index > -1)
                        {
                            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes[CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes.Count - 1].Nodes.Insert(index, treeNode);
                        }
                        else
                            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes[CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes.Count - 1].Nodes.Add(treeNode);
                    }

                    // Same insertion rule for the third data label tree.
                    if (MapState.CurrentType == "linkLblSelectALayerAddDataLabel3")
                    {
                        index = -1;
                        count = 0;

                        foreach (TriStateTreeNode node in CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes[CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes.Count - 1].Nodes)
                        {
                            flag = -1;
                            if (count > 3)
                            {
                                flag = node.Text.CompareTo(treeNode.Text);
                            }

                            if (flag > -1)
                            {
                                index = count;
                                break;
                            }
                            else
                                count++;
                        }

                        if (index > -1)
                        {
                            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes[CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes.Count - 1].Nodes.Insert(index, treeNode);
                        }
                        else
                            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes[CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes.Count - 1].Nodes.Add(treeNode);
                    }
                    
                    // Clearing the column-values box, the pending filter event and
                    // TreeNodeToDelete means the next call is handled as a new add. Controls looks
                    // the box up by name, so if it is not a direct child the lookup yields null
                    // and this assignment throws into the catch block.
                    CustomLabelHelper.Instance.currentFileMapData.Controls["txtColumnValues"].Text = null;
                    _mapConfigManager.CurrentSelectedLoanFilterEvent = null;
                    _mapConfigManager.TreeNodeToDelete = null;
                }
                else
                {
                    // Empty name: the user is prompted and the method returns null.
                    MessageBox.Show("Please enter Column values");
                }
            }
            catch (Exception ex)
            {
                // After the policy handles the exception, the method returns whatever treeNode
                // holds at that point.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return treeNode;
        }


        #region PrivateFunctions

        /// <summary>
        /// Among the children of the tree's fourth root node, finds the node whose text matches
        /// oldTreeNodeText case-insensitively and whose DemogVars.ParentID equals ParentId. On a
        /// match it removes the old entry from MapState.treeNodeListForCurrentFileDataSet, rewrites
        /// the node's DemogVars and text from the dialog result, and returns the node. Otherwise,
        /// or on any exception, it returns null.
        /// </summary>
        private TreeNode UpdateNode(TriStateTreeView treeView, string oldTreeNodeText, ShowCurrentFileFilterDialogEventArgs evnt, string ParentId)
        {
            try
            {
                // Nodes[3] is indexed only when more than three root nodes exist; a null tree or a
                // shorter tree returns null.
                if (treeView != null && treeView.Nodes.Count > 3)
                {
                    foreach (TreeNode node in treeView.Nodes[3].Nodes)
                    {
                        // Both sides are upper-cased, so the name match ignores case. The ParentID
                        // must also match, so a node with the same name from a different entry is
                        // left alone.
                        if (node.Text.ToUpper() == oldTreeNodeText.ToUpper() && ((DemogVars)node.Tag).ParentID == ParentId)
                        {

                            // The shared list entry is removed under its old name before the text
                            // changes; the caller then re-adds the returned node and re-sorts the
                            // list.
                            RemoveNode(MapState.treeNodeListForCurrentFileDataSet, oldTreeNodeText, ParentId);                          
                            ((DemogVars)node.Tag).AggregateExpr = evnt.Filters[0].WHEREClause;
                            ((DemogVars)node.Tag).VarName = evnt.CurrentFileName;
                            ((DemogVars)node.Tag).FieldName = evnt.ColumnVlaue.ToString();
                            ((DemogVars)node.Tag).FilterState = evnt.FilterState;
                            node.Text = evnt.CurrentFileName;

                            // Returns on the first match, so at most one node is updated per call.
                            return node;
                        }
                    }
                }
                return null;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                return null;
            }
        }

        #endregion


        #endregion

        /// <summary>
        /// The current file, user-defined assessment and custom area buttons call
        /// SetMapView(false). The four geographic buttons reload the custom area tree for the
        /// derived area type. Any other sender name matches no case and does nothing.
        /// </summary>
        private void RadioButton_CheckedChanged(Object sender, EventArgs e)
        {
            try
            {
                Logger.Write(String.Format("{0}.{1}",
                                           MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                // Derives the area type from whichever area radio button is checked. If none of
                // them is checked, it falls back to Tract.
                AreaType areaType = (AreaType)(radioBtnCensusTract.Checked
                              ? AreaType.Tract
                              : (radioBtnCountry.Checked
                                     ? AreaType.County
                                     : (radioBtnMSA.Checked
                                            ? AreaType.MSA
                                            : (radioBtnState.Checked
                                                   ? AreaType.State
                                                   : AreaType.Tract))));

                // The sender's name only chooses the branch; the area type comes from the checked
                // states computed above. A sender that is not a RadioButton gives null here and
                // throws into the catch block.
                switch ((sender as RadioButton).Name)
                {
                    case "radioBtnCurrentFile":
                        {
                            SetMapView(false);
                        }
                        break;
                    case "radioBtnUserDefineAssessment":
                        {
                            SetMapView(false);
                        }
                        break;
                    case "radioBtnCustomArea":
                        {
                            SetMapView(false);
                        }
                        break;
                    case "radioBtnCensusTract":
                        {
                            // All four geographic cases make the same call, so the area passed
                            // depends only on which button is currently checked, not on which one
                            // raised the event.
                            _mapConfigManager.SelectCustomAreasTree(customAreaTreeControl.Tree, (AreaType)areaType);
                        }
                        break;
                    case "radioBtnCountry":
                        {
                            _mapConfigManager.SelectCustomAreasTree(customAreaTreeControl.Tree, (AreaType)areaType);
                        }
                        break;
                    case "radioBtnMSA":
                        {
                            _mapConfigManager.SelectCustomAreasTree(customAreaTreeControl.Tree, (AreaType)areaType);
                        }
                        break;
                    case "radioBtnState":
                        {
                            _mapConfigManager.SelectCustomAreasTree(customAreaTreeControl.Tree, (AreaType)areaType);
                        }
                        break;

                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Routes every link label click by control name to a change-display dialog or a data-layer
        /// tree picker, showing a wait cursor while the handler runs.
        /// </summary>
        private void LinkButton_Click(Object sender, EventArgs e)
        {
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            try
            {
                Logger.Write(String.Format("{0}.{1}",
                                           MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // Names without a case, including radioBtnCurrentFile, do nothing.
                switch ((sender as LinkLabel).Name)
                {
                    case "linkLblChangeAssArea":
                        {
                            ShowAssessmentAreaListDialog();
                        }
                        break;
                    case "linkLblSelectYourArea":
                        {
                            ShowCustomAreaListDialog();
                        }
                        break;
                    case "linkLblSelectALayerThematicShading":
                        {
                            ShowRangeThemeMapDataLayerDialog();
                        }
                        break;
                    case "linkLblSelectALayerThematicOverlay":
                        {
                            ShowOverlayThemeMapDataLayerDialog();
                        }
                        break;
                    case "linkLblSelectALayerDotDensity":
                        {
                            ShowDotDensityThemeMapDataLayerDialog();
                        }
                        break;
                    case "linkLblSelectALayerPieChart":
                        {
                            OpenPieWizardDialogBox();
                        }
                        break;
                    case "linkLblSelectALayerAddDataLabel1":
                        {
                            ShowDataLabel1MapDataLayerDialog();
                        }
                        break;
                    case "linkLblSelectALayerAddDataLabel2":
                        {
                            ShowDataLabel2MapDataLayerDialog();
                        }
                        break;
                    case "linkLblSelectALayerAddDataLabel3":
                        {
                            ShowDataLabel3MapDataLayerDialog();
                        }
                        break;
                    case "linkLblChgDispThematicShading":
                        {
                            ShowRangeThemeChangeDisplayDialog();
                        }
                        break;
                    case "linkLblChgDispAddLayerLabel1":
                        {
                            ShowDataLabelChangeDisplayDialog();
                        }
                        break;
                    case "linkLblChgDispPieChart":
                        {
                            ShowPieThemeChangeDisplayDialog();
                        }
                        break;
                    case "linkLblChgDispDotDensity":
                        {
                            ShowDotDensityThemeChangeDisplayDialog();
                        }
                        break;
                    case "linkLblChgDispThematicOverlay":
                        {
                            ShowOverlayThemeChangeDisplayDialog();
                        }
                        break;
                    case "radioBtnCurrentFile":
                        break;
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // Restoring the cursor in finally returns it to the default even after an
                // exception.
                Cursor.Current = System.Windows.Forms.Cursors.Default;
            }
        }

        /// <summary>
        /// Creates a new modal overlay settings dialog on each call and stores it in the shared
        /// field. Only OK changes state: the theme name and label become Custom and the overlay
        /// apply preference becomes OverlayChangeDisplay. Any other result leaves everything
        /// unchanged.
        /// </summary>
        private void ShowOverlayThemeChangeDisplayDialog()
        {
            try
            {
                _mapConfigSettingModifyRangeOverlayDialog = new ModifyRange_OverLaySettings(ThemeType.Overlay);
                if (DialogResult.OK == _mapConfigSettingModifyRangeOverlayDialog.ShowDialog())
                {
                    ThemeManager.Instance.ApplyThemeName = "Custom";
                    lblChangeDispSettingThematicOverlay.Text = "Current: Custom";
                    ThemeManager.Instance.IsModifyOverlayApply = ThemeOverlayApplyPrefrence.OverlayChangeDisplay;
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// On OK, marks dot density as customised through its label and its ThemeManager
        /// preference. Unlike the overlay and range handlers, it leaves ApplyThemeName unchanged.
        /// </summary>
        private void ShowDotDensityThemeChangeDisplayDialog()
        {
            try
            {
                _dotDensitySetting = new DotDensityChangeSetting();
                if (DialogResult.OK == _dotDensitySetting.ShowDialog())
                {
                    lblChangeDispSettingDotDensity.Text = "Current: Custom";
                    ThemeManager.Instance.IsDotDensityDialogApply = DotDensityPrefrence.ChangeDisplay;
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Same pattern for the pie chart: a new dialog is created on each call, and on OK the
        /// label and the pie apply preference are set.
        /// </summary>
        private void ShowPieThemeChangeDisplayDialog()
        {
            try
            {
                _pieChartSetting = new PIEChartChangeSetting();
                if (DialogResult.OK == _pieChartSetting.ShowDialog())
                {
                    lblChangeDispSettingPieChart.Text = "Current: Custom";
                    ThemeManager.Instance.IsModifyPieApply = PieApplyPrefrence.ChangeDisplay;
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// The style dialog is opened through CustomLabelHelper with its current data label font. A
        /// true result only updates the label text; no ThemeManager preference is set here.
        /// </summary>
        private void ShowDataLabelChangeDisplayDialog()
        {
            try
            {
                if(CustomLabelHelper.Instance.OpenDataLabelStyleDialog(CustomLabelHelper.Instance.DataLabelFont, DataLabelApplyPrefrence.Default))
                {
                    lblChangeDispSettingAddDataLabel1.Text = "Current: Custom";
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }


        /// <summary>
        /// Range counterpart of the overlay handler. It reuses the same dialog field with
        /// ThemeType.Range, and on OK sets the theme name, the shading label and the range apply
        /// preference.
        /// </summary>
        private void ShowRangeThemeChangeDisplayDialog()
        {
            try
            {
                _mapConfigSettingModifyRangeOverlayDialog = new ModifyRange_OverLaySettings(ThemeType.Range);
                if (DialogResult.OK == _mapConfigSettingModifyRangeOverlayDialog.ShowDialog())
                {
                    ThemeManager.Instance.ApplyThemeName = "Custom";
                    lblChangeDispSettingThematicShading.Text = "Current: Custom";
                    ThemeManager.Instance.IsModifyThemeApply = ThemeShadingApplyPrefrence.RangeChangeDisplay;
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Opens the tree picker for the third data label. Setting MapState.CurrentType here is
        /// what later lets AddNewNodeInCurrentFileNodes and UpdateNode target this tree. The
        /// control is added to panel1 once, placed 15 pixels below its link label, reloaded, and
        /// shown with the cached selection restored.
        /// </summary>
        private void ShowDataLabel3MapDataLayerDialog()
        {
            try
            {
                CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.CheckBoxes = false;
                MapState.CurrentType = "linkLblSelectALayerAddDataLabel3";
                // The Contains check stops repeated clicks from adding the same control to panel1
                // again.
                if (!panel1.Controls.Contains(CustomLabelHelper.Instance.TreeControlSelectDataLabel3))
                {
                    panel1.Controls.Add(CustomLabelHelper.Instance.TreeControlSelectDataLabel3);
                }
                SetMapDataSettings(CustomLabelHelper.Instance.TreeControlSelectDataLabel3);
                // The link label's location is relative to the group box, so the group box
                // location is added to get panel1 coordinates. For example, a group box at (10,
                // 200) and a link at (20, 40) put the tree at (30, 255).
                CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Location = new Point(grpBoxAddDataLabels.Location.X + linkLblSelectALayerAddDataLabel3.Location.X,
                    grpBoxAddDataLabels.Location.Y + linkLblSelectALayerAddDataLabel3.Location.Y + 15);
                // The root nodes are reloaded on every open, before the selection is restored.
                CustomLabelHelper.Instance.LoadMapDataRootTreeView(CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree, string.Empty);
                // CheckSelectDataLabel3Node is called only while no node is cached.
                if (_treeNodeSelectDataLabel3 == null)
                {                   
                    CheckSelectDataLabel3Node();
                }

                // When the cached node is still null but the tree already has a selection, this
                // assignment clears that selection.
                if (_treeNodeSelectDataLabel3 != null || CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.SelectedNode != null)
                {
                    CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.SelectedNode = _treeNodeSelectDataLabel3;
                }
                // Records the open picker under the same name as its link label.
                _currentOpenMapDataWindow = "linkLblSelectALayerAddDataLabel3";

                CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Show();
                // Scrolls panel1 so the picker is brought into view even if it sits outside the
                // visible area.
                panel1.ScrollControlIntoView(CustomLabelHelper.Instance.TreeControlSelectDataLabel3);

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Same steps as the third data label picker, applied to the second tree, its link label
        /// and its cached node.
        /// </summary>
        private void ShowDataLabel2MapDataLayerDialog()
        {
            try
            {
                CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.CheckBoxes = false;
                MapState.CurrentType = "linkLblSelectALayerAddDataLabel2";
                if (!panel1.Controls.Contains(CustomLabelHelper.Instance.TreeControlSelectDataLabel2))
                {
                    panel1.Controls.Add(CustomLabelHelper.Instance.TreeControlSelectDataLabel2);
                }
                SetMapDataSettings(CustomLabelHelper.Instance.TreeControlSelectDataLabel2);
                CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Location = new Point(grpBoxAddDataLabels.Location.X + linkLblSelectALayerAddDataLabel2.Location.X,
                    grpBoxAddDataLabels.Location.Y + linkLblSelectALayerAddDataLabel2.Location.Y + 15);
                CustomLabelHelper.Instance.LoadMapDataRootTreeView(CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree, string.Empty);
                if (_treeNodeSelectDataLabel2 == null)
                {                   
                    CheckSelectDataLabel2Node();
                }

                if (_treeNodeSelectDataLabel2 != null || CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.SelectedNode != null)
                {
                    CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.SelectedNode = _treeNodeSelectDataLabel2;
                }
                _currentOpenMapDataWindow = "linkLblSelectALayerAddDataLabel2";

                CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Show();
                panel1.ScrollControlIntoView(CustomLabelHelper.Instance.TreeControlSelectDataLabel2);

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Same steps again for the first data label tree, its link label and its cached node.
        /// </summary>
        private void ShowDataLabel1MapDataLayerDialog()
        {
            try
            {
                CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.CheckBoxes = false;
                MapState.CurrentType = "linkLblSelectALayerAddDataLabel1";
                if (!panel1.Controls.Contains(CustomLabelHelper.Instance.TreeControlSelectDataLabel1))
                {
                    panel1.Controls.Add(CustomLabelHelper.Instance.TreeControlSelectDataLabel1);
                }
                SetMapDataSettings(CustomLabelHelper.Instance.TreeControlSelectDataLabel1);
                CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Location = new Point(grpBoxAddDataLabels.Location.X + linkLblSelectALayerAddDataLabel1.Location.X,
                    grpBoxAddDataLabels.Location.Y + linkLblSelectALayerAddDataLabel1.Location.Y + 15);
                CustomLabelHelper.Instance.LoadMapDataRootTreeView(CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree, string.Empty);
                if (_treeNodeSelectDataLabel1 == null)
                {                   
                    CheckSelectDataLabel1Node();
                }

                if (_treeNodeSelectDataLabel1 != null || CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.SelectedNode != null)
                {
                    CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.SelectedNode = _treeNodeSelectDataLabel1;
                }
                _currentOpenMapDataWindow = "linkLblSelectALayerAddDataLabel1";

                CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Show();
                panel1.ScrollControlIntoView(CustomLabelHelper.Instance.TreeControlSelectDataLabel1);

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
    }


}
