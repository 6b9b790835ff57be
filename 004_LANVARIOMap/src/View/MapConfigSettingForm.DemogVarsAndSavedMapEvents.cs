/*
 * Keeps the map configuration form in step with the theme and saved-map state held by
 * ThemeManager, CustomLabelHelper, _mapConfigManager and _workspaceManager. The Sync methods copy
 * the current variable selection of each theme kind into its "Current:" label and tooltip, and
 * SetThemeVisibilityLegacy shows or hides theme layers from the stored legacy settings. The
 * saved-maps tree handlers work through shared form fields (_isCutSelected, _nodeToPaste,
 * _nodeNameToHighlight, _isNewFolder, _OldNodeText). A right click stores the clicked node in each
 * context menu item's Tag before any menu handler reads it. Rename and New Folder turn on
 * LabelEdit and start an edit, and AfterLabelEdit saves the result and turns LabelEdit off again.
 * The last region deletes a variable from the current-file lists, the theme trees and the
 * database.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Data.SqlClient;


using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Mapping;
using MapInfo.Mapping.Thematics;
using MapInfo.Styles;
using MapInfo.Windows.Dialogs;



using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;



namespace LANVARIO.Map.View
{
    public partial class MapConfigSettingForm : BaseForm
    {
        #region Sync Demographic details for different theme

        /// <summary>
        /// Each theme kind has its own independent block, so a missing legacy setting or live theme
        /// for one kind does not stop the others. A layer is toggled only when the workspace holds
        /// a legacy entry and ThemeManager also has the live theme, and the stored Visible flag
        /// then decides whether it is shown.
        /// </summary>
        private void SetThemeVisibilityLegacy()
        {
            // Writes a trace entry in the form "DeclaringType.MethodSignature", taken from
            // reflection on the running method; the same line opens most handlers here.
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
            
            // A new layer manager is built over the shared map control for each call and released
            // at the end of the method.
            LANVARIO.Map.Manager.LayerControlManager layerManager = new Map.Manager.LayerControlManager(LANVARIO.Map.Manager.ThemeManager.Instance.MapControl);
            // GetLegacyTheme returns null when the workspace stores no setting of that type, and
            // the null check below then skips that layer.
            LANVARIO.Map.Entities.LegacyTheme currentLegacyTheme = _workspaceManager.GetLegacyTheme(LANVARIO.Map.Entities.LegacyThemeType.RangeSolid);

            // The range shading layer is toggled only when both the stored setting and the live
            // range theme exist.
            if (currentLegacyTheme != null && LANVARIO.Map.Manager.ThemeManager.Instance.GetTheme != null)
            {
                //Range Shading Theme
                layerManager.ShowHideLayer("LANVARIOThemeLayer", currentLegacyTheme.Visible);
            }

            currentLegacyTheme = _workspaceManager.GetLegacyTheme(LANVARIO.Map.Entities.LegacyThemeType.Pie);
            // The pie chart layer follows the same rule, keyed on GetPieTheme.
            if (currentLegacyTheme != null && LANVARIO.Map.Manager.ThemeManager.Instance.GetPieTheme != null)
            {
                //Pie Chart Theme
                layerManager.ShowHideLayer("PieTheme", currentLegacyTheme.Visible);
            }

            currentLegacyTheme = _workspaceManager.GetLegacyTheme(LANVARIO.Map.Entities.LegacyThemeType.DotDensity);
            // The dot density layer is toggled only when a dot density theme is live.
            if (currentLegacyTheme != null && LANVARIO.Map.Manager.ThemeManager.Instance.GetDotDensityTheme != null)
            {
                //Dot Density Theme
                layerManager.ShowHideLayer("LANVARIOTempDotDensityLayer", currentLegacyTheme.Visible);
            }

            currentLegacyTheme = _workspaceManager.GetLegacyTheme(LANVARIO.Map.Entities.LegacyThemeType.DotDensity);
            if (currentLegacyTheme != null && LANVARIO.Map.Manager.ThemeManager.Instance.GetThemeOverlayTheme != null)
            {
                //Thematic Overlay Theme
                layerManager.ShowHideLayer("LANVARIOTempThematicOverlayLayer", currentLegacyTheme.Visible);
            }
            // Only drops the local reference; nothing else holds on to the layer manager here.
            layerManager = null;
        }
        /// <summary>
        /// update lblSelectALayerThematicShading if the selection is changed
        /// </summary>
        private void SyncThematicShadingDemogVars()
        {
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));

            // The assignment runs before the check, so CurrentDemogVars follows the last shading
            // selection even when that selection is null or the theme is not on the map.
            CurrentDemogVars.DemogVars = _mapConfigManager.LastSelectedThematicShading;
            // The label changes only when a selection exists and the range theme is currently
            // drawn; otherwise it keeps whatever text it had before.
            if (_mapConfigManager.LastSelectedThematicShading != null && LANVARIO.Map.Manager.ThemeManager.Instance.rangeThemeShadingOnMap)
            {
                // Names longer than 40 characters are cut to their first 39 plus "...". For
                // example, a 45-character name shows as 39 characters and an ellipsis, while a
                // 40-character name is shown whole.
                if (_mapConfigManager.LastSelectedThematicShading.VarName.Length > 40)
                {
                    lblSelectALayerThematicShading.Text = string.Format("Current: {0}...", _mapConfigManager.LastSelectedThematicShading.VarName.Substring(0, 39));
                }
                else
                {
                    lblSelectALayerThematicShading.Text = string.Format("Current: {0}", _mapConfigManager.LastSelectedThematicShading.VarName);
                }
                // The tooltip always carries the full name, so a shortened label can still be read
                // in full.
                toolTipMapConfigSetting.SetToolTip(lblSelectALayerThematicShading, _mapConfigManager.LastSelectedThematicShading.VarName);
            }
        }

        /// <summary>
        /// update LblSelectALayerPieChart if the selection is changed
        /// </summary>
        private void SyncPieChartDemogVars()
        {
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));

            // Runs only when pie column information has at least one entry; otherwise the label is
            // left as it was.
            if (ThemeManager.Instance.PieColumnsInformation != null && ThemeManager.Instance.PieColumnsInformation.Count > 0)
            {
                // Unlike the other labels, the 40-character limit here counts the "Current: "
                // prefix (9 characters), and the cut adds no ellipsis. For example, a 35-character
                // column text gives 44 characters, which are cut to the first 39, keeping 30
                // characters of the column text.
                lblSelectALayerPieChart.Text = "Current: " + ThemeManager.Instance.GetPieCoulmn();
                if (lblSelectALayerPieChart.Text.Length > 40)
                {
                    lblSelectALayerPieChart.Text = lblSelectALayerPieChart.Text.Substring(0, 39);
                }
                // The tooltip holds the column text without the prefix.
                toolTipMapConfigSetting.SetToolTip(lblSelectALayerPieChart, ThemeManager.Instance.GetPieCoulmn());
            }
        }

        /// <summary>
        /// update LblSelectALayerDotDensity if the selection is changed
        /// </summary>
        private void SyncDotDensityDemogVars()
        {
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));

            // Reads the dot density selection from ThemeManager and uses the same 40/39 truncation
            // as the shading label.
            if (ThemeManager.Instance.DotDensitySelectedLayer != null)
            {
                DemogVars demogInfo = ThemeManager.Instance.DotDensitySelectedLayer;
                if (demogInfo.VarName.Length > 40)
                {
                    lblSelectALayerDotDensity.Text = string.Format("Current: {0}...", demogInfo.VarName.Substring(0, 39));
                }
                else
                {
                    lblSelectALayerDotDensity.Text = string.Format("Current: {0}", demogInfo.VarName);
                }
                toolTipMapConfigSetting.SetToolTip(lblSelectALayerDotDensity, demogInfo.VarName);
            }
        }

        /// <summary>
        /// update LblSelectALayerThematicOverlay if the selection is changed
        /// </summary>
        private void SyncThematicOverlayDemogVars()
        {
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));

            if (ThemeManager.Instance.ThematicOverlaySelectedLayer != null)
            {
                DemogVars demogInfo = ThemeManager.Instance.ThematicOverlaySelectedLayer;
                // The overlay selection is copied into CurrentOverlayDemogVars only when it is
                // non-null, so a null selection keeps the previous value.
                CurrentOverlayDemogVars.DemogVars = demogInfo;
                if (demogInfo.VarName.Length > 40)
                {
                    lblSelectALayerThematicOverlay.Text = string.Format("Current: {0}...", demogInfo.VarName.Substring(0, 39));
                }
                else
                {
                    lblSelectALayerThematicOverlay.Text = string.Format("Current: {0}", demogInfo.VarName);
                }
                toolTipMapConfigSetting.SetToolTip(lblSelectALayerThematicOverlay, demogInfo.VarName);
            }
        }

        /// <summary>
        /// update LblSelectALayerAddDataLabel3 LblSelectALayerAddDataLabel2 LblSelectALayerAddDataLabel1 if the selection is changed
        /// </summary>
        private void SyncDataLabelsDemogVars()
        {
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));

            // SeletedDataLabel is keyed by slot number 1 to 3. Each slot is checked on its own, so
            // a missing key leaves that label unchanged.
            if (CustomLabelHelper.Instance.SeletedDataLabel != null && CustomLabelHelper.Instance.SeletedDataLabel.Count > 0)
            {
                if (CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(1))
                {
                    DemogVars demogInfo1 = CustomLabelHelper.Instance.SeletedDataLabel[1];
                    // The data labels use other limits: only names longer than 50 characters are
                    // cut, and then to 30 characters plus "...". For example, a 55-character name
                    // shows 30 characters and an ellipsis, while a 45-character name is shown
                    // whole.
                    if (demogInfo1.VarName.Length > 50)
                    {
                        lblSelectALayerAddDataLabel1.Text = string.Format("Current: {0}...", demogInfo1.VarName.Substring(0, 30));
                    }
                    else
                    {
                        lblSelectALayerAddDataLabel1.Text = string.Format("Current: {0}", demogInfo1.VarName);
                    }
                    // The displayed text, with its prefix and any cut, is copied both to the form
                    // field and to _mapConfigManager for the custom label code.
                    _lblSelectALayerAddDataLabel1Text = lblSelectALayerAddDataLabel1.Text;
                    _mapConfigManager.LblSelectALayerLabel1TextForCustomLabel = lblSelectALayerAddDataLabel1.Text;
                    toolTipMapConfigSetting.SetToolTip(lblSelectALayerAddDataLabel1, demogInfo1.VarName);
                }

                if (CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(2))
                {
                    DemogVars demogInfo2 = CustomLabelHelper.Instance.SeletedDataLabel[2];
                    // Slot 2 follows the same 50/30 rule and copies its text in the same two
                    // places.
                    if (demogInfo2.VarName.Length > 50)
                    {
                        lblSelectALayerAddDataLabel2.Text = string.Format("Current: {0}...", demogInfo2.VarName.Substring(0, 30));
                    }
                    else
                    {
                        lblSelectALayerAddDataLabel2.Text = string.Format("Current: {0}", demogInfo2.VarName);
                    }
                    _lblSelectALayerAddDataLabel2Text = lblSelectALayerAddDataLabel2.Text;
                    _mapConfigManager.LblSelectALayerLabel2TextForCustomLabel = lblSelectALayerAddDataLabel2.Text;
                    toolTipMapConfigSetting.SetToolTip(lblSelectALayerAddDataLabel2, demogInfo2.VarName);
                }

                if (CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(3))
                {
                    DemogVars demogInfo3 = CustomLabelHelper.Instance.SeletedDataLabel[3];
                    // Slot 3 follows the same 50/30 rule and copies its text in the same two
                    // places.
                    if (demogInfo3.VarName.Length > 50)
                    {
                        lblSelectALayerAddDataLabel3.Text = string.Format("Current: {0}...", demogInfo3.VarName.Substring(0, 30));
                    }
                    else
                    {
                        lblSelectALayerAddDataLabel3.Text = string.Format("Current: {0}", demogInfo3.VarName);
                    }
                    _lblSelectALayerAddDataLabel3Text = lblSelectALayerAddDataLabel3.Text;
                    _mapConfigManager.LblSelectALayerLabel3TextForCustomLabel = lblSelectALayerAddDataLabel3.Text;
                    toolTipMapConfigSetting.SetToolTip(lblSelectALayerAddDataLabel3, demogInfo3.VarName);
                }
            }
        }
        #endregion

        #region Saved Maps related Events
        /// <summary>
        /// Loads a saved map by its id through the workspace manager. useAsTemplate is passed on
        /// unchanged. The method returns false only when the workspace manager reports failure.
        /// </summary>
        private bool OpenSavedMap(int savedID, bool useAsTemplate)
        {
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
            
            // The wait cursor is reset in finally, so it is restored on the early false return and
            // after an exception as well.
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                if (!_workspaceManager.OpenSavedMap(savedID, useAsTemplate))
                {
                    // Tells the user about the failure before returning false.
                    MessageBox.Show("Unable to load saved map");
                    return false;
                }

                // Translucent drawing is switched on for the map only after a successful load.
                Map.Manager.ThemeManager.Instance.MapControl.Map.Map.DrawingAttributes.EnableTranslucency = true;
            }
            catch (Exception ex)
            {
                // The exception goes to the Enterprise Library policy named "ExceptionPolicy". The
                // return value of HandleException is not used, so execution goes on to the final
                // return.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }

            // Reached after a successful load and also after a handled exception.
            return true;
        }

        #region Tree view Event

        /// <summary>
        /// Switches a non-root node to image index 1 when it expands. The name comparison ignores
        /// case, and the Root node keeps its own images.
        /// </summary>
        private void treeViewSavedMaps_AfterExpand(object sender, TreeViewEventArgs e)
        {
            //Get current Selected treenode
            TreeNode currentSelectedTreeNode = e.Node;
            // Guards against an event with no node.
            if (currentSelectedTreeNode == null)
            {
                return;
            }
            //If the name of the current selected treenode is 'Root' then set the image based on the state of the node 
            if (string.Compare(currentSelectedTreeNode.Name, "Root", true) != 0)
            {
                //If the selected node is a folder type then the image index will be that of the 'folder open' image index.
                currentSelectedTreeNode.ImageIndex = 1;
                // SelectedImageIndex is set as well, so the icon does not change when the node is
                // selected.
                currentSelectedTreeNode.SelectedImageIndex = 1;
            }
        }

        /// <summary>
        /// Sets image index 0 when a node collapses. New folders are also created with index 0,
        /// which matches a collapsed folder.
        /// </summary>
        private void treeViewSavedMaps_AfterCollapse(object sender, TreeViewEventArgs e)
        {
            //Get current Selected treenode
            TreeNode currentSelectedTreeNode = e.Node;
            // Guards against an event with no node.
            if (currentSelectedTreeNode == null)
            {
                return;
            }
            //If the name of the current selected treenode is 'Root' then set the image based on the state of the node 
            if (string.Compare(currentSelectedTreeNode.Name, "Root", true) != 0)
            {
                //If the selected node is a folder type then the image index will be that of the 'folder close' image index.
                currentSelectedTreeNode.ImageIndex = 0;
                // SelectedImageIndex is set to the same value so a selected node keeps the
                // collapsed icon.
                currentSelectedTreeNode.SelectedImageIndex = 0;
            }
        }

        /// <summary>
        /// Prepares and shows the saved-maps context menu on a right click; other buttons do
        /// nothing. Exceptions, including a failed parse of the node's Tag, go to the exception
        /// policy.
        /// </summary>
        private void treeViewSavedMaps_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            try
            {
                // Every mouse click is logged, but only a right click goes further.
                Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
                //Check if the node is clicked using Right Mouse Button
                if (e.Button == MouseButtons.Right)
                {
                    // Guards against an event with no node before anything is stored for the menu.
                    TreeNode currentSelectedTreeNode = e.Node;
                    if (currentSelectedTreeNode == null)
                    {
                        return;
                    }
                    //Make the selected node as current node
                    treeViewSavedMaps.SelectedNode = currentSelectedTreeNode;

                    // e.X and e.Y are relative to the tree view. They are turned into screen
                    // coordinates and then into form coordinates, because the menu is shown
                    // relative to the form itself.
                    Point point = new Point((int)(e.X), (int)(e.Y));
                    Point screenPoint = treeViewSavedMaps.PointToScreen(point);

                    Point controlPoint = this.PointToClient(screenPoint);

                    //deleteToolStripMenuItem
                    StringBuilder stringBuilderDelete = new StringBuilder("Delete");
                    // The delete item names its target, for example "Delete 'Region A'".
                    stringBuilderDelete.Append(" '" + currentSelectedTreeNode.Text + "'");
                    // Each menu handler reads its target node back from its own Tag, so every Tag
                    // must be set here before the menu opens.
                    toolStripMenuItemDeleteSavedMap.Tag = currentSelectedTreeNode;
                    toolStripMenuItemDeleteSavedMap.Text = stringBuilderDelete.ToString();

                    //Set the Tag for all the Menu items
                    toolStripMenuItemCut.Tag = currentSelectedTreeNode;
                    toolStripMenuItemPaste.Tag = currentSelectedTreeNode;
                    toolStripMenuItemNewFolder.Tag = currentSelectedTreeNode;
                    toolStripMenuItemRename.Tag = currentSelectedTreeNode;

                    // A node's Tag holds the name of a SavedMapType member as a string. Enum.Parse
                    // throws if it is missing or not a member, and the catch below handles that.
                    SavedMapType savedMapType = (SavedMapType)System.Enum.Parse(typeof(SavedMapType), currentSelectedTreeNode.Tag.ToString());
                    // The Root node cannot be cut, deleted or renamed. Paste appears there only
                    // while a cut is pending, and New is always offered.
                    if (string.Compare(currentSelectedTreeNode.Name, "Root", true) == 0)
                    {
                        toolStripMenuItemCut.Visible = false;
                        separatorToolStripMenuItem1.Visible = false;
                        if (_isCutSelected)
                        {
                            toolStripMenuItemPaste.Visible = true;
                            toolStripMenuItemPaste.Enabled = true;
                            separatorToolStripMenuItem1.Visible = true;
                        }
                        else
                        {
                            toolStripMenuItemPaste.Visible = false;
                            separatorToolStripMenuItem1.Visible = false;
                        }
                        toolStripMenuItemDeleteSavedMap.Visible = false;
                        toolStripMenuItemRename.Visible = false;
                        toolStripMenuItemNew.Visible = true;
                    }
                    else
                    {
                        // For other nodes these are the defaults, and the switch below refines
                        // them by item type.
                        toolStripMenuItemCut.Visible = true;
                        toolStripMenuItemPaste.Visible = false;
                        separatorToolStripMenuItem1.Visible = true;
                        toolStripMenuItemDeleteSavedMap.Visible = true;
                        toolStripMenuItemRename.Visible = true;

                        switch (savedMapType)
                        {
                            // Folders accept New and, while a cut is pending, Paste. Paste stays
                            // visible but disabled when the cut node is this folder itself or when
                            // IsInvalidDestination rejects this folder as a target.
                            case SavedMapType.Folder:
                                toolStripMenuItemNew.Visible = true;
                                if (_isCutSelected)
                                {
                                    if (_nodeToPaste == currentSelectedTreeNode)
                                    {
                                        toolStripMenuItemPaste.Visible = true;
                                        toolStripMenuItemPaste.Enabled = false;
                                    }
                                    else
                                    {
                                        SavedMapManager savedMapManager = new SavedMapManager();
                                        toolStripMenuItemPaste.Visible = true;
                                        if (savedMapManager.IsInvalidDestination(_nodeToPaste, currentSelectedTreeNode))
                                        {
                                            toolStripMenuItemPaste.Enabled = false;
                                        }
                                        else
                                        {
                                            toolStripMenuItemPaste.Enabled = true;
                                        }
                                    }
                                }
                                else
                                {
                                    toolStripMenuItemPaste.Visible = false;
                                }
                                break;
                            // Saved maps cannot hold children, so New is hidden; the other items
                            // repeat the defaults above.
                            case SavedMapType.SavedMap:
                                toolStripMenuItemCut.Visible = true;
                                toolStripMenuItemPaste.Visible = false;
                                separatorToolStripMenuItem1.Visible = true;
                                toolStripMenuItemDeleteSavedMap.Visible = true;
                                toolStripMenuItemRename.Visible = true;
                                toolStripMenuItemNew.Visible = false;
                                break;

                            // Print layouts also hide New and keep the other defaults.
                            case SavedMapType.PrintLayout:
                                toolStripMenuItemNew.Visible = false;
                                break;
                        }
                    }

                    //Display the Context Menu for the right clicked tree node.
                    contextMenuStripSavedMaps.Show(this, controlPoint);
                }         
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                
            }
        }

        /// <summary>
        /// Saves the result of a label edit. It either creates a newly added folder (when
        /// _isNewFolder is set) or renames an existing item whose Name holds its numeric id.
        /// </summary>
        private void treeViewSavedMaps_AfterLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            // Initiate the current object TW8SavedMapManager
            SavedMapManager savedMapManager = new SavedMapManager();
            savedMapManager.WorkspaceManager = _workspaceManager;
            //Get current Selected treenode
            TreeNode currentSelectedTreeNode = e.Node;
            //Get the new label text and validate for empty or null.
            string labelText = (e.Label == null ? e.Node.Text : e.Label);
            string currentText = e.Node.Text;
            //Backup the Old Text
            _OldNodeText = currentText;
            SavedMapType currentSavedMapType = (SavedMapType)System.Enum.Parse(typeof(SavedMapType), currentSelectedTreeNode.Tag.ToString());
            labelText = labelText.Trim();
            // When IsValidToProceed rejects the name, BeginInvoke delays restoring the old text
            // and reopening the editor until the current label-edit event has finished.
            if (!IsValidToProceed(currentSelectedTreeNode, labelText, currentSavedMapType))
            {
                treeViewSavedMaps.BeginInvoke(new MethodInvoker(delegate
                {
                    e.Node.Text = currentText;
                    e.Node.BeginEdit();
                }));
                return;
            }
            SavedMapType savedMapType = (SavedMapType)System.Enum.Parse(typeof(SavedMapType), currentSelectedTreeNode.Tag.ToString());
            // A new folder is saved under its parent's FullPath. The returned id replaces the
            // temporary Name that the New Folder handler gave it.
            if (_isNewFolder)
            {
                int folderID = SaveItem(currentSelectedTreeNode.Parent.FullPath, labelText, savedMapType);
                currentSelectedTreeNode.Name = folderID.ToString();
                currentSelectedTreeNode.Text = labelText;
                _nodeNameToHighlight = currentSelectedTreeNode.Name;
                // Clearing the flag makes later edits in this form take the rename branch.
                _isNewFolder = false;//Set the flag to false so that the Remaining Items are going to be some rename functionality
            }
            else
            {
                // The node Name is parsed as the stored item id, so a node whose Name is not a
                // number makes Int32.Parse throw here.
                savedMapManager.RenameItem(Int32.Parse(e.Node.Name), labelText);
                _OldNodeText = string.Empty;
                currentSelectedTreeNode.Text = labelText;
                _nodeNameToHighlight = currentSelectedTreeNode.Name;
                // Renaming the node that is waiting to be pasted cancels the pending cut.
                if (currentSelectedTreeNode == _nodeToPaste)
                {
                    _isCutSelected = false;
                }
            }
            // After the tree is rebuilt, the edited item is found again by _nodeNameToHighlight.
            // The lookup is delayed with BeginInvoke so it runs after this event completes.
            BuildSavedMapTree();
            treeViewSavedMaps.BeginInvoke(new MethodInvoker(delegate
            {
                SearchAndHighlightNode();
            }));
            // The edit is cancelled so the tree does not apply e.Label itself, because the node
            // text has already been set above. LabelEdit stays off until Rename or New Folder
            // turns it on again.
            e.CancelEdit = true;
            treeViewSavedMaps.LabelEdit = false;
        }

        /// <summary>
        /// Nodes.Find searches every level for nodes whose Name matches _nodeNameToHighlight and
        /// selects the first one. With no match, or when the match has an empty Name, the selection
        /// is left as it is.
        /// </summary>
        private void SearchAndHighlightNode()
        {
            TreeNode[] nodeArray = treeViewSavedMaps.Nodes.Find(_nodeNameToHighlight, true);
            if (nodeArray.Length != 0 && nodeArray[0].Name != string.Empty)
            {
                treeViewSavedMaps.SelectedNode = nodeArray[0];
            }
       }
        #endregion

        #region ContextMenu events

        /// <summary>
        /// Cut does not move anything. It only remembers the node and sets _isCutSelected; the
        /// paste handler does the move.
        /// </summary>
        private void toolStripMenuItemCut_Click(object sender, EventArgs e)
        {
            //Flow of control is defined thorugh a predefined 'Tag' which is associated with each control
            if (sender is ToolStripMenuItem)
            {
                //Retrive the treenodecollection from the 'Tag' of the ToolStripItem
                TreeNode treeNodeToCut = (TreeNode)(sender as ToolStripMenuItem).Tag;
                if (treeNodeToCut == null)
                {
                    return;
                }
                // The paste item shows the cut item's name, and paths that end the cut reset it to
                // "Paste".
                toolStripMenuItemPaste.Text = "Paste '" + treeNodeToCut.Text + "'";
                _OldNodeText = treeNodeToCut.Text;
                _nodeToPaste = treeNodeToCut;
                _isCutSelected = true;
                _nodeNameToHighlight = treeNodeToCut.Name;
            }
        }

        /// <summary>
        /// Moves the cut node (_nodeToPaste) under the node stored in the menu item's Tag, both in
        /// the tree and through SavedMapManager.MoveItem. A name conflict at the destination may
        /// lead to an overwrite.
        /// </summary>
        private void toolStripMenuItemPaste_Click(object sender, EventArgs e)
        {
            //Flow of control is defined thorugh a predefined 'Tag' which is associated with each control
            if (sender is ToolStripMenuItem)
            {
                TreeNode currentSelectedTreeNode = (TreeNode)(sender as ToolStripMenuItem).Tag;
                // The item type comes from the cut node, not from the destination.
                SavedMapType savedMapType = (SavedMapType)System.Enum.Parse(typeof(SavedMapType), _nodeToPaste.Tag.ToString());
                bool isOverwrite = false;
                if (currentSelectedTreeNode == null)
                {
                    return;
                }
                //TW8SavedMapManager object to call the move item method         
                SavedMapManager savedMapManager = new SavedMapManager();
                savedMapManager.WorkspaceManager = _workspaceManager;
                // A false result from IsValidToProceed is treated as a name conflict under the
                // destination.
                if (!IsValidToProceed(currentSelectedTreeNode,  _nodeToPaste.Text, savedMapType))
                {
                    // Folders cannot be overwritten: the user is told, the cut is dropped and the
                    // previously highlighted node is selected again.
                    if (savedMapType == SavedMapType.Folder)
                    {
                        MessageBox.Show("Folder, '" + _nodeToPaste.Text + "' already exists. Please select another name.", "CRA Wiz® Mapping", MessageBoxButtons.OK);
                        _isCutSelected = false;
                        toolStripMenuItemPaste.Text = "Paste";
                        SearchAndHighlightNode();
                        return;
                    }                    
                    // Maps and print layouts ask before overwriting. Answering No returns with
                    // _isCutSelected still set, so the cut stays pending.
                    isOverwrite = true;
                    string messageToDisplay = string.Empty;
                    switch (savedMapType)
                    {
                        case SavedMapType.SavedMap:
                            messageToDisplay = "A map, '" + _nodeToPaste.Text + "' already exists, would you like to overwrite?";
                            break;
                        case SavedMapType.PrintLayout:
                            messageToDisplay = "A Print Layout, '" + _nodeToPaste.Text + "' already exists, would you like to overwrite?";
                            break;
                            
                    }
                    if (MessageBox.Show(messageToDisplay, "CRA Wiz® Mapping", MessageBoxButtons.YesNo) == DialogResult.No)
                    {
                        SearchAndHighlightNode();
                        return;
                    }                
                }
                if (isOverwrite)
                {
                    // When _nodeIdToOverwrite equals the cut node's own id, nothing is deleted or
                    // moved. The cut is cleared and the tree rebuilt.
                    if (_nodeIdToOverwrite.ToString() == _nodeToPaste.Name)
                    {
                        _isCutSelected = false;
                        toolStripMenuItemPaste.Text = "Paste";
                        BuildSavedMapTree();
                        SearchAndHighlightNode();
                        return;
                    }
                    // The conflicting item is found by id among the destination's direct children
                    // only, removed from the view and deleted from storage before the cut item is
                    // moved in.
                    TreeNode[] TreeNodeToOverwrite = currentSelectedTreeNode.Nodes.Find(_nodeIdToOverwrite.ToString(), false);
                    treeViewSavedMaps.Nodes.Remove(TreeNodeToOverwrite[0]);
                    DoDeleteSavedMap(_nodeIdToOverwrite, savedMapType, MapState.CurrentUser.Id);
                    //Remove from the parent node
                    treeViewSavedMaps.Nodes.Remove(_nodeToPaste);
                    //Insert into the new node
                    currentSelectedTreeNode.Nodes.Add(_nodeToPaste);
                    // The Root node has no numeric id, so a move to the top level uses parent id
                    // 0.
                    if (currentSelectedTreeNode.Name == "Root")
                    {
                        savedMapManager.MoveItem(Int32.Parse(_nodeToPaste.Name), 0);
                    }
                    else
                    {
                        // Any other destination passes its own Name, parsed as its id, as the new
                        // parent id.
                        savedMapManager.MoveItem(Int32.Parse(_nodeToPaste.Name), Int32.Parse(currentSelectedTreeNode.Name));
                    }
                    _isCutSelected = false;
                    toolStripMenuItemPaste.Text = "Paste";
                    // The overwrite path ends the same way as a plain paste: cut cleared, tree
                    // rebuilt, moved item reselected.
                    BuildSavedMapTree();
                    SearchAndHighlightNode();
                    return;
                }
                //Remove from the parent node
                treeViewSavedMaps.Nodes.Remove(_nodeToPaste);
                //Insert into the new node
                currentSelectedTreeNode.Nodes.Add(_nodeToPaste);
                // Same Root-to-0 rule as in the overwrite path.
                if (currentSelectedTreeNode.Name == "Root")
                {
                    savedMapManager.MoveItem(Int32.Parse(_nodeToPaste.Name), 0);
                }
                else
                {
                    // Otherwise the destination's parsed Name is the new parent id.
                    savedMapManager.MoveItem(Int32.Parse(_nodeToPaste.Name), Int32.Parse(currentSelectedTreeNode.Name));
                }                
                // A finished paste ends the cut mode and reselects the moved item, whose Name was
                // stored when it was cut.
                _isCutSelected = false;
                toolStripMenuItemPaste.Text = "Paste";
                BuildSavedMapTree();
                SearchAndHighlightNode();
            }
        }

        /// <summary>
        /// Starts an in-place rename of the node stored in the menu item's Tag. AfterLabelEdit
        /// checks and saves the new text.
        /// </summary>
        private void toolStripMenuItemRename_Click(object sender, EventArgs e)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
                //Flow of control is defined thorugh a predefined 'Tag' which is associated with each control
      
                if (sender is ToolStripMenuItem)
                {
                    //Retrive the treenodecollection from the 'Tag' of the ToolStripItem
                    TreeNode currentSelectedTreeNode = (TreeNode)(sender as ToolStripMenuItem).Tag;
                    if (currentSelectedTreeNode == null)
                    {
                        return;
                    }
                    //Enable rename ability
                    treeViewSavedMaps.LabelEdit = true;
                    // Keeps the text from before the rename in _OldNodeText.
                    _OldNodeText = currentSelectedTreeNode.Text;
                    // Starting a rename cancels any pending cut.
                    _isCutSelected = false;
                    currentSelectedTreeNode.BeginEdit();

                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
            }
        }

        /// <summary>
        /// Asks for confirmation and then deletes the node's stored item, with all its contents for
        /// a folder, before rebuilding the tree.
        /// </summary>
        private void toolStripMenuItemDeleteSavedMap_Click(object sender, EventArgs e)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
                //Flow of control is defined thorugh a predefined 'Tag' which is associated with each control
       
                if (sender is ToolStripMenuItem)
                {
                    //Retrive the treenodecollection from the 'Tag' of the ToolStripItem
                    TreeNode currentSelectedTreeNode = (TreeNode)(sender as ToolStripMenuItem).Tag;
                    if (currentSelectedTreeNode == null)
                    {
                        return;
                    }
                    // The question is built from the item type. For example, a folder gives "Are
                    // you sure you want to delete the selected folder and all of its contents?"
                    StringBuilder stringBuilder = new StringBuilder("Are you sure you want to delete the selected");
                    string messageToDisplay = string.Empty;
                    string endMessage = string.Empty;
                    switch ((SavedMapType)System.Enum.Parse(typeof(SavedMapType), currentSelectedTreeNode.Tag.ToString()))
                    {
                        case SavedMapType.Folder:
                            messageToDisplay = " folder";
                            endMessage = " and all of its contents";
                            break;
                        case SavedMapType.SavedMap:
                            messageToDisplay = " saved map";
                            break;
                        case SavedMapType.PrintLayout:
                            messageToDisplay = " print layout";
                            break;
                    }
                    stringBuilder.Append(messageToDisplay);
                    stringBuilder.Append(endMessage);
                    stringBuilder.Append("?");
                    if (MessageBox.Show(stringBuilder.ToString(), "Saved Maps",
                    MessageBoxButtons.OKCancel) == DialogResult.OK)
                    {
                        // Without a workspace manager nothing can be deleted, so the handler
                        // stops.
                        if (_workspaceManager == null )
                        {
                            return;
                        }
                        // The node Name is the stored item id.
                        int nodeId = Convert.ToInt32(currentSelectedTreeNode.Name);
                        SavedMapType savedMapType = (SavedMapType)System.Enum.Parse(typeof(SavedMapType), currentSelectedTreeNode.Tag.ToString());
                        DoDeleteSavedMap(nodeId, savedMapType, MapState.CurrentUser.Id);
                        BuildSavedMapTree();                      
                    }
                    // The pending cut is cleared whether the user confirmed or cancelled.
                    _isCutSelected = false;
                }                
            }
            catch (Exception ex)
            {
               ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
            }
        }

        /// <summary>
        /// Adds a child named "New Folder" under the node stored in the menu item's Tag and opens
        /// it for editing. The folder is saved only in AfterLabelEdit.
        /// </summary>
        private void toolStripMenuItemNewFolder_Click(object sender, EventArgs e)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
                //Flow of control is defined thorugh a predefined 'Tag' which is associated with each control
                
                if (sender is ToolStripMenuItem)
                {
                    //Retrive the treenodecollection from the 'Tag' of the ToolStripItem
                    TreeNode currentSelectedTreeNode = (TreeNode)(sender as ToolStripMenuItem).Tag;
                    if (currentSelectedTreeNode == null)
                    {
                        return;
                    }
                    //Activate the LebEdit Event
                    treeViewSavedMaps.LabelEdit = true;
                    //As New Folder has been added, add it to the collection and bind the collection to the treview
                    TreeNode newFolder = currentSelectedTreeNode.Nodes.Add("New Folder");
                    // Until it is saved, the folder's Name is the parent's Name plus
                    // TEMPORARY_NAME_SUFFIX; AfterLabelEdit replaces it with the stored id.
                    newFolder.Name = currentSelectedTreeNode.Name + TEMPORARY_NAME_SUFFIX;
                    // The Tag holds the enum name as a string so the Enum.Parse calls elsewhere
                    // can read it.
                    newFolder.Tag = SavedMapType.Folder.ToString();
                    newFolder.ImageIndex = 0;
                    newFolder.SelectedImageIndex = 0;
                    treeViewSavedMaps.SelectedNode = newFolder;
                    // This flag sends the coming AfterLabelEdit down the save branch instead of
                    // the rename branch.
                    _isNewFolder = true;
                    _isCutSelected = false;
                    newFolder.BeginEdit();
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
            }
        }

        /// <summary>
        /// Deletes depth first: a folder's contents are deleted before the folder, and sub-folders
        /// recurse. For example, if folder 5's list gives map 8 and then folder 9 holding map 12,
        /// deletions run 8, 12, 9, 5.
        /// </summary>
        private void DoDeleteSavedMap(int savedID, SavedMapType mapType, int userID)
        {
            if (mapType == SavedMapType.Folder)
            {
                List<SavedMaps> savedList = _workspaceManager.GetSavedMapList(savedID, userID);
                // The loop runs over an array copy of the list, and each child passes its own type
                // so that sub-folders recurse.
                Array.ForEach(savedList.ToArray(), delegate(SavedMaps savedMap)
                {
                    DoDeleteSavedMap(savedMap.ID, savedMap.SavedMapType, userID);
                    
                });
                savedList.Clear();
            }
            // Runs for every type, and for a folder only after all its contents are gone.
            _workspaceManager.DeleteSavedMap(savedID);
        }
        #endregion
        #endregion

        #region DeleteDemogVars from CurrentFile
        /// <summary>
        /// Deletes the variable held in TreeNodeToDelete from the current-file list in MapState,
        /// from the theme tree controls, from the database and from its own tree, after the user
        /// answers Yes.
        /// </summary>
        private void deleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Reset on every call, so the map control holds a deleted node only when this deletion
            // goes ahead.
            LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.nodeDeletedFromThematicTree = null;
            if (_mapConfigManager.TreeNodeToDelete != null)
            {
                DialogResult _dialogresut = MessageBox.Show("Want to Delete the item from the list?", "Confirm delete", MessageBoxButtons.YesNo);
                if (_dialogresut == DialogResult.Yes)
                {
                    if (_mapConfigManager.TreeNodeToDelete != null && (DemogVars)_mapConfigManager.TreeNodeToDelete.Tag != null)
                    {
                        LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.nodeDeletedFromThematicTree = _mapConfigManager.TreeNodeToDelete;
                        
                        // The current-file list entry is matched by node text and the variable's
                        // ParentID. TreeControl_ClearButtonClicked is then called with null
                        // arguments.
                        RemoveNode(MapState.treeNodeListForCurrentFileDataSet, _mapConfigManager.TreeNodeToDelete.Text, ((DemogVars)_mapConfigManager.TreeNodeToDelete.Tag).ParentID);
                        TreeControl_ClearButtonClicked(null, null);
                    }
                    else
                    {
                        MessageBox.Show("Parent id is not valid or null", "Confirm delete", MessageBoxButtons.OK);
                    }
                    // For each theme tree that has nodes, the last root node is passed with the
                    // deleted node to the two-node overload of RemoveNode.
                    if (selectDataLayerRangeThemeTreeControl.Tree != null && selectDataLayerRangeThemeTreeControl.Tree.Nodes.Count > 0)
                    {
                        RemoveNode(selectDataLayerRangeThemeTreeControl.Tree.Nodes[selectDataLayerRangeThemeTreeControl.Tree.Nodes.Count - 1], _mapConfigManager.TreeNodeToDelete);
                    }
                    if (selectDataLayerOverlayTreeControl.Tree != null && selectDataLayerOverlayTreeControl.Tree.Nodes.Count > 0)
                    {
                        RemoveNode(selectDataLayerOverlayTreeControl.Tree.Nodes[selectDataLayerOverlayTreeControl.Tree.Nodes.Count - 1], _mapConfigManager.TreeNodeToDelete);
                    }
                    if (TreeControlDotDensity.Tree != null && TreeControlDotDensity.Tree.Nodes.Count > 0)
                    {
                        RemoveNode(TreeControlDotDensity.Tree.Nodes[TreeControlDotDensity.Tree.Nodes.Count - 1], _mapConfigManager.TreeNodeToDelete);
                    }

                    //Remove the variable from the database as well
                    LANVARIO.Map.Manager.SQLDBManager.Instance.DeleteORModifyCurrentFileInDB(MapState.CurrentUser.Id, _mapConfigManager.TreeNodeToDelete.Text, string.Empty, "ADDEDCURRENTFILE", string.Empty,0);
                    // The node is removed from its own tree last, after every other removal has
                    // used its text and Tag, and the field is then cleared.
                    _mapConfigManager.TreeNodeToDelete.Remove();
                    _mapConfigManager.TreeNodeToDelete = null;
                }
            }
        }
        /// <summary>
        /// Removes the first entry whose text matches oldNodeText, ignoring case, and whose
        /// DemogVars ParentID equals oldNodeParentID exactly. Exceptions go to the exception
        /// policy.
        /// </summary>
        private void RemoveNode(List<LANVARIO.Map.Controls.TriStateTreeNode> CurrentFileNode, string oldNodeText, string oldNodeParentID)
        {
            try
            {
                foreach (TriStateTreeNode newNode in CurrentFileNode)
                {
                    DemogVars tempDemogVars = newNode.Tag as DemogVars;
                    if (newNode.Text.ToUpper() == oldNodeText.ToUpper() && tempDemogVars.ParentID == oldNodeParentID)
                    {
                        // The break right after Remove is needed because changing a List during
                        // foreach makes the enumerator throw on its next step.
                        CurrentFileNode.Remove(newNode);
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        #endregion
    }
}
