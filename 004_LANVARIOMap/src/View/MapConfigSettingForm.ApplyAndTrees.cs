/*
 * Applies the map settings chosen in this form to the shared ThemeManager and map control, and
 * keeps the layer trees in step. Apply flags a programmatic run and calls the Apply handler, which
 * resets theme flags, then either restores a saved map and stops, or validates the area choice,
 * handles Clear All, caches label texts for the next comparison, invokes OnMapSettingApply and
 * redoes pie, clip and grid atlas state. Tree handlers build a backslash path from a node's
 * DemogVars tag to load its children. Clicking "Current File" rebuilds cloned current-file nodes
 * under the last root of the tree that MapState.CurrentType selects.
 */
using System;
using System.Windows.Forms;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using MapInfo.Data;


namespace LANVARIO.Map.View
{
    /// <summary>
    /// MapConfigSettingForm is the child windows maintaines the three tab methods opened to get setting 
    /// defined by user for map config settings
    /// </summary>
    public partial class MapConfigSettingForm : BaseForm
    {
        /// <summary>
        ///  This method set the tooltip retrieved from the dotdensity, thematic shading etc
        /// </summary>
        public void SetToolTip()
        {
            // Each tooltip mirrors its label's text at the moment of the call, so this has to be
            // called again after a label changes for the hover text to stay current.
            toolTipMapConfigSetting.SetToolTip(lblSelectALayerThematicShading, lblSelectALayerThematicShading.Text);
            // The pie chart label gets a tooltip only while it reads exactly "Current: No layer
            // selected", and that text first goes through SplitToolTipForAssessment; for any other
            // text its tooltip is left as it was.
            if (this.lblSelectALayerPieChart.Text == "Current: No layer selected")
            {
                toolTipMapConfigSetting.SetToolTip(this.lblSelectALayerPieChart, SplitToolTipForAssessment(this.lblSelectALayerPieChart.Text));
            }
            toolTipMapConfigSetting.SetToolTip(lblSelectALayerDotDensity, lblSelectALayerDotDensity.Text);
            toolTipMapConfigSetting.SetToolTip(lblSelectALayerThematicOverlay, lblSelectALayerThematicOverlay.Text);
        
            toolTipMapConfigSetting.SetToolTip(lblSelectALayerAddDataLabel1, lblSelectALayerAddDataLabel1.Text);

            toolTipMapConfigSetting.SetToolTip(lblSelectALayerAddDataLabel2, lblSelectALayerAddDataLabel2.Text);

            toolTipMapConfigSetting.SetToolTip(lblSelectALayerAddDataLabel3, lblSelectALayerAddDataLabel3.Text);            
        }

        /// <summary>
        /// Clean all the Tree view states used to define the seelcted options
        /// </summary>
        public void CleanAllTreeStates()
        {
            // Clearing SelectedNode on all six trees together with the six cached _treeNode fields
            // makes the next Clear All apply treat shading, dot density and overlay as unchosen,
            // so MapConfigSettingForm_ApplyClicked decides what to remove from their label texts
            // alone.
            selectDataLayerRangeThemeTreeControl.Tree.SelectedNode = null;
            selectDataLayerOverlayTreeControl.Tree.SelectedNode = null;
            TreeControlDotDensity.Tree.SelectedNode = null;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.SelectedNode = null;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.SelectedNode = null;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.SelectedNode = null;
            _treeNodeThematicShading = null;
            _treeNodeThematicOverlay = null;
            _treeNodeDotDensity = null;
            _treeNodeSelectDataLabel1 = null;
            _treeNodeSelectDataLabel2 = null;
            _treeNodeSelectDataLabel3 = null;
          
        }

        /// <summary>
        /// Collapse all the tree view to collapse mode
        /// </summary>
        public void collapseAllTrees()
        {
            // Only collapses the six trees; unlike CleanAllTreeStates, selections and cached nodes
            // are kept.
            selectDataLayerRangeThemeTreeControl.Tree.CollapseAll();
            selectDataLayerOverlayTreeControl.Tree.CollapseAll();
            TreeControlDotDensity.Tree.CollapseAll();

            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.CollapseAll();
            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.CollapseAll();
            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.CollapseAll();

        }
        /// <summary>
        /// To apply the mapconfigsetting
        /// </summary>
        public void Apply()
        {
            // -1 marks a programmatic apply; the handler turns it into 1 before doing anything
            // else.
            LANVARIO.Map.Manager.ThemeManager.Instance.IsNewAssessmentmap = -1;
            // Passing null EventArgs makes the handler keep
            // ThemeManager._PieFrameThemeCurrentSettings, which it resets only when e is non-null,
            // as for a real click.
            this.MapConfigSettingForm_ApplyClicked(this, null);
            // Runs after the handler, which may have re-shown the grid atlas split container for a
            // licensed user; here the premium module is removed again and not re-shown.
            if(LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.GridAtlas.Visible)
            {
                LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.RemovePreminumMappingModule();
            }
        }

        /// <summary>
        /// This event is used to apply the mapconfigsettings
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void MapConfigSettingForm_ApplyClicked(object sender, EventArgs e)
        {

            if (LANVARIO.Map.Manager.ThemeManager.Instance.IsNewAssessmentmap == -1)
            {
                LANVARIO.Map.Manager.ThemeManager.Instance.IsNewAssessmentmap = 1;
            }
            // The tract checkbox state is saved and the box unchecked for the whole apply. It is
            // checked again only at the end under extra conditions, and the early returns below
            // skip that step, leaving it unchecked.
            bool isTractCheckboxChecked = LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.AssessmentAreaMap.CheckBoxTract.Checked;
            if (isTractCheckboxChecked)
            {
                LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.AssessmentAreaMap.CheckBoxTract.Checked = false;
            }
            // All four on-map flags start false on every apply, including the saved-map restore
            // and the validation returns below, which leave them false.
            LANVARIO.Map.Manager.ThemeManager.Instance.IsRangeThemeOnMap = false;
            LANVARIO.Map.Manager.ThemeManager.Instance.IsOverlayThemeOnMap = false;
            LANVARIO.Map.Manager.ThemeManager.Instance.IsDotDensityThemeOnMap = false;
            LANVARIO.Map.Manager.ThemeManager.Instance.IsPieChartThemeOnMap = false;

            // start to restore last saved settings from DB
            if (tabControlMapSettings.SelectedTab == tabControlMapSettings.TabPages["tabPageMapSaved"])
            {
                // ApplyPrefrence is Restore only while LoadSavedMap runs and goes back to
                // MapSettings afterwards whether or not loading succeeded; the form is hidden only
                // on success.
                LANVARIO.Map.Manager.ThemeManager.Instance.ApplyPrefrence = ApplyPrefrence.Restore;
                LANVARIO.Map.Manager.ThemeManager.Instance.RestoreSaveMap = true;

                if (LoadSavedMap())
                {
                    // hide the form once all things are in order
                    Hide();
                }
                LANVARIO.Map.Manager.ThemeManager.Instance.ApplyPrefrence = ApplyPrefrence.MapSettings;
                LANVARIO.Map.Manager.ThemeManager.Instance.IsLastMapRestore = true;
                
              
                // Returning here means a saved-map restore skips every step below: validation,
                // Clear All handling, label caching, OnMapSettingApply and the tract checkbox
                // restore.
                return;
            }

            // Any other tab clears RestoreSaveMap so the normal settings path runs.
            LANVARIO.Map.Manager.ThemeManager.Instance.RestoreSaveMap = false;

            //If Overlay Themeing is Applied Small Clear Button then below refeshing
            if (_smallClearButton.Count > 0)
            {
                // _smallClearButton maps a theme to a pending small Clear request; a true entry is
                // acted on once and then removed, so the next Apply does not clean that theme
                // again. The Count check only skips the lookup on an empty dictionary.
                if (_smallClearButton.ContainsKey(SmallClear.OverLay))
                {
                    if (_smallClearButton[SmallClear.OverLay] == true)
                    {
                        CleanThematicOverlay();
                        _smallClearButton.Remove(SmallClear.OverLay);
                    }
                }
            }
            if (_smallClearButton.Count > 0)
            {
                // Same one-shot handling for the dot density small Clear.
                if (_smallClearButton.ContainsKey(SmallClear.DotDensity))
                {
                    if (_smallClearButton[SmallClear.DotDensity] == true)
                    {
                        CleanDotDensityThematic();
                        _smallClearButton.Remove(SmallClear.DotDensity);
                    }
                }
            }
            // A dot density layer on the active filter with an empty aggregate expression is taken
            // off the map instead of applied: VarName "Current File: Active Filter" with
            // AggregateExpr "" removes the theme, while the same name with a non-empty expression
            // keeps it.
            if (ThemeManager.Instance.DotDensitySelectedLayer != null)
            {
                if (ThemeManager.Instance.DotDensitySelectedLayer.VarName == "Current File: Active Filter" &&
                    ThemeManager.Instance.DotDensitySelectedLayer.AggregateExpr.Equals(string.Empty))
                {
                    ThemeManager.Instance.RemoveDotDensityTheme(false);
                }
            }
            // When the dot density label still names the active filter, ApplyDotDensity is forced
            // true for this pass.
            if (lblSelectALayerDotDensity.Text.Contains("Current File: Active Filter"))
            {
                if (ThemeManager.Instance.ApplyDotDensity == false)
                {
                    ThemeManager.Instance.ApplyDotDensity = true;
                }
            }

            // A selected area radio button without a saved area stops the apply with a message.
            // The flag resets and small-clear cleanups above have already run, and because
            // _clearAll is reset only further down, a pending Clear All runs again on the next
            // try.
            if (radioBtnUserDefineAssessment.Checked && _mapConfigManager.LastSelectedAssessmentArea.Count == 0)
            {
                MessageBox.Show("Please select an User Defined Assessment area and click apply",
                                "Information", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            // Same check for a custom area with an empty LastSelectedCustomArea.
            if (radioBtnCustomArea.Checked && _mapConfigManager.LastSelectedCustomArea.Count == 0)
            {
                MessageBox.Show("Please select a Custom Area and click apply",
                                "Information", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }

            // This branch runs only on the first apply after Clear All, since _clearAll is reset
            // to false further down. Inside it, a theme is removed from the map only when both its
            // layer label and its display-setting label still show their default text.
            if (_clearAll)
            {
                if (radioBtnCensusTract.Checked)
                {
                    radioBtnCensusTract.Checked = true;
                }

                if (radioBtnUserDefineAssessment.Checked)
                {
                    radioBtnUserDefineAssessment.Checked = true;
                }

                // With no custom area text the custom area is cleaned; data labels are removed
                // from the map on every Clear All apply.
                if (String.IsNullOrEmpty(lblCustomArea.Text))
                    CleanCustomArea();

                CleanLabelsFromMap();

                // The pie test does not depend on a cached tree node, unlike the three theme tests
                // below.
                if (lblSelectALayerPieChart.Text == "Current: No layer selected" && lblChangeDispSettingPieChart.Text == "Current: default")
                    CleanPieThematicfromMap();
                else if (_lblSelectALayerPieChartText == lblSelectALayerPieChart.Text && lblChangeDispSettingPieChart.Text == "Current: Custom")
                {
                    lblChangeDispSettingPieChart.Text = "Current: Custom";
                }
                // A null cached node means no shading layer was picked in the tree since the last
                // clean. Then a shading label still on the default ranged filter, with the default
                // display, removes the range theme and also clears the assessment filter.
                if (_treeNodeThematicShading == null)
                {
                    if (lblSelectALayerThematicShading.Text == "Current: " + ConstantHelper.DEFAULTRANGEDTHEMEFILTER && lblChangeDispSettingThematicShading.Text == "Current: default")
                    {
                        CleanRangeThematicfromMap();
                        _mapConfigManager.ClearAssessmentFilter();
                    }
                    else if (_lblSelectALayerPieChartText == lblSelectALayerPieChart.Text && lblChangeDispSettingThematicShading.Text == "Current: Custom")
                    {
                        lblChangeDispSettingThematicShading.Text = "Current: Custom";
                    }
                }
                // Dot density is removed only when no layer is selected and its display is still
                // default.
                if (_treeNodeDotDensity == null)
                {
                    if (lblSelectALayerDotDensity.Text == "Current: No layer selected" && lblChangeDispSettingDotDensity.Text == "Current: default")
                        CleanDotDensityThematicfromMap();
                    else if (_lblSelectALayerPieChartText == lblSelectALayerPieChart.Text && lblChangeDispSettingDotDensity.Text == "Current: Custom")
                    {
                        lblChangeDispSettingDotDensity.Text = "Current: Custom";
                    }
                }
                // Overlay follows the same rule: removed only with no layer selected and the
                // default display.
                if (_treeNodeThematicOverlay == null)
                {
                    if (lblSelectALayerThematicOverlay.Text == "Current: No layer selected" && lblChangeDispSettingThematicOverlay.Text == "Current: default")
                        CleanThematicOverlayfromMap();
                    else if (_lblSelectALayerPieChartText == lblSelectALayerPieChart.Text && lblChangeDispSettingThematicOverlay.Text == "Current: Custom")
                    {
                        lblChangeDispSettingThematicOverlay.Text = "Current: Custom";
                    }
                }
            }

            // Each cached _lbl...Text field holds the label text from the last apply that reached
            // this point, so a differing value means the data label layer changed; the new text is
            // then handed to _mapConfigManager for custom labels.
            if (_lblSelectALayerAddDataLabel1Text != lblSelectALayerAddDataLabel1.Text)
            {
                _lblSelectALayerAddDataLabel1Text = lblSelectALayerAddDataLabel1.Text;
                _mapConfigManager.LblSelectALayerLabel1TextForCustomLabel = _lblSelectALayerAddDataLabel1Text;
            }

            if (_lblSelectALayerAddDataLabel2Text != lblSelectALayerAddDataLabel2.Text)
            {
                _lblSelectALayerAddDataLabel2Text = lblSelectALayerAddDataLabel2.Text;
                _mapConfigManager.LblSelectALayerLabel2TextForCustomLabel = _lblSelectALayerAddDataLabel2Text;
            }

            if (_lblSelectALayerAddDataLabel3Text != lblSelectALayerAddDataLabel3.Text)
            {
                _lblSelectALayerAddDataLabel3Text = lblSelectALayerAddDataLabel3.Text;
                _mapConfigManager.LblSelectALayerLabel3TextForCustomLabel = _lblSelectALayerAddDataLabel3Text;
            }

            // Only the first data label's display-setting text is cached, and it is copied on
            // every apply, not just on change.
            _lblChangeDispSettingAddDataLabel1Text = lblChangeDispSettingAddDataLabel1.Text;

            // For pie, shading, dot density and overlay, the display-setting text is cached only
            // when the layer text changed, so a display change with the same layer is not recorded
            // here.
            if (_lblSelectALayerPieChartText != lblSelectALayerPieChart.Text)
            {
                _lblSelectALayerPieChartText = lblSelectALayerPieChart.Text;
                _lblChangeDispSettingPieChartText = lblChangeDispSettingPieChart.Text;
            }
            if (_lblSelectALayerThematicShadingText != lblSelectALayerThematicShading.Text)
            {
                _lblSelectALayerThematicShadingText = lblSelectALayerThematicShading.Text;
                _lblChangeDispSettingThematicShadingText = lblChangeDispSettingThematicShading.Text;
            }
            // With the shading label on the default ranged filter and no thematic shading chosen
            // yet, a DemogVars is built from the default filter name, aggregate expression and
            // table, and ApplyTheme is set true alongside it.
            if ((lblSelectALayerThematicShading.Text == "Current: " + ConstantHelper.DEFAULTRANGEDTHEMEFILTER) && (null == _mapConfigManager.LastSelectedThematicShading))
            {
                _mapConfigManager.LastSelectedThematicShading = new DemogVars();
                _mapConfigManager.LastSelectedThematicShading.VarName = ConstantHelper.DEFAULTRANGEDTHEMEFILTER;
                _mapConfigManager.LastSelectedThematicShading.AggregateExpr = ConstantHelper.DEFAULTRANGEAGGEXPR;

                _mapConfigManager.LastSelectedThematicShading.Tables = ConstantHelper.DEFAULRANGETABLE;
                ThemeManager.Instance.ApplyTheme = true;
            }
            if (_lblSelectALayerDotDensityText != lblSelectALayerDotDensity.Text)
            {
                _lblSelectALayerDotDensityText = lblSelectALayerDotDensity.Text;
                _lblChangeDispSettingDotDensityText = lblChangeDispSettingDotDensity.Text;
            }

            if (_lblSelectALayerThematicOverlayText != lblSelectALayerThematicOverlay.Text)
            {
                _lblSelectALayerThematicOverlayText = lblSelectALayerThematicOverlay.Text;
                _lblChangeDispSettingThematicOverlayText = lblChangeDispSettingThematicOverlay.Text;
            }

            if (_lblCustomAreaText != lblCustomArea.Text)
            {
                _lblCustomAreaText = lblCustomArea.Text;
            }

            // The dot density selection is replaced by the one from the small apply. _clearAll is
            // then reset, so the Clear All branch does not run again until it is set anew.
            ThemeManager.Instance.DotDensitySelectedLayer = ThemeManager.Instance.DotDensitySmallApplySelectedLayer;
            _clearAll = false;
            
            // Control.Invoke runs OnMapSettingApply on the form's UI thread and waits for it to
            // return, so the pie, clip and grid atlas steps below run after it.
            ApplyMapconfigSettings ApplyMapSettingMethodDelegate = new ApplyMapconfigSettings(OnMapSettingApply);
            this.Invoke(ApplyMapSettingMethodDelegate, new object[] {sender});
            

            // The pie step runs only while IsFirstPieTheme is set. A real click (non-null e) drops
            // the current pie frame settings; a call from Apply keeps them.
            if (ThemeManager.Instance.IsFirstPieTheme)
            { if (e != null) { ThemeManager.Instance._PieFrameThemeCurrentSettings = null; }
                if (ThemeManager.Instance.ApplyPieTheme && ThemeManager.Instance.PieColumnsInformation.Count > 0)
                {
                    // temp becomes true as soon as any pie column uses the active filter with an
                    // empty aggregate expression. For example, a column with VarName "Current
                    // File: Active Filter" and AggregateExpr "" ends the scan and skips applying
                    // the pie theme.
                    bool temp = false;
                    if (ThemeManager.Instance.PieColumnsInformation.Count>0)
                    {
                        foreach (var item in ThemeManager.Instance.PieColumnsInformation.Keys)
                        {
                            if (ThemeManager.Instance.PieColumnsInformation[item].VarName == "Current File: Active Filter"
                                && ThemeManager.Instance.PieColumnsInformation[item].AggregateExpr.Equals(string.Empty))
                            {
                                temp = true;
                                break;
                            }
                        }
                    }

                    // With no such column the pie is applied. If the modify dialog was open last
                    // time, the pie is hidden and the dialog shown again. Otherwise the
                    // first-theme and dialog flags are cleared, and IsModifyPieApply becomes
                    // ModifyPieDialog only when ShowModifyPieThemeDlg returns true.
                    // ApplyModifyPieTheme runs in both cases.
                    if(!temp)
                    {
                        if (ThemeManager.Instance.IsLastPieThemeDlgOpen)
                        {
                            ShowPieChart(false);
                            ThemeManager.Instance.ShowModifyPieThemeDlg(false);
                        }
                        else
                        {
                            ThemeManager.Instance.IsFirstPieTheme = false;
                            ThemeManager.Instance.IsLastPieThemeDlgOpen = false;
                            if (ThemeManager.Instance.ShowModifyPieThemeDlg(false))
                            {
                                ThemeManager.Instance.IsModifyPieApply = PieApplyPrefrence.ModifyPieDialog;
                            }
                        }
                        ThemeManager.Instance.ApplyModifyPieTheme();
                    }
                    else
                    {
                        // With an active-filter column the pie theme is not applied, and the
                        // temporary pie table is closed when the catalog returns it.
                        Table pieTableName = MapInfo.Engine.Session.Current.Catalog.GetTable("LANVARIOTempPieLayer");
                        if (pieTableName != null)
                        {
                            pieTableName.Close();
                        }
                    }
                }
                else
                {
                    // Pie theming turned off, or no pie columns, removes the pie chart.
                    ThemeManager.Instance.ReomvePieChart();
                }
            }
            // SetClipRegion is called again after the apply whenever display-selected-area-only is
            // checked.
            if (ThemeManager.Instance.MapControl.isDisplaySelectedAreaOnlyChecked)
            {
                ThemeManager.Instance.MapControl.SetClipRegion();
            }
            // While the grid atlas is visible, the premium module is removed and then rebuilt as
            // the grid atlas split container, with the grid atlas tool reset, only for a user
            // holding the premium map license.
            if (ThemeManager.Instance.MapControl.GridAtlas.Visible)
            {
                LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.RemovePreminumMappingModule();
                if(LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.CurrentUser.IsPremimumMapLicensned)
                {                   
                    LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.MapToolControl.SetGridAtlasTool(false);
                    LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.ShowSplitContainerPMM(PremiumMapType.GridAtlas);
                }
               
            }
            // The tract checkbox is turned back on only if it was on at the start, the form
            // state's data file display is the user-defined assessment radio button, and
            // ApplyTheme is set; otherwise it stays unchecked.
            if (isTractCheckboxChecked)
            {
                if (CustomLabelHelper.Instance.StateOfForm.DataFileDisplay == "radioBtnUserDefineAssessment"
                    && LANVARIO.Map.Manager.ThemeManager.Instance.ApplyTheme)
                {
                    LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.AssessmentAreaMap.CheckBoxTract.Checked = isTractCheckboxChecked;
                }
            }
        }


        /// <summary>
        ///this event is used to load the datalabels of map
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void TreeControl_NodeChecked(object sender, TreeViewCancelEventArgs e)
        {
            // The tag is cast with as, so the node is expected to carry a DemogVars. A root-level
            // variable (ParentID "") gives just its VarName as the path; otherwise ParentID and
            // VarName are joined by a backslash, so ParentID "A" with VarName "B" gives "A\B".
            DemogVars tag = e.Node.Tag as DemogVars;
            string strTreeNodePath;
            if (tag.ParentID == "")
                strTreeNodePath = tag.VarName;
            else
                strTreeNodePath = tag.ParentID + "\\" + tag.VarName;

            // The node is passed as a TriStateTreeNode, or as null if it is a plain TreeNode.
            CustomLabelHelper.Instance.LoadMapDataChildsTreeView(e.Node as TriStateTreeNode, strTreeNodePath);
        }
        /// <summary>
        /// This method loads the map data childs treeview for nodes
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void TreeControl_NodeClicked(object sender, TreeViewCancelEventArgs e)
        {
            // Builds the same path as TreeControl_NodeChecked and loads the node's children the
            // same way.
            DemogVars tag = e.Node.Tag as DemogVars;
            string strTreeNodePath;
            if (tag.ParentID == "")
                strTreeNodePath = tag.VarName;
            else
                strTreeNodePath = tag.ParentID + "\\" + tag.VarName;

            CustomLabelHelper.Instance.LoadMapDataChildsTreeView(e.Node as TriStateTreeNode, strTreeNodePath);

            // Clicking the node whose text is exactly "Current File" rebuilds the current-file
            // nodes, first in the tree chosen by MapState.CurrentType and then in the data label
            // layers.
            if (e.Node.Text == "Current File")
            {
                CurrentFileAddNewNode();
                CurrentFileAddNewNodeInDataLabelLayers();
            }
        }

        /// <summary>
        /// Removes the current file nodes from the last root node of the given tree popup
        /// </summary>
        /// <param name="trViewPopup"></param>
        private void RemoveCurrentFileNodes(TreeViewPopup trViewPopup)
        {
            // NodeClicked is detached while nodes are removed and reattached in finally, so
            // TreeControl_NodeClicked, which reaches this method through CurrentFileAddNewNode, is
            // not attached during the edit, and it is restored even if removal throws.
            trViewPopup.NodeClicked -= TreeControl_NodeClicked;
            try
            {
                // Only the children of the last root node are examined; nCount is 0 when that slot
                // is null.
                int nCount = trViewPopup.Tree.Nodes[trViewPopup.Tree.Nodes.Count - 1] == null
                                 ? 0
                                 : trViewPopup.Tree.Nodes[trViewPopup.Tree.Nodes.Count - 1].Nodes.Count;
                // The loop starts at index 4, so the first four children are kept. A later child
                // whose DemogVars ParentID is non-null is removed, and i and nCount are both
                // decremented so the child that shifts into index i is checked next: with 7
                // children, removing index 4 leaves 6 and the loop tests the new index 4.
                for (int i = 4; i < nCount; i++)
                {
                    if ((trViewPopup.Tree.Nodes[trViewPopup.Tree.Nodes.Count - 1].Nodes[i].Tag as DemogVars).ParentID != null)
                    {
                        trViewPopup.Tree.Nodes[trViewPopup.Tree.Nodes.Count - 1].Nodes[i].Remove();
                        nCount--;
                        i--;
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions go to the Enterprise Library policy named "ExceptionPolicy" and are
                // not rethrown here, so the caller continues with whatever nodes were already
                // removed.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                trViewPopup.NodeClicked += TreeControl_NodeClicked;
            }
        }
        /// <summary>
        /// Method to add new node in current file for map load.
        /// </summary>
        public void CurrentFileAddNewNode()
        {
            try
            {
                // The shared list is sorted by node text with string.CompareTo, which is
                // culture-sensitive, and the clones below are added in that order.
                if (MapState.treeNodeListForCurrentFileDataSet.Count > 0)
                {
                    MapState.treeNodeListForCurrentFileDataSet.Sort(
                        delegate(TriStateTreeNode treeNode1, TriStateTreeNode treeNode2)
                            {
                                return (treeNode1.Text.CompareTo(treeNode2.Text));
                            });
                }
                TreeNode selectedNode = null;
                // MapState.CurrentType holds a link label name; only these three values rebuild a
                // tree, and any other value leaves all trees unchanged.
                switch (MapState.CurrentType)
                {
                    case "linkLblSelectALayerDotDensity":
                        // An empty tree returns at once, so no current-file nodes are added to it.
                        if (TreeControlDotDensity.Tree.Nodes.Count <= 0)
                            return;
                        // The selection is captured before RemoveCurrentFileNodes, which can
                        // remove that node, so a matching clone can be reselected afterwards.
                        selectedNode = TreeControlDotDensity.Tree.SelectedNode;
                       
                        // A trailing untagged "Dummy Node" already in the list makes this call
                        // remove it and return without rebuilding. Otherwise one is appended here,
                        // skipped when cloning and removed again after the loop, so a completed
                        // call leaves the list unchanged apart from sorting.
                        if (MapState.treeNodeListForCurrentFileDataSet.Count > 0)
                        {
                            if (MapState.treeNodeListForCurrentFileDataSet[MapState.treeNodeListForCurrentFileDataSet.Count - 1].Text == "Dummy Node" &&
                                      MapState.treeNodeListForCurrentFileDataSet[MapState.treeNodeListForCurrentFileDataSet.Count - 1].Tag == null)
                            {
                                MapState.treeNodeListForCurrentFileDataSet.RemoveAt(MapState.treeNodeListForCurrentFileDataSet.Count - 1);
                                return;
                            }
                            else
                            {
                                TriStateTreeNode tn = new TriStateTreeNode("Dummy Node");
                                MapState.treeNodeListForCurrentFileDataSet.Add(tn);
                            }
                        }

                        RemoveCurrentFileNodes(TreeControlDotDensity);
                        if (MapState.treeNodeListForCurrentFileDataSet.Count > 0)
                        {
                            foreach (TriStateTreeNode treeNode in MapState.treeNodeListForCurrentFileDataSet)
                            {
                                if (treeNode.Text != "Dummy Node" && treeNode.Tag != null)
                                {
                                    // Clones are added instead of the list nodes because a
                                    // TreeNode can sit in only one tree, and the same list feeds
                                    // several trees. Each clone hides its checkbox and gets the
                                    // current-file context menu.
                                    TriStateTreeNode cloneNode = (TriStateTreeNode)treeNode.Clone();
                                    cloneNode.CheckboxVisible = false;
                                    cloneNode.ContextMenuStrip = MenuStripCurrentFile;
                                    
                                    if (TreeControlDotDensity.Tree.Nodes.Count > 0)
                                    {
                                        if (TreeControlDotDensity.Tree.Nodes[TreeControlDotDensity.Tree.Nodes.Count - 1] != null)
                                            TreeControlDotDensity.Tree.Nodes[TreeControlDotDensity.Tree.Nodes.Count - 1].Nodes.Add(cloneNode);

                                        // If the captured selection is not "Add New" and shares
                                        // its DemogVars ParentID with this list node, the clone
                                        // just added as the last child of the last root is
                                        // selected; when several match, the last one added stays
                                        // selected.
                                        if (selectedNode != null)
                                        {
                                            if (selectedNode.Text != "Add New" &&
                                           ((DemogVars)treeNode.Tag).ParentID == ((DemogVars)selectedNode.Tag).ParentID)
                                            {
                                                int nCount = -1;
                                                nCount = TreeControlDotDensity.Tree.Nodes[TreeControlDotDensity.Tree.Nodes.Count - 1].Nodes.Count - 1;

                                                TreeControlDotDensity.Tree.SelectedNode =
                                                    (TreeControlDotDensity.Tree.Nodes[TreeControlDotDensity.Tree.Nodes.Count - 1].Nodes[nCount]);

                                            }
                                        }
                                    }
                                }
                            }

                            if (MapState.treeNodeListForCurrentFileDataSet[MapState.treeNodeListForCurrentFileDataSet.Count - 1].Text == "Dummy Node" &&
                                     MapState.treeNodeListForCurrentFileDataSet[MapState.treeNodeListForCurrentFileDataSet.Count - 1].Tag == null)
                            {
                                MapState.treeNodeListForCurrentFileDataSet.RemoveAt(MapState.treeNodeListForCurrentFileDataSet.Count - 1);
                            }
                        }
                        break;
                    // Thematic shading repeats the rebuild and reselection without the dummy-node
                    // marker.
                    case "linkLblSelectALayerThematicShading":
                        if (selectDataLayerRangeThemeTreeControl.Tree.Nodes.Count <= 0)
                            return;
                        selectedNode = selectDataLayerRangeThemeTreeControl.Tree.SelectedNode;
                        RemoveCurrentFileNodes(selectDataLayerRangeThemeTreeControl);
                        if (MapState.treeNodeListForCurrentFileDataSet.Count > 0)
                        {
                            foreach (TriStateTreeNode treeNode in MapState.treeNodeListForCurrentFileDataSet)
                            {
                                TriStateTreeNode cloneNode = (TriStateTreeNode)treeNode.Clone();
                                cloneNode.CheckboxVisible = false;
                                cloneNode.ContextMenuStrip = MenuStripCurrentFile;
                                if (selectDataLayerRangeThemeTreeControl.Tree.Nodes.Count > 0)
                                {
                                    if (selectDataLayerRangeThemeTreeControl.Tree.Nodes[selectDataLayerRangeThemeTreeControl.Tree.Nodes.Count - 1] != null)
                                        selectDataLayerRangeThemeTreeControl.Tree.Nodes[selectDataLayerRangeThemeTreeControl.Tree.Nodes.Count - 1].Nodes.Add(cloneNode);

                                    if (selectedNode != null)
                                    {
                                        if (selectedNode.Text != "Add New" &&
                                        ((DemogVars)treeNode.Tag).ParentID == ((DemogVars)selectedNode.Tag).ParentID)
                                        {
                                            int nCount = -1;
                                            nCount =
                                                selectDataLayerRangeThemeTreeControl.Tree.Nodes[selectDataLayerRangeThemeTreeControl.Tree.Nodes.Count - 1].Nodes.Count - 1;

                                            selectDataLayerRangeThemeTreeControl.Tree.SelectedNode =
                                                (selectDataLayerRangeThemeTreeControl.Tree.Nodes[selectDataLayerRangeThemeTreeControl.Tree.Nodes.Count - 1].
                                                                                      Nodes[nCount]);
                                        }
                                    }
                                }
                            }
                        }
                        break;
                    // Overlay repeats the shading rebuild for the overlay tree.
                    case "linkLblSelectALayerThematicOverlay":
                        if (selectDataLayerOverlayTreeControl.Tree.Nodes.Count <= 0)
                            return;
                        selectedNode = selectDataLayerOverlayTreeControl.Tree.SelectedNode;
                        RemoveCurrentFileNodes(selectDataLayerOverlayTreeControl);
                        if (MapState.treeNodeListForCurrentFileDataSet.Count > 0)
                        {
                            foreach (TriStateTreeNode treeNode in MapState.treeNodeListForCurrentFileDataSet)
                            {
                                TriStateTreeNode cloneNode = (TriStateTreeNode)treeNode.Clone();
                                cloneNode.CheckboxVisible = false;
                                cloneNode.ContextMenuStrip = MenuStripCurrentFile;
                                if (selectDataLayerOverlayTreeControl.Tree.Nodes.Count > 0)
                                {
                                    if (selectDataLayerOverlayTreeControl.Tree.Nodes[selectDataLayerOverlayTreeControl.Tree.Nodes.Count - 1] != null)
                                        selectDataLayerOverlayTreeControl.Tree.Nodes[selectDataLayerOverlayTreeControl.Tree.Nodes.Count - 1].Nodes.Add(cloneNode);

                                    if (selectedNode != null)
                                    {
                                        if (selectedNode.Text != "Add New" &&
                                        ((DemogVars)treeNode.Tag).ParentID == ((DemogVars)selectedNode.Tag).ParentID)
                                        {
                                            int nCount = -1;
                                            nCount =
                                                selectDataLayerOverlayTreeControl.Tree.Nodes[selectDataLayerOverlayTreeControl.Tree.Nodes.Count - 1].Nodes.Count - 1;

                                            selectDataLayerOverlayTreeControl.Tree.SelectedNode =
                                                (selectDataLayerOverlayTreeControl.Tree.Nodes[selectDataLayerOverlayTreeControl.Tree.Nodes.Count - 1].
                                                                                      Nodes[nCount]);
                                        }
                                    }
                                }
                            }
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                // As in RemoveCurrentFileNodes, exceptions go to the "ExceptionPolicy" policy, and
                // the tree may be left partly rebuilt.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
    }
}
