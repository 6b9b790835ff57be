/*
 * Opens the popup trees on this form where the user picks a data layer for dot density, thematic
 * overlay and range shading themes, or picks custom or assessment areas, and runs the pie chart
 * wizard. Each Show method hides the other popups, rebuilds or reselects its tree, places the
 * popup just under the link label that opened it, and records that link's name in both
 * MapState.CurrentType and _currentOpenMapDataWindow. Because each open reloads the root tree, the
 * earlier choice is found again by the Check and DoFind helpers, which search a tree for a stored
 * DemogVars or CustomArea and cache the node in fields such as _treeNodeThematicShading.
 * DoFindThematicNode follows a backslash path one level at a time, loading child nodes through
 * CustomLabelHelper as it goes. The pie methods copy the pie column map to and from a saved copy
 * so a later restore can undo the wizard.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Manager;
using LANVARIO.Map.Events;
using WKFS.Wiz.Context;
using System.Collections.ObjectModel;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;

namespace LANVARIO.Map.View
{
    public partial class MapConfigSettingForm : BaseForm
    {
        #region Private Methods

        /// <summary>
        /// Opens the dot density layer popup. Exceptions in any step go to the "ExceptionPolicy"
        /// handling policy instead of reaching the caller.
        /// </summary>
        private void ShowDotDensityThemeMapDataLayerDialog()
        {
            try
            {
                // Checkboxes are turned off so the tree selects a single layer.
                TreeControlDotDensity.Tree.CheckBoxes = false;
                MapState.CurrentType = "linkLblSelectALayerDotDensity";
                // Of the three layer popups here, only dot density may show the reminder dialog
                // first (see ShowDialogBox).
                ShowDialogBox();
                SetMapDataSettings(TreeControlDotDensity);

                // Places the popup 15 pixels below the link label, adding the label's offset to
                // its group box's position.
                TreeControlDotDensity.Location = new System.Drawing.Point(grpBoxDotDensity.Location.X + linkLblSelectALayerDotDensity.Location.X, grpBoxDotDensity.Location.Y + linkLblSelectALayerDotDensity.Location.Y + 15);
                // The root tree is reloaded on every open, which drops earlier expansion and
                // selection. The previous choice therefore has to be searched for again.
                CustomLabelHelper.Instance.LoadMapDataRootTreeView(TreeControlDotDensity.Tree, string.Empty);
                // The search runs only if no node is cached and the label does not contain "NO
                // LAYER SELECTED", compared in upper case. A label reset to no layer therefore
                // leaves the tree unselected.
                if (this._treeNodeDotDensity == null && this.lblSelectALayerDotDensity.Text.ToUpper().IndexOf("NO LAYER SELECTED") < 0)
                {
                    CheckDotDensityNode();
                }

                // If the cached node is null but the tree still has a selected node, this
                // assignment clears that selection.
                if (this._treeNodeDotDensity != null || TreeControlDotDensity.Tree.SelectedNode != null)
                {
                    TreeControlDotDensity.Tree.SelectedNode = _treeNodeDotDensity;
                }
                _currentOpenMapDataWindow = "linkLblSelectALayerDotDensity";
                TreeControlDotDensity.Show();
                // Scrolls the form's panel so the popup that was just placed is visible.
                panel1.ScrollControlIntoView(TreeControlDotDensity);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Opens the thematic overlay popup in the same way as dot density, except that there is no
        /// reminder dialog and no label check before the cached node is searched for.
        /// </summary>
        private void ShowOverlayThemeMapDataLayerDialog()
        {
            try
            {
                selectDataLayerOverlayTreeControl.Tree.CheckBoxes = false;
                MapState.CurrentType = "linkLblSelectALayerThematicOverlay";
                SetMapDataSettings(selectDataLayerOverlayTreeControl);

                selectDataLayerOverlayTreeControl.Location = new System.Drawing.Point(grpBoxThematicOverlay.Location.X + linkLblSelectALayerThematicOverlay.Location.X, grpBoxThematicOverlay.Location.Y + linkLblSelectALayerThematicOverlay.Location.Y + 15);
                CustomLabelHelper.Instance.LoadMapDataRootTreeView(selectDataLayerOverlayTreeControl.Tree, string.Empty);
                if (this._treeNodeThematicOverlay == null)
                {
                    // The search runs only while nothing is cached. Once a node is cached, later
                    // opens reuse it and do not search again.
                    CheckThematicOverlayNode();
                }

                if (this._treeNodeThematicOverlay != null || selectDataLayerOverlayTreeControl.Tree.SelectedNode != null)
                {
                    selectDataLayerOverlayTreeControl.Tree.SelectedNode = this._treeNodeThematicOverlay;
                }
                _currentOpenMapDataWindow = "linkLblSelectALayerThematicOverlay";
                selectDataLayerOverlayTreeControl.Show();
                panel1.ScrollControlIntoView(selectDataLayerOverlayTreeControl);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Opens the range (thematic shading) popup. CheckThematicNode restores either the default
        /// filter layer or the last shading layer.
        /// </summary>
        private void ShowRangeThemeMapDataLayerDialog()
        {
            try
            {
                selectDataLayerRangeThemeTreeControl.Tree.CheckBoxes = false;
                MapState.CurrentType = "linkLblSelectALayerThematicShading";
                SetMapDataSettings(selectDataLayerRangeThemeTreeControl);

                // Placed relative to grpBoxChooseData, the group box that holds the shading link
                // label.
                selectDataLayerRangeThemeTreeControl.Location = new System.Drawing.Point(grpBoxChooseData.Location.X + linkLblSelectALayerThematicShading.Location.X, grpBoxChooseData.Location.Y + linkLblSelectALayerThematicShading.Location.Y + 15);
                CustomLabelHelper.Instance.LoadMapDataRootTreeView(selectDataLayerRangeThemeTreeControl.Tree, string.Empty);

                if (this._treeNodeThematicShading == null)
                {
                    CheckThematicNode();
                }

                if (this._treeNodeThematicShading != null || selectDataLayerRangeThemeTreeControl.Tree.SelectedNode != null)
                {
                    selectDataLayerRangeThemeTreeControl.Tree.SelectedNode = this._treeNodeThematicShading;
                }
                _currentOpenMapDataWindow = "linkLblSelectALayerThematicShading";
                selectDataLayerRangeThemeTreeControl.Show();
                panel1.ScrollControlIntoView(selectDataLayerRangeThemeTreeControl);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Shows the custom area list dialog.
        /// </summary>
        private void ShowCustomAreaListDialog()
        {
            try
            {
                // Setting the radio button first keeps the area type shown on the form in step
                // with the list that is about to open.
                radioBtnCustomArea.Checked = true;
                // Ensure there are no calls already in progress or else we will lock
                _mapConfigManager.WaitForCustomAreaThreadExit();

                // Only these three popups are hidden here; this method does not call
                // SetMapDataSettings.
                assessmentAreaTreeControl.Hide();
                selectDataLayerRangeThemeTreeControl.Hide();
                selectDataLayerOverlayTreeControl.Hide();

                // The first checked radio button wins, in the order tract, county, MSA, state. If
                // none is checked, Tract is used.
                var areaType = radioBtnCensusTract.Checked ? AreaType.Tract :
                radioBtnCountry.Checked ? AreaType.County :
                radioBtnMSA.Checked ? AreaType.MSA :
                radioBtnState.Checked ? AreaType.State : AreaType.Tract;

                _mapConfigManager.SelectCustomAreasTree(customAreaTreeControl.Tree, areaType);

                // Only top-level nodes are unchecked, so CheckCustomAreaNode can then re-check the
                // last saved selection from a clean state.
                Array.ForEach(customAreaTreeControl.Tree.Nodes.OfType<TriStateTreeNode>().ToArray(), customAreaTreeNode =>
                {
                    customAreaTreeNode.Checked = false;
                });

                CheckCustomAreaNode();

                customAreaTreeControl.Show();
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Opens the assessment area list after loading assessment data for CensusYear. Both
        /// loaders are called before the tree is reselected from the manager.
        /// </summary>
        private void ShowAssessmentAreaListDialog()
        {
            try
            {
                radioBtnUserDefineAssessment.Checked = true;
                StartThreadsForAssessmentDataTree(CensusYear, false);
                GetAssessmentAreaFromDB(CensusYear, false);

                customAreaTreeControl.Hide();
                selectDataLayerRangeThemeTreeControl.Hide();
                selectDataLayerOverlayTreeControl.Hide();
                // The manager reselects the stored assessment areas in the tree before the popup
                // is shown.
                _mapConfigManager.SelectAssessmentAreas(assessmentAreaTreeControl.Tree);
                assessmentAreaTreeControl.Show();
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// To display Pie Chart wizard
        /// </summary>
        public void OpenPieWizardDialogBox()
        {
            // Both the current type and the open window are set to the pie chart link, and every
            // other popup is hidden before the modal wizard opens.
            MapState.CurrentType = "linkLblSelectALayerPieChart";
            _currentOpenMapDataWindow = "linkLblSelectALayerPieChart";
            selectDataLayerRangeThemeTreeControl.Hide();
            selectDataLayerOverlayTreeControl.Hide();
            assessmentAreaTreeControl.Hide();
            customAreaTreeControl.Hide();

            // Takes a snapshot of the pie columns into LastPieColumnsInformation before the wizard
            // can change them. RestorePieWizardDialogBox copies this snapshot back.
            ThemeManager.Instance.LastPieColumnsInformation.Clear();
            foreach (string key in ThemeManager.Instance.PieColumnsInformation.Keys)
            {
                ThemeManager.Instance.LastPieColumnsInformation.Add(key, ThemeManager.Instance.PieColumnsInformation[key]);
            }
            // The flag passed to Setup is true when no pie theme is applied.
            _pieChartWizard.Setup(!ThemeManager.Instance.ApplyPieTheme);
            // OK applies the pie theme. A cancel that leaves no columns resets the theme, both
            // labels and the default settings. A cancel that leaves columns keeps the theme
            // applied.
            if (_pieChartWizard.ShowPieChatDialog() == System.Windows.Forms.DialogResult.OK)
            {
                ThemeManager.Instance.ApplyPieTheme = true;
            }
            else if (ThemeManager.Instance.PieColumnsInformation.Count == 0)
            {
                ThemeManager.Instance.ApplyPieTheme = false;
                this.lblSelectALayerPieChart.Text = "Current: No layer selected";
                this.lblChangeDispSettingPieChart.Text = "Current: default";
                ThemeManager.Instance.DefaultPieChartChangeSettings = null;
            }
            else
            {
                ThemeManager.Instance.ApplyPieTheme = true;
            }

            // GetPieCoulmn builds the label text, and the tooltip gets the same text passed
            // through SplitToolTipForAssessment.
            string result = ThemeManager.Instance.GetPieCoulmn();
            if (!string.IsNullOrEmpty(result))
            {
                this.lblSelectALayerPieChart.Text = "Current: " + result;
                this.toolTipMapConfigSetting.SetToolTip(this.lblSelectALayerPieChart, "Current: " + SplitToolTipForAssessment(ThemeManager.Instance.GetPieCoulmn()));
            }
            else
            {
                this.lblSelectALayerPieChart.Text = "Current: No layer selected";
            }

            // Labels over 40 characters are cut to their first 39 characters, with a leading space
            // and "..." added. For example, a 44-character "Current: ..." label becomes a space,
            // 39 characters and "...". Shorter labels only get the leading space, and their
            // tooltip is set to that text.
            if (this.lblSelectALayerPieChart.Text.Length > 40)
            {
                this.lblSelectALayerPieChart.Text = string.Format(" {0}...", this.lblSelectALayerPieChart.Text.Substring(0, 39));
            }
            else
            {
                this.lblSelectALayerPieChart.Text = string.Format(" {0}", this.lblSelectALayerPieChart.Text);
                this.toolTipMapConfigSetting.SetToolTip(this.lblSelectALayerPieChart, lblSelectALayerPieChart.Text);
            }
        }

        /// <summary>
        /// To display Restore Settings Pie Chart wizard
        /// </summary>
        public void RestorePieWizardDialogBox()
        {
            // Rolls back to the pie columns saved by the last OpenPieWizardDialogBox and rebuilds
            // the pie theme from them.
            MapState.CurrentType = "linkLblSelectALayerPieChart";
            _currentOpenMapDataWindow = "linkLblSelectALayerPieChart";
            selectDataLayerRangeThemeTreeControl.Hide();
            selectDataLayerOverlayTreeControl.Hide();
            assessmentAreaTreeControl.Hide();
            customAreaTreeControl.Hide();

            // Reverse copy: LastPieColumnsInformation overwrites the live column map.
            ThemeManager.Instance.PieColumnsInformation.Clear();
            foreach (string key in ThemeManager.Instance.LastPieColumnsInformation.Keys)
            {
                ThemeManager.Instance.PieColumnsInformation.Add(key, ThemeManager.Instance.LastPieColumnsInformation[key]);
            }
            _pieChartWizard.Setup(!ThemeManager.Instance.ApplyPieTheme);
            // With columns left, the chart is shown and the theme applied. With none, the theme is
            // turned off and both labels go back to their default text.
            if (ThemeManager.Instance.PieColumnsInformation.Count > 0)
            {

                ShowPieChart(false);
                ThemeManager.Instance.ApplyPieTheme = true;
                this.lblSelectALayerPieChart.Text = "Current: " + ThemeManager.Instance.GetPieCoulmn();
            }
            else
            {
                ThemeManager.Instance.ApplyPieTheme = false;
                this.lblSelectALayerPieChart.Text = "Current: No layer selected";
                this.lblChangeDispSettingPieChart.Text = "Current: default";
            }

            // Unlike the open path, long labels here are cut to 39 characters with no leading
            // space and no "...".
            if (this.lblSelectALayerPieChart.Text.Length > 40)
            {
                this.lblSelectALayerPieChart.Text = lblSelectALayerPieChart.Text.Substring(0, 39);
            }
            this.toolTipMapConfigSetting.SetToolTip(this.lblSelectALayerPieChart, ThemeManager.Instance.GetPieCoulmn());
            // The theme manager is given a reference to this form before ApplyModifyPieTheme
            // rebuilds the pie theme.
            ThemeManager.Instance.MapConfigSetting = this;

            //Recreate pie chart theme

            ThemeManager.Instance.ApplyModifyPieTheme();

            // Clears the wizard's add history after the rollback has been applied.
            _pieChartWizard.CleanAddHistory();
        }
        /// <summary>
        /// If there are any items selected then check those
        /// </summary>
        private void CheckCustomAreaNode()
        {
            // Looks up each saved custom area in the rebuilt tree and checks its node. Areas with
            // an empty or null DisplayName are skipped.
            if (_mapConfigManager.CountSelectedCustomAreas > 0)
            {
                foreach (CustomArea customArea in _mapConfigManager.LastSelectedCustomArea)
                {
                    if (customArea.DisplayName != null && !string.IsNullOrEmpty(customArea.DisplayName))
                    {
                        TriStateTreeNode customAreaNode = DoFindAreaNode(customAreaTreeControl.Tree.Nodes, customArea);

                        // Nothing is checked while the label reads "Current: None", so a cleared
                        // selection does not come back.
                        if (customAreaNode != null && this.lblCustomArea.Text != "Current: None")
                        {
                            customAreaNode.Checked = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Depth-first search that returns the first node, in preorder, whose text matches name
        /// ignoring case. Returns null if none matches. Every node must be a TriStateTreeNode, or
        /// the foreach cast throws.
        /// </summary>
        private TriStateTreeNode DoFindAreaNode(TreeNodeCollection treeNodes, string name)
        {
            foreach (TriStateTreeNode treeNode in treeNodes)
            {
                if (String.Compare(treeNode.Text, name, true) == 0)
                    return treeNode;
                else if (treeNode.Nodes != null && treeNode.Nodes.Count > 0)
                {
                    TriStateTreeNode childNode = DoFindAreaNode(treeNode.Nodes, name);
                    if (childNode != null)
                        return childNode;
                }
            }

            return null;
        }

        /// <summary>
        /// Matches on the trimmed DisplayName, ignoring case, and then requires the Tag's state,
        /// MSA and county codes to equal the area's codes. A text match with different codes does
        /// not search that node's children; the loop moves on to its siblings. Each matched node's
        /// Tag must be a CustomArea.
        /// </summary>
        private TriStateTreeNode DoFindAreaNode(TreeNodeCollection treeNodes, CustomArea custarea)
        {
            foreach (TriStateTreeNode treeNode in treeNodes)
            {
                if (String.Compare(treeNode.Text, custarea.DisplayName.Trim(), true) == 0)
                {
                    if (((CustomArea)treeNode.Tag).StateCode == custarea.StateCode && ((CustomArea)treeNode.Tag).MSACode == custarea.MSACode && ((CustomArea)treeNode.Tag).CountyCode == custarea.CountyCode)
                    {
                        return treeNode;
                    }
                }
                else if (treeNode.Nodes != null && treeNode.Nodes.Count > 0)
                {
                    TriStateTreeNode childNode = DoFindAreaNode(treeNode.Nodes, custarea);
                    if (childNode != null)
                    {
                        // The codes are checked again on the node returned by the recursive search
                        // before it is accepted.
                        if (((CustomArea)childNode.Tag).StateCode == custarea.StateCode && ((CustomArea)childNode.Tag).MSACode == custarea.MSACode && ((CustomArea)childNode.Tag).CountyCode == custarea.CountyCode)
                        {
                            return childNode;
                        }
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// checks the last selected thematic node
        /// </summary>
        private void CheckThematicNode()
        {
            // The default range path is split on backslashes. Its first segment names a root node
            // and its second names the child that holds the default filter leaf.
            string[] lardataColumnPath = ConstantHelper.DEFAULRANGEPARENTPATH.Split('\\');
           
            // When the label shows the default range filter, the default path is walked. Otherwise
            // the manager's last shading selection is searched for.
            if (this.lblSelectALayerThematicShading.Text == "Current: " + ConstantHelper.DEFAULTRANGEDTHEMEFILTER)
            {
                if (lardataColumnPath != null && lardataColumnPath.Length > 0)
                {
                    foreach (TriStateTreeNode Child in selectDataLayerRangeThemeTreeControl.Tree.Nodes)
                    {
                        if (Child.Text.ToUpper() == lardataColumnPath[0].ToString().ToUpper())
                        {
                           

                            TriStateTreeNode mdNode = null;

                            // A first child named "Dummy" marks a node whose children are not
                            // loaded yet, so they are loaded before searching. This check reads
                            // Nodes[0], so the root node must have at least one child.
                            if (Child.Nodes[0].Text.ToUpper() == "Dummy".ToUpper())
                            {
                                CustomLabelHelper.Instance.LoadMapDataChildsTreeView(Child, Child.Text);

                                foreach (TriStateTreeNode child1 in Child.Nodes)
                                {
                                    if (child1.Text.ToUpper() == lardataColumnPath[1].ToString())
                                    {
                                        // Grandchildren are loaded using the path "parent\child"
                                        // built from the node and its parent's text.
                                        CustomLabelHelper.Instance.LoadMapDataChildsTreeView(child1, child1.Parent.Text + "\\" + child1.Text);

                                        foreach (TriStateTreeNode child2 in child1.Nodes)
                                        {
                                            // The first leaf matching the default filter, ignoring
                                            // case, is taken and its parent expanded.
                                            if (child2.Text.ToUpper() == ConstantHelper.DEFAULTRANGEDTHEMEFILTER.ToUpper())
                                            {
                                                mdNode = child2;
                                                child1.Expand();
                                                break;
                                            }
                                        }
                                    }
                                }

                                // In this branch the cache is updated only when the leaf is found.
                                if (mdNode != null)
                                {
                                    selectDataLayerRangeThemeTreeControl.Tree.SelectedNode = mdNode;
                                    this._treeNodeThematicShading = mdNode;
                                }
                            }
                            else if (Child.Nodes.Count > 0)
                            {
                                foreach (TriStateTreeNode child1 in Child.Nodes)
                                {
                                    if (lardataColumnPath != null && lardataColumnPath.Length > 1 && child1.Text.ToUpper() == lardataColumnPath[1].ToString())
                                    {
                                        CustomLabelHelper.Instance.LoadMapDataChildsTreeView(child1, child1.Parent.Text + "\\" + child1.Text);
                                        foreach (TriStateTreeNode child2 in child1.Nodes)
                                        {
                                            if (child2.Text.ToUpper() == ConstantHelper.DEFAULTRANGEDTHEMEFILTER.ToUpper())
                                            {
                                                mdNode = child2;
                                                child1.Expand();
                                                break;
                                            }
                                        }
                                    }
                                }


                                if (mdNode != null)
                                {
                                    selectDataLayerRangeThemeTreeControl.Tree.SelectedNode = mdNode;
                                }

                                // In this branch the cache is overwritten even when nothing was
                                // found, so a miss here clears it.
                                this._treeNodeThematicShading = mdNode;
                            }
                        }
                    }
                }
            }
            else if (_mapConfigManager.LastSelectedThematicShading != null)
            {
                TriStateTreeNode themeNode = DoFindThematicNode(selectDataLayerRangeThemeTreeControl.Tree.Nodes, _mapConfigManager.LastSelectedThematicShading, 0);
                if (themeNode != null)
                {
                    // The whole tree is collapsed so that only the path down to the found node
                    // ends up open.
                    selectDataLayerRangeThemeTreeControl.Tree.CollapseAll();
                    selectDataLayerRangeThemeTreeControl.Tree.SelectedNode = themeNode;
                    selectDataLayerRangeThemeTreeControl.Tree.SelectedNode.Expand();

                }

                // The found node is cached only when the label does not say no layer is selected.
                if (this.lblSelectALayerThematicShading.Text.ToUpper().IndexOf("NO LAYER SELECTED") < 0)
                {
                    this._treeNodeThematicShading = themeNode;
                }
            }
        }

        /// <summary>
        /// checks the last selected thematic node
        /// </summary>
        private void CheckThematicOverlayNode()
        {
            // Restores the last overlay layer. The cache is assigned even when the search fails,
            // so a failed search leaves it null.
            if (ThemeManager.Instance.ThematicOverlaySelectedLayer != null)
            {
                TriStateTreeNode treenode = DoFindThematicNode(selectDataLayerOverlayTreeControl.Tree.Nodes, ThemeManager.Instance.ThematicOverlaySelectedLayer, 0);
                if (treenode != null)
                {
                    selectDataLayerOverlayTreeControl.Tree.CollapseAll();
                    selectDataLayerOverlayTreeControl.Tree.SelectedNode = treenode;
                    selectDataLayerOverlayTreeControl.Tree.SelectedNode.Expand();
                }
                _treeNodeThematicOverlay = treenode;
            }
        }

        /// <summary>
        /// Same restore as the overlay, for the dot density tree and its saved layer.
        /// </summary>
        private void CheckDotDensityNode()
        {
            if (ThemeManager.Instance.DotDensitySelectedLayer != null)
            {
                TriStateTreeNode treenode = DoFindThematicNode(TreeControlDotDensity.Tree.Nodes, ThemeManager.Instance.DotDensitySelectedLayer, 0);
                if (treenode != null)
                {
                    TreeControlDotDensity.Tree.CollapseAll();
                    TreeControlDotDensity.Tree.SelectedNode = treenode;
                    TreeControlDotDensity.Tree.SelectedNode.Expand();
                }
                _treeNodeDotDensity = treenode;
            }
        }

        /// <summary>
        /// Data labels 1, 2 and 3 are keyed by those numbers in SeletedDataLabel. Each method
        /// restores one label tree and caches its node, which may be null.
        /// </summary>
        private void CheckSelectDataLabel1Node()
        {
            if(CustomLabelHelper.Instance.SeletedDataLabel != null && CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(1))
            {
                TriStateTreeNode treenode = DoFindThematicNode(CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.Nodes, CustomLabelHelper.Instance.SeletedDataLabel[1], 0);
                if (treenode != null)
                {
                    CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.CollapseAll();
                    CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.SelectedNode = treenode;
                    CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.SelectedNode.Expand();
                }
                _treeNodeSelectDataLabel1 = treenode;
            } 
        }
        private void CheckSelectDataLabel2Node()
        {
            if (CustomLabelHelper.Instance.SeletedDataLabel != null && CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(2))
            {
                TriStateTreeNode treenode = DoFindThematicNode(CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.Nodes, CustomLabelHelper.Instance.SeletedDataLabel[2], 0);
                if (treenode != null)
                {
                    CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.CollapseAll();
                    CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.SelectedNode = treenode;
                    CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.SelectedNode.Expand();
                }
                _treeNodeSelectDataLabel2 = treenode;
            }
        }
        private void CheckSelectDataLabel3Node()
        {
            if (CustomLabelHelper.Instance.SeletedDataLabel != null && CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(3))
            {
                TriStateTreeNode treenode = DoFindThematicNode(CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.Nodes, CustomLabelHelper.Instance.SeletedDataLabel[3], 0);
                if (treenode != null)
                {
                    CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.CollapseAll();
                    CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.SelectedNode = treenode;
                    CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.SelectedNode.Expand();
                }
                _treeNodeSelectDataLabel3 = treenode;
            }
        }
        /// <summary>
        /// Finds the node for demogVars by following its parent path from the given level downward.
        /// Current-file variables use the single segment "Current File"; other variables split
        /// ParentID on backslashes. With no path, the result is null. When level equals the path
        /// length, VarName is matched among treeNodes. For example, ParentID "A\B" matches "A" at
        /// level 0, then "B" at level 1, then VarName among B's children at level 2.
        /// </summary>
        private TriStateTreeNode DoFindThematicNode(TreeNodeCollection treeNodes, DemogVars demogVars, int level)
        {
            List<string> parents = new List<string>();
            if (demogVars.IsFromCurrentFile == "1")
            {
                parents.Add("Current File");
            }
            else if (!string.IsNullOrEmpty(demogVars.ParentID))
            {
                parents = demogVars.ParentID.Split('\\').ToList();
            }

            if (parents.Count == 0)
                return null;
            if (level == parents.Count)
            {
                string name = demogVars.VarName;
                foreach (TriStateTreeNode node in treeNodes)
                {
                    if (String.Compare(node.Text, name, true) == 0)
                        return node;
                }
            }
            else
            {
                string nodePath = string.Empty;
                foreach (TriStateTreeNode node in treeNodes)
                {
                    nodePath = node.Text;
                    // nodePath holds only the node and its immediate parent, not the full
                    // ancestry. It is passed to the child loader.
                    if (node.Parent != null && !string.IsNullOrEmpty(node.Parent.Text))
                    {
                        nodePath = node.Parent.Text + "\\" + node.Text;
                    }

                    if (String.Compare(node.Text, parents[level], true) == 0)
                    {
                        CustomLabelHelper.Instance.LoadMapDataChildsTreeView(node, nodePath);
                        // When a "Current File" node lacks this variable, it is added through
                        // AddThemeCurrentFile. It is not added if it is the same variable as the
                        // node most recently deleted from the thematic tree.
                        if (String.Compare(nodePath, "Current File", true) == 0 && !ThemeManager.Instance.MapControl.CurrentFileNameExist(demogVars.VarName, node.Nodes))
                        {
                            if (ThemeManager.Instance.MapControl.nodeDeletedFromThematicTree != null && ThemeManager.Instance.MapControl.nodeDeletedFromThematicTree.Tag != null)
                            {
                                if ((ThemeManager.Instance.MapControl.nodeDeletedFromThematicTree.Tag as DemogVars).VarName != demogVars.VarName)
                                    AddThemeCurrentFile(demogVars);
                            }
                            else
                                AddThemeCurrentFile(demogVars);
                        }
                        // Only the first node whose text matches the segment is tried. If it has
                        // no children or the deeper search fails, the loop stops without trying
                        // later siblings.
                        if (node.Nodes != null && node.Nodes.Count > 0)
                        {
                            TriStateTreeNode childNode = DoFindThematicNode(node.Nodes, demogVars, level + 1);
                            if (childNode != null)
                                return childNode;
                            else
                                break;
                        }
                        else
                            break;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Adds a variable to the current-file data set when its table is "lardata", ignoring case,
        /// or when it comes from the current file. Other variables are ignored.
        /// </summary>
        public void AddThemeCurrentFile(DemogVars demogVars)
        {
            if (String.Compare(demogVars.Tables, "lardata", true) == 0 || demogVars.IsFromCurrentFile == "1")
            {
                ShowCurrentFileFilterDialogEventArgs e = new ShowCurrentFileFilterDialogEventArgs();
                e.IsOK = true;
                // A field name of "count", in any case, maps to Count; every other field name maps
                // to Amount.
                e.ColumnVlaue = (String.Compare(demogVars.FieldName, "count", true) == 0) ? ColumnValueType.Count : ColumnValueType.Amount;
                e.CurrentFileName = demogVars.VarName;
                e.FilterState = demogVars.FilterState;
                // The variable's aggregate expression becomes the WHERE clause of a single
                // custom-expression filter, with the variable's table as the alias.
                Filter filter = new Filter();
                filter.WHEREClause = demogVars.AggregateExpr;
                filter.Description = "";
                filter.TableAlias = demogVars.Tables;
                filter.Type = FilterType.CustomExpression;
                e.Filters = new Collection<Filter>();
                e.Filters.Add(filter);
                // The node is added only if that name is not already in
                // MapState.treeNodeListForCurrentFileDataSet, which prevents duplicates on
                // repeated searches.
                if (!ThemeManager.Instance.MapControl.CurrentFileNameExist(string.Empty, e.CurrentFileName, MapState.treeNodeListForCurrentFileDataSet, 0))
                {
                    AddNewNodeInCurrentFileNodes(e);
                }
            }
        }
        /// <summary>
        /// Default Dialog box
        /// </summary>
        private void ShowDialogBox()
        {
            // Shows the reminder dialog when the user's "DT" setting is missing or empty, or when
            // that date plus three months is on or before today.
            DateTime dateToday;
            dateToday = DateTime.Now.Date;

            DataTable dtUserSettings = null;
            string strReminderDate = string.Empty;

            dtUserSettings = SQLDBManager.Instance.GetUserSettings(MapState.CurrentUser.Id, "DT");

            if (dtUserSettings != null && dtUserSettings.Rows.Count > 0)
            {
                // Only the first column of the first row is read as the stored date.
                strReminderDate = dtUserSettings.Rows[0][0].ToString();
            }

            if (!string.IsNullOrEmpty(strReminderDate))
            {
                // The date is parsed with en-US culture. An unparseable value throws, which the
                // calling Show method's handler catches.
                if (DateTime.Parse(strReminderDate, new System.Globalization.CultureInfo("en-US")).AddMonths(3) <= dateToday)
                {
                    _reminderBox.ShowDialog();
                }
            }
            else
            {
                _reminderBox.ShowDialog();
            }
        }

        /// <summary>
        /// Hides every data popup, including the three data label trees and the current-file popup,
        /// then brings the given popup to the front. The popup is sized to 210 pixels high with a
        /// 180-pixel tree, and its back color is copied from the assessment area popup.
        /// </summary>
        private void SetMapDataSettings(TreeViewPopup treeViewPop)
        {
            selectDataLayerRangeThemeTreeControl.Hide();
            selectDataLayerOverlayTreeControl.Hide();
            assessmentAreaTreeControl.Hide();
            customAreaTreeControl.Hide();
            TreeControlDotDensity.Hide();
            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Hide();
            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Hide();
            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Hide();
            CustomLabelHelper.Instance.currentFileMapData.Hide();
            treeViewPop.BringToFront();
            treeViewPop.Height = 210;
            treeViewPop.Tree.Height = 180;
            treeViewPop.BackColor = this.assessmentAreaTreeControl.BackColor;
        }

        #endregion
    }
}
