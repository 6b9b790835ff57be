using LANVARIO.Map;
using System;
using System.Linq;
using System.Windows.Forms;

namespace LANVARIO.Map.View
{
    /// <summary>
    /// This partial class provides clean and reset functionalities for following map configuration settings:
    /// 1. Reference Area
    /// 2. Range Thematic
    /// 3. Pie Thematic
    /// 4. Dot Density
    /// 5. Thematic Overlay
    /// 6. Data Label
    /// Also provides functionalities to show demographic file filter dialog and
    /// event handler methods for click event of clear buttons.
    /// </summary>
    public partial class MapConfigSettingForm : LANVARIO.Map.Controls.BaseForm
    {
        /// <summary>
        /// This handler will be called when clear Small button is pressed.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void TreeControl_ClearButtonClicked(object sender, ClearEventArgs e)
        {
            // _currentOpenMapDataWindow holds the name of the link label whose data window is
            // open, so each case label must match that control name exactly; any other value, null
            // included, matches no case and nothing is cleared.
            switch (_currentOpenMapDataWindow)
            {
                // Data label slot 1. Its number is the key into both CustomLabelHelper tables, and
                // slots 2 and 3 below repeat these steps with keys 2 and 3 and their own label,
                // tree and cached node field.
                case "linkLblSelectALayerAddDataLabel1":
                    // The slot is removed from both the selected-label table and the data label
                    // table, so it holds nothing in either store afterwards; each removal is
                    // guarded by ContainsKey, so a slot that is already empty is left as it is.
                    if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(1))
                    {
                        LANVARIO.Map.Controls.CustomLabelHelper.Instance.SeletedDataLabel.Remove(1);

                    }
                    if (LANVARIO.Map.Controls.CustomLabelHelper.Instance._DataLabelTable.ContainsKey(1))
                    {
                        LANVARIO.Map.Controls.CustomLabelHelper.Instance._DataLabelTable.Remove(1);
                    }
                    // The label text and its tooltip are reset together so the visible text and
                    // the hover text agree.
                    lblSelectALayerAddDataLabel1.Text = "Current: No layer selected";
                    // Both the tree selection and the cached _treeNodeSelectDataLabel1 are
                    // cleared; with the field null, a later CleanLabelsFromMap will always clean
                    // slot 1.
                    LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.SelectedNode = null;
                    _treeNodeSelectDataLabel1 = null;
                    toolTipMapConfigSetting.SetToolTip(lblSelectALayerAddDataLabel1, "No layer selected");
                    break;
                // Slot 2, the same steps as slot 1 keyed by 2 on TreeControlSelectDataLabel2.
                case "linkLblSelectALayerAddDataLabel2":
                    if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(2))
                    {
                        LANVARIO.Map.Controls.CustomLabelHelper.Instance.SeletedDataLabel.Remove(2);

                    }
                    if (LANVARIO.Map.Controls.CustomLabelHelper.Instance._DataLabelTable.ContainsKey(2))
                    {
                        LANVARIO.Map.Controls.CustomLabelHelper.Instance._DataLabelTable.Remove(2);
                    }
                    lblSelectALayerAddDataLabel2.Text = "Current: No layer selected";
                    LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.SelectedNode = null;
                    _treeNodeSelectDataLabel2 = null;
                    toolTipMapConfigSetting.SetToolTip(lblSelectALayerAddDataLabel2, "No layer selected");
                    break;
                // Slot 3, the same steps keyed by 3 on TreeControlSelectDataLabel3.
                case "linkLblSelectALayerAddDataLabel3":
                    if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(3))
                    {
                        LANVARIO.Map.Controls.CustomLabelHelper.Instance.SeletedDataLabel.Remove(3);

                    }
                    if (LANVARIO.Map.Controls.CustomLabelHelper.Instance._DataLabelTable.ContainsKey(3))
                    {
                        LANVARIO.Map.Controls.CustomLabelHelper.Instance._DataLabelTable.Remove(3);
                    }
                    lblSelectALayerAddDataLabel3.Text = "Current: No layer selected";
                    LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.SelectedNode = null;
                    _treeNodeSelectDataLabel3 = null;
                    toolTipMapConfigSetting.SetToolTip(lblSelectALayerAddDataLabel3, "No layer selected");
                    break;
                // Thematic shading has no slot table, so clearing it turns ApplyTheme off and sets
                // both the applied and the last theme name to the same "No layer selected" text
                // the label shows.
                case "linkLblSelectALayerThematicShading":
                    LANVARIO.Map.Manager.ThemeManager.Instance.ApplyTheme = false;
                    LANVARIO.Map.Manager.ThemeManager.Instance.ApplyThemeName = "No layer selected";
                    LANVARIO.Map.Manager.ThemeManager.Instance.LastThemeName = "No layer selected";
                    lblSelectALayerThematicShading.Text = "Current: No layer selected";
                    // selectDataLayerRangeThemeTreeControl is the tree for this feature, the same
                    // one CleanRangeThematicfromMap unchecks.
                    selectDataLayerRangeThemeTreeControl.Tree.SelectedNode = null;
                    _treeNodeThematicShading = null;
                    toolTipMapConfigSetting.SetToolTip(lblSelectALayerThematicShading, "No layer selected");
                    break;
                case "linkLblSelectALayerThematicOverlay":
                    // The overlay clear is recorded in _smallClearButton under SmallClear.OverLay.
                    // Checking ContainsKey first lets the flag be set to true whether or not an
                    // entry already exists.
                    if (_smallClearButton.ContainsKey(SmallClear.OverLay))
                    {
                        _smallClearButton[SmallClear.OverLay] = true;
                    }
                    else
                    {
                        _smallClearButton.Add(SmallClear.OverLay, true);
                    }
                    LANVARIO.Map.Manager.ThemeManager.Instance.ApplyThematicOverlay = false;
                    // Unlike the other cases, the overlay name is reset to "default" and not to
                    // the no-layer text.
                    LANVARIO.Map.Manager.ThemeManager.Instance.ApplyThematicOverlayName = "default";
                    lblSelectALayerThematicOverlay.Text = "Current: No layer selected";
                    // Both the selected overlay layer and the stored modify dialog reference are
                    // dropped, so ThemeManager keeps none of the previous overlay selection.
                    LANVARIO.Map.Manager.ThemeManager.Instance.ThematicOverlaySelectedLayer = null;
                    LANVARIO.Map.Manager.ThemeManager.Instance.modifyThematicOverLayThemeDlg = null;
                    selectDataLayerOverlayTreeControl.Tree.SelectedNode = null;
                    _treeNodeThematicOverlay = null;
                    toolTipMapConfigSetting.SetToolTip(lblSelectALayerThematicOverlay, "No layer selected");
                    break;
                case "linkLblSelectALayerDotDensity":
                    // The same add-or-update of the clear flag as in the overlay case, under
                    // SmallClear.DotDensity.
                    if (_smallClearButton.ContainsKey(SmallClear.DotDensity))
                    {
                        _smallClearButton[SmallClear.DotDensity] = true;
                    }
                    else
                    {
                        _smallClearButton.Add(SmallClear.DotDensity, true);
                    }
                    LANVARIO.Map.Manager.ThemeManager.Instance.ApplyDotDensity = false;
                    LANVARIO.Map.Manager.ThemeManager.Instance.ApplyDotDensityName = "No layer selected";
                    // LastThemeName is shared with the thematic shading case, so clearing dot
                    // density also resets the last theme name that shading may have set.
                    LANVARIO.Map.Manager.ThemeManager.Instance.LastThemeName = "No layer selected";
                    lblSelectALayerDotDensity.Text = "Current: No layer selected";
                    LANVARIO.Map.Manager.ThemeManager.Instance.DotDensitySelectedLayer = null;
                    TreeControlDotDensity.Tree.SelectedNode = null;
                    _treeNodeDotDensity = null;
                    toolTipMapConfigSetting.SetToolTip(lblSelectALayerDotDensity, "No layer selected");
                    break;
                case "linkLblSelectALayerPieChart":
                    break;
            }
          

        }     

        /// <summary>
        /// This method handle current file event and prepare the filter dialog for the file
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnShowCurrentFileMapData(object sender, LANVARIO.Map.Events.ShowCurrentFileFilterDialogEventArgs e)
        {
            // Forwards the event args to the public method, so an event raised elsewhere and a
            // direct call both go through the same fill-and-add path.
            MapConfigSettingForm_ShowCurrentFileFilterDialog(e);
        }

        /// <summary>
        /// This method handle enent from Map Configuration Setting dialog
        /// for current file and prepare filter dialog for that file
        /// </summary>
        /// <param name="e"></param>
        public void MapConfigSettingForm_ShowCurrentFileFilterDialog(LANVARIO.Map.Events.ShowCurrentFileFilterDialogEventArgs e)
        {
            // IsOK is set to true before any control is read, so it stays true even when neither
            // the text box nor the combo box is found.
            e.IsOK = true;
            // The Controls string indexer looks up a child of currentFileMapData by name, and the
            // as cast gives null when that child is missing or is not a TextBox; CurrentFileName
            // is then left unchanged.
            TextBox txtCol =
            LANVARIO.Map.Controls.CustomLabelHelper.Instance.currentFileMapData.Controls["txtColumnValues"] as TextBox;
            if (txtCol != null)
            {
                e.CurrentFileName = txtCol.Text;
            }
            // The same lookup, this time for the combo box that picks the column value type.
            ComboBox cmbCol =
                LANVARIO.Map.Controls.CustomLabelHelper.Instance.currentFileMapData.Controls["cmbColValues"] as ComboBox;
            if (cmbCol != null)
            {
                string selectedValue = string.Empty;
                // When there is neither highlighted text nor a selected item, the first entry is
                // selected so the args never go out without a choice; the provisional "COUNT" is
                // overwritten below by that entry's text if the text is non-empty.
                if (cmbCol.SelectedText == null || cmbCol.SelectedText == "")
                {
                    if (cmbCol.SelectedItem == null || cmbCol.SelectedItem.ToString() == "")
                    {
                        selectedValue = "COUNT";
                        // Setting SelectedIndex to 0 makes the first list entry the SelectedItem,
                        // which the next block then reads.
                        cmbCol.SelectedIndex = 0;
                    }
                }
                // Highlighted text in the editable part takes priority over the selected item, and
                // either one is upper-cased so the comparison below ignores case. For example, a
                // selected item "Amount" becomes "AMOUNT" and maps to ColumnValueType.Amount.
                if (cmbCol.SelectedText != null && cmbCol.SelectedText != string.Empty)
                {              
                    selectedValue = cmbCol.SelectedText.ToUpper();
                }
                else if (cmbCol.SelectedItem != null && cmbCol.SelectedItem.ToString() != string.Empty)
                {
                    selectedValue = cmbCol.SelectedItem.ToString().ToUpper();
                }
                // Any value other than COUNT or AMOUNT leaves e.ColumnVlaue as it was.
                if (selectedValue == "COUNT")
                {
                    e.ColumnVlaue = LANVARIO.Map.Events.ColumnValueType.Count;
                }
                else if (selectedValue == "AMOUNT")
                {
                    e.ColumnVlaue = LANVARIO.Map.Events.ColumnValueType.Amount;
                }
            }
            // The filled args are handed to AddNewNodeInCurrentFileNodes in every case, even when
            // neither control was found.
            AddNewNodeInCurrentFileNodes(e);
        }

        /// <summary>
        /// This method adds Add Current File node to data label layers
        /// </summary>
        public void CurrentFileAddNewNodeInDataLabelLayers()
        {
            // The whole body is wrapped, so any exception, such as a failed cast of a node's Tag
            // to DemogVars, goes to the Enterprise Library "ExceptionPolicy" policy instead of
            // reaching the caller.
            try
            {
                // Holds the tree's selection as it was before RemoveCurrentFileNodes runs, so the
                // new copies can be matched against it afterwards.
                System.Windows.Forms.TreeNode currentSeletedNode = null;
                // MapState.CurrentType names the active data label link. Only the three data label
                // slots are handled; any other value does nothing.
                switch (LANVARIO.Map.Entities.MapState.CurrentType)
                {
                    case "linkLblSelectALayerAddDataLabel1":
                        // An empty tree has no root node to hold the copies, so the method returns
                        // at once, before RemoveCurrentFileNodes is called.
                        if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes.Count <= 0) return;
                        currentSeletedNode = LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.SelectedNode;
                        // RemoveCurrentFileNodes is called on this slot's tree before the shared
                        // list is copied in.
                        RemoveCurrentFileNodes(LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel1);
                        // An empty shared list ends the case after the removal step, with no
                        // copies added and no selection set by this method.
                        if (LANVARIO.Map.Entities.MapState.treeNodeListForCurrentFileDataSet.Count == 0) break;
                        foreach (LANVARIO.Map.Controls.TriStateTreeNode item in LANVARIO.Map.Entities.MapState.treeNodeListForCurrentFileDataSet)
                        {
                            // Each shared node is cloned because a WinForms TreeNode can belong to
                            // only one tree, and the same list feeds all three slots. The clone
                            // hides its checkbox and gets the MenuStripCurrentFile context menu.
                            LANVARIO.Map.Controls.TriStateTreeNode currentText = (LANVARIO.Map.Controls.TriStateTreeNode)item.Clone();
                            currentText.CheckboxVisible = false;
                            currentText.ContextMenuStrip = MenuStripCurrentFile;
                            if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes.Count > 0)
                            {
                                if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes[LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes.Count - 1] != null)
                                {
                                    // Copies are appended under the last root node, so that root
                                    // collects the current-file entries in list order.
                                    LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes[LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes.Count - 1].Nodes.Add(currentText);
                                }
                                // The previous selection is moved to the copy whose DemogVars
                                // ParentID matches it, unless it was the "Add New" node; if
                                // several items match, the last one added ends up selected.
                                if (currentSeletedNode != null && currentSeletedNode.Text != "Add New")
                                {
                                    if (((Map.Entities.DemogVars)item.Tag).ParentID == ((Map.Entities.DemogVars)currentSeletedNode.Tag).ParentID)
                                    {
                                        int num1 = -1;
                                        // num1 is the index of the copy just added, which is the
                                        // last child of the last root. For example, with 5
                                        // children after the removal step and 3 items, the second
                                        // item sits at index 6.
                                        num1 = LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes[LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes.Count - 1].Nodes.Count - 1;
                                        LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.SelectedNode = LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes[LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes.Count - 1].Nodes[num1];
                                    }
                                }
                            }
                        }
                        break;
                    case "linkLblSelectALayerAddDataLabel2":
                        // Slot 2 repeats the slot 1 steps on TreeControlSelectDataLabel2.
                        if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes.Count <= 0) return;
                        currentSeletedNode = LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.SelectedNode;
                        RemoveCurrentFileNodes(LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel2);
                        if (LANVARIO.Map.Entities.MapState.treeNodeListForCurrentFileDataSet.Count == 0) break;
                        foreach (LANVARIO.Map.Controls.TriStateTreeNode item in LANVARIO.Map.Entities.MapState.treeNodeListForCurrentFileDataSet)
                        {
                            LANVARIO.Map.Controls.TriStateTreeNode currentText = (LANVARIO.Map.Controls.TriStateTreeNode)item.Clone();
                            currentText.CheckboxVisible = false;
                            currentText.ContextMenuStrip = MenuStripCurrentFile;
                            if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes.Count > 0)
                            {
                                if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes[LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes.Count - 1] != null)
                                {
                                    LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes[LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes.Count - 1].Nodes.Add(currentText);
                                }
                                if (currentSeletedNode != null && currentSeletedNode.Text != "Add New")
                                {

                                    if (((Map.Entities.DemogVars)item.Tag).ParentID == ((Map.Entities.DemogVars)currentSeletedNode.Tag).ParentID)
                                    {
                                        int num1 = -1;
                                        num1 = LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes[LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes.Count - 1].Nodes.Count - 1;

                                        LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.SelectedNode =
                                        LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes[LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes.Count - 1].Nodes[num1];
                                    }
                                }

                            }
                        }
                        break;
                    case "linkLblSelectALayerAddDataLabel3":
                        // Slot 3 repeats the slot 1 steps on TreeControlSelectDataLabel3.
                        if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes.Count <= 0) return;
                        currentSeletedNode = LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.SelectedNode;
                        RemoveCurrentFileNodes(LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel3);
                        if (LANVARIO.Map.Entities.MapState.treeNodeListForCurrentFileDataSet.Count == 0) break;
                        foreach (LANVARIO.Map.Controls.TriStateTreeNode item in LANVARIO.Map.Entities.MapState.treeNodeListForCurrentFileDataSet)
                        {
                            LANVARIO.Map.Controls.TriStateTreeNode currentText = (LANVARIO.Map.Controls.TriStateTreeNode)item.Clone();
                            currentText.CheckboxVisible = false;
                            currentText.ContextMenuStrip = MenuStripCurrentFile;
                            if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes.Count > 0)
                            {
                                if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes[LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes.Count - 1] != null)
                                {
                                    LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes[LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes.Count - 1].Nodes.Add(currentText);
                                }
                                if (currentSeletedNode != null && currentSeletedNode.Text != "Add New")
                                {
                                    if (((Map.Entities.DemogVars)item.Tag).ParentID == ((Map.Entities.DemogVars)currentSeletedNode.Tag).ParentID)
                                    {
                                        int num1 = -1;
                                        num1 = LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes[LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes.Count - 1].Nodes.Count - 1;

                                        LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.SelectedNode =
                                        LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes[LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes.Count - 1].Nodes[num1];
                                    }
                                }
                            }
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                // The boolean that HandleException returns is not checked, so the method does not
                // rethrow on its own.
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// This method cleans Labels which are displayed on the map
        /// </summary>
        public void CleanLabel1FromMap()
        {
            // Removes data label slot 1 from both CustomLabelHelper tables and resets its label.
            // Unlike the clear button, it keeps the tree selection, _treeNodeSelectDataLabel1 and
            // the tooltip as they are.
            if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(1))
            {
                LANVARIO.Map.Controls.CustomLabelHelper.Instance.SeletedDataLabel.Remove(1);
            }
            if (LANVARIO.Map.Controls.CustomLabelHelper.Instance._DataLabelTable.ContainsKey(1))
            {
                LANVARIO.Map.Controls.CustomLabelHelper.Instance._DataLabelTable.Remove(1);
            }

            lblSelectALayerAddDataLabel1.Text = "Current: No layer selected";
        }


        /// <summary>
        /// This method cleans Labels which are displayed on the map
        /// </summary>
        public void CleanLabel2FromMap()
        {
            // The same as CleanLabel1FromMap, for key 2 and its label.
            if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(2))
            {
                LANVARIO.Map.Controls.CustomLabelHelper.Instance.SeletedDataLabel.Remove(2);
            }
            if (LANVARIO.Map.Controls.CustomLabelHelper.Instance._DataLabelTable.ContainsKey(2))
            {
                LANVARIO.Map.Controls.CustomLabelHelper.Instance._DataLabelTable.Remove(2);
            }

            lblSelectALayerAddDataLabel2.Text = "Current: No layer selected";
        }

        /// <summary>
        /// This method cleans Labels which are displayed on the map
        /// </summary>
        public void CleanLabel3FromMap()
        {
            // The same as CleanLabel1FromMap, for key 3 and its label.
            if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(3))
            {
                LANVARIO.Map.Controls.CustomLabelHelper.Instance.SeletedDataLabel.Remove(3);
            }
            if (LANVARIO.Map.Controls.CustomLabelHelper.Instance._DataLabelTable.ContainsKey(3))
            {
                LANVARIO.Map.Controls.CustomLabelHelper.Instance._DataLabelTable.Remove(3);
            }

            lblSelectALayerAddDataLabel3.Text = "Current: No layer selected";
        }

        /// <summary>
        ///This method cleans all  Labels which are displayed on the map
        /// </summary>
        public void CleanLabelsFromMap()
        {
            #region To Clean Labels from map
            // Slot 1 is cleaned unless a node is cached in _treeNodeSelectDataLabel1 while the
            // tree shows no selection; only that one combination leaves the slot's tables
            // untouched.
            if (_treeNodeSelectDataLabel1 == null || LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.SelectedNode != null)
            {

                CleanLabel1FromMap();
            }

            // The same rule for slot 2, using its own cached node and tree.
            if (_treeNodeSelectDataLabel2 == null || LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.SelectedNode != null)
            {
                CleanLabel2FromMap();
            }

            // The same rule for slot 3, using its own cached node and tree.
            if (_treeNodeSelectDataLabel3 == null || LANVARIO.Map.Controls.CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.SelectedNode != null)
            {
                CleanLabel3FromMap();
            }

            // The text style is reset only when the display setting is not marked "Current:
            // Custom", so a custom style survives this clean.
            if (lblChangeDispSettingAddDataLabel1.Text != "Current: Custom")
            {
                // The style dialog may not exist yet, so the font is replaced only when it does;
                // the label is reset to default either way.
                if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.DataLabelTextStyleDlg != null)
                {
                    // The default font is Arial at size 10, with RGB(0, 0, 255) and black as its
                    // two colors, normal face and weight, and a shadow decoration.
                    LANVARIO.Map.Controls.CustomLabelHelper.Instance.DataLabelTextStyleDlg.FontStyle = new MapInfo.Styles.Font(
                                "Arial", 10,
                                System.Drawing.Color.FromArgb(0, 0, 255),
                                System.Drawing.Color.Black,
                                MapInfo.Styles.FontFaceStyle.Normal,
                                MapInfo.Styles.FontWeight.Normal,
                                MapInfo.Styles.TextEffect.None,
                                MapInfo.Styles.TextDecoration.Shadow,
                                MapInfo.Styles.TextCase.Default,
                                false, false);
                }
                lblChangeDispSettingAddDataLabel1.Text = "Current: default";
            }

            // ClearDataLabelSelection runs on every call, after the per-slot cleans, whichever
            // slots were cleaned.
            LANVARIO.Map.Controls.CustomLabelHelper.Instance.ClearDataLabelSelection();
            #endregion
        }

        /// <summary>
        /// This method cleans the custom area from data layers
        /// </summary>
        public void CleanCustomArea()
        {
            #region Clean Custom Area from map
            //resetting the label
            lblCustomArea.Text = "Current: None";

            // unchecking all the check boxes in custom area
            Array.ForEach(customAreaTreeControl.Tree.Nodes.OfType<LANVARIO.Map.Controls.TriStateTreeNode>().ToArray(),
                node =>
                {
                    // Only the root nodes of the custom area tree are unchecked. ToArray takes a
                    // snapshot, so the loop does not walk the live collection.
                    node.Checked = false;
                });
            // The manager clears its custom area after the tree checkboxes have been reset.
            _mapConfigManager.ClearCustomArea();
            #endregion
        }

        /// <summary>
        /// This Method removes Range theme from the map.
        /// </summary>
        public void CleanRangeThematicfromMap()
        {
            #region Clean Range themes from map
            //resetting the labels
            lblSelectALayerThematicShading.Text = "Current: " + ConstantHelper.DEFAULTRANGEDTHEMEFILTER;

            //resetting settings from the user control and from the Theme File
            lblChangeDispSettingThematicShading.Text = "Current: default";

            //removing the Range theme from the Data Layer
            LANVARIO.Map.Manager.ThemeManager.Instance.RemoveRangeTheme();

            // Only the children of each root are unchecked, and the roots keep their checked
            // state. ToArray snapshots each node collection before it is iterated.
            Array.ForEach(selectDataLayerRangeThemeTreeControl.Tree.Nodes.OfType<LANVARIO.Map.Controls.TriStateTreeNode>().ToArray(),
                node =>
                {
                    Array.ForEach(node.Nodes.OfType<LANVARIO.Map.Controls.TriStateTreeNode>().ToArray(),
                        childNode =>
                        {
                            childNode.Checked = false;
                        });
                });
            #endregion
        }

        /// <summary>
        /// This methods loads Default Setting for Range Overlay
        /// </summary>
        public void LoadDefaultRangeSetting()
        {
            #region Method to revert back to the Default Settings for the modify Range/Overlay dialog

            // Nothing is reset when the ThemeManager singleton is null.
            if (LANVARIO.Map.Manager.ThemeManager.Instance != null)
            {
                // The stored range settings are nulled, then
                // _mapConfigSettingModifyRangeOverlayDialog is replaced with a new dialog built
                // for ThemeType.Range. LoadDefaultOverlaySetting reuses the same field for the
                // overlay type, so the field holds the dialog from whichever of the two ran last.
                LANVARIO.Map.Manager.ThemeManager.Instance.DefaultRangeThemeChangeSettings = null;
                _mapConfigSettingModifyRangeOverlayDialog = new LANVARIO.Map.Controls.ModifyRange_OverLaySettings(LANVARIO.Map.Manager.ThemeType.Range);

                // The range apply preference goes back to Default after the dialog is rebuilt.
                LANVARIO.Map.Manager.ThemeManager.Instance.IsModifyThemeApply = LANVARIO.Map.Controls.ThemeShadingApplyPrefrence.Default;


            }

            #endregion
        }

        /// <summary>
        /// This methods loads Default Setting for Location Map
        /// </summary>
        public void LoadDefaultLocationMapSetting()
        {
            #region Method to revert back to the Default Settings for the Location Map

            // Only the stored branch location map settings are reset; when the singleton is null
            // there is nothing to reset.
            if (LANVARIO.Map.Manager.ThemeManager.Instance != null)
            {
                LANVARIO.Map.Manager.ThemeManager.Instance.DefaultBranchLocationMapSettings = null;
            }

            #endregion
        }

        /// <summary>
        /// This method Loads Default settings for Data Label
        /// </summary>
        public void LoadDefaultDatalabel()
        {
            // The data label settings are dropped and the font is replaced with
            // GetDefaultDataLabelFont, so both return to their defaults together.
            LANVARIO.Map.Controls.CustomLabelHelper.Instance.dataLabelSetting = null;
            LANVARIO.Map.Controls.CustomLabelHelper.Instance.DataLabelFont = LANVARIO.Map.Controls.CustomLabelHelper.Instance.GetDefaultDataLabelFont();
        }

        /// <summary>
        /// This Method removes Pie chart from the map
        /// </summary>
        public void CleanPieThematicfromMap()
        {
            #region Clean Pie themes from map
            // Clears the held pie frame settings, then the labels and the apply flag, and finally
            // asks ThemeManager to remove the chart.
            LANVARIO.Map.Manager.ThemeManager.Instance._PieFrameThemeCurrentSettings = null;
            //resetting the labels
            lblSelectALayerPieChart.Text = "Current: No layer selected";

            //resetting settings from the user control and from the Theme File
            lblChangeDispSettingPieChart.Text = "Current: default";

            // ApplyPieTheme is turned off before ReomvePieChart is called.
            LANVARIO.Map.Manager.ThemeManager.Instance.ApplyPieTheme = false;
            //removing Pie chart
            LANVARIO.Map.Manager.ThemeManager.Instance.ReomvePieChart();
            #endregion
        }

        /// <summary>
        /// This methods loads Default Setting for Pie Chart
        /// </summary>
        public void LoadDefaltPieSetting()
        {
            #region Method to revert back to the Default Settings for the Modify Pie Chart
            // The stored default pie settings are nulled and the apply preference goes back to
            // Default, but only when the singleton exists.
            if (LANVARIO.Map.Manager.ThemeManager.Instance != null)
            {
                LANVARIO.Map.Manager.ThemeManager.Instance.DefaultPieChartChangeSettings = null;
                // _pieChartSetting is replaced with a new instance rather than reset in place.
                _pieChartSetting = new LANVARIO.Map.Controls.PIEChartChangeSetting();
                LANVARIO.Map.Manager.ThemeManager.Instance.IsModifyPieApply = LANVARIO.Map.Controls.PieApplyPrefrence.Default;
            }
            // When the map control holds default pie settings, their ReApplyPieOnZoomChange value
            // is copied onto the map control itself.
            if (LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.DefaultPieChartSettings != null)
            {
                LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.ReApplyPieOnZoomChange = LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.DefaultPieChartSettings.ReApplyPieOnZoomChange;
            }
            #endregion
        }

        /// <summary>
        /// This Method removes Dot Density on the map
        /// </summary>
        public void CleanDotDensityThematicfromMap()
        {
            #region Clean Dot Desnity themes from map
            //resetting the labels

            lblSelectALayerDotDensity.Text = "Current: No layer selected";
            // ApplyDotDensity is switched off and the name and layer emptied before
            // RemoveDotDensityTheme(true), matching the clear button case, which also turns
            // ApplyDotDensity off.
            LANVARIO.Map.Manager.ThemeManager.Instance.ApplyDotDensity = false;
            // The name is emptied here, whereas the clear button case sets it to the no-layer
            // text.
            LANVARIO.Map.Manager.ThemeManager.Instance.ApplyDotDensityName = string.Empty;
            LANVARIO.Map.Manager.ThemeManager.Instance.ApplyDotDensityThemeLayer = null;
            //removing the Dot density theme from the Data Layer
            LANVARIO.Map.Manager.ThemeManager.Instance.RemoveDotDensityTheme(true);


            // As with the range tree, only the children of each root are unchecked.
            Array.ForEach(TreeControlDotDensity.Tree.Nodes.OfType<LANVARIO.Map.Controls.TriStateTreeNode>().ToArray(),
               node =>
               {
                   Array.ForEach(node.Nodes.OfType<LANVARIO.Map.Controls.TriStateTreeNode>().ToArray(),
                       childNode =>
                       {
                           childNode.Checked = false;
                       });
               });
            #endregion
        }

        /// <summary>
        /// This methods clean dot density thematics
        /// </summary>
        public void CleanDotDensityThematic()
        {
            #region Clean Dot Desnity themes
            //resetting the labels
            LANVARIO.Map.Manager.ThemeManager.Instance.ApplyDotDensityName = string.Empty;
            // Unlike CleanDotDensityThematicfromMap, this leaves the label text and
            // ApplyDotDensity as they are and passes false to RemoveDotDensityTheme.
            LANVARIO.Map.Manager.ThemeManager.Instance.ApplyDotDensityThemeLayer = null;
            //removing the Dot density theme from the Data Layer
            LANVARIO.Map.Manager.ThemeManager.Instance.RemoveDotDensityTheme(false);


            // Children of each root are unchecked the same way as in the full clean.
            Array.ForEach(TreeControlDotDensity.Tree.Nodes.OfType<LANVARIO.Map.Controls.TriStateTreeNode>().ToArray(),
               node =>
               {
                   Array.ForEach(node.Nodes.OfType<LANVARIO.Map.Controls.TriStateTreeNode>().ToArray(),
                       childNode =>
                       {
                           childNode.Checked = false;
                       });
               });
            #endregion
        }

        /// <summary>
        /// This methods loads Default Setting for Dot Density
        /// </summary>
        public void LoadDefaultDotDensitySetting()
        {
            #region Method to revert back to the Default Settings for the Modify Dot Density dialog
            // A new DotDensityChangeSetting replaces the form's copy and the dialog preference
            // goes back to Default; nothing is reset when ThemeManager.Instance is null.
            if (LANVARIO.Map.Manager.ThemeManager.Instance != null)
            {
                LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting = null;
                _dotDensitySetting = new LANVARIO.Map.Controls.DotDensityChangeSetting();
                LANVARIO.Map.Manager.ThemeManager.Instance.IsDotDensityDialogApply = LANVARIO.Map.Controls.DotDensityPrefrence.Default;
            }
            #endregion
        }

        /// <summary>
        /// This Method removes Thematic Overlay from the map
        /// </summary>
        public void CleanThematicOverlayfromMap()
        {
            #region Clean Thematic Overlay themes from map
            //resetting the labels
            lblSelectALayerThematicOverlay.Text = "Current: No layer selected";
            // ApplyThematicOverlay is turned off before RemoveThematicOverlayTheme(true). This is
            // the same flag the overlay clear button sets, but the overlay name and selected layer
            // set there are not touched here.
            LANVARIO.Map.Manager.ThemeManager.Instance.ApplyThematicOverlay = false;
            //removing Thematic Overlay theme from Data Layer
            LANVARIO.Map.Manager.ThemeManager.Instance.RemoveThematicOverlayTheme(true);

            // Children of each overlay root are unchecked, and the roots keep their state.
            Array.ForEach(selectDataLayerOverlayTreeControl.Tree.Nodes.OfType<LANVARIO.Map.Controls.TriStateTreeNode>().ToArray(),
                node =>
                {
                    Array.ForEach(node.Nodes.OfType<LANVARIO.Map.Controls.TriStateTreeNode>().ToArray(),
                        childNode =>
                        {
                            childNode.Checked = false;
                        });
                });
            #endregion
        }

        /// <summary>
        /// This method cleans thematic overlay
        /// </summary>
        public void CleanThematicOverlay()
        {
            #region Clean Thematic Overlay themes
            // This variant leaves the label text alone and passes false instead of true to
            // RemoveThematicOverlayTheme.
            LANVARIO.Map.Manager.ThemeManager.Instance.ApplyThematicOverlay = false;
            //removing Thematic Overlay theme from Data Layer
            LANVARIO.Map.Manager.ThemeManager.Instance.RemoveThematicOverlayTheme(false);

            // The same child-only unchecking as in CleanThematicOverlayfromMap.
            Array.ForEach(selectDataLayerOverlayTreeControl.Tree.Nodes.OfType<LANVARIO.Map.Controls.TriStateTreeNode>().ToArray(),
                node =>
                {
                    Array.ForEach(node.Nodes.OfType<LANVARIO.Map.Controls.TriStateTreeNode>().ToArray(),
                        childNode =>
                        {
                            childNode.Checked = false;
                        });
                });

            #endregion
        }

        /// <summary>
        /// This method loads Default setting for thematic Overlay
        /// </summary>
        public void LoadDefaultOverlaySetting()
        {
            #region Method to revert back to the Default Settings for the Thematic Overlay dialog

            // Mirrors LoadDefaultRangeSetting for the overlay type; nothing is reset when the
            // singleton is null.
            if (LANVARIO.Map.Manager.ThemeManager.Instance != null)
            {
                // The stored overlay settings are nulled before the dialog is built.
                LANVARIO.Map.Manager.ThemeManager.Instance.DefaultOverlayThemeChangeSettings = null;
                // The shared dialog field now holds a dialog built for ThemeType.Overlay.
                _mapConfigSettingModifyRangeOverlayDialog = new LANVARIO.Map.Controls.ModifyRange_OverLaySettings(LANVARIO.Map.Manager.ThemeType.Overlay);
                // The property was set to null just above, so it is non-null here only if building
                // the ModifyRange_OverLaySettings dialog assigned it; in that case its SpreadBy is
                // forced to "None".
                if (LANVARIO.Map.Manager.ThemeManager.Instance.DefaultOverlayThemeChangeSettings != null)
                {
                    LANVARIO.Map.Manager.ThemeManager.Instance.DefaultOverlayThemeChangeSettings.SpreadBy = "None";
                }
                // The overlay apply preference is reset last, after any SpreadBy override.
                LANVARIO.Map.Manager.ThemeManager.Instance.IsModifyOverlayApply = LANVARIO.Map.Controls.ThemeOverlayApplyPrefrence.Default;

            }
            #endregion
        }
    }
}
