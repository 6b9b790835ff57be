/*
 * Handles the Apply button of a tri-state tree that picks a data layer for one map feature:
 * thematic shading, thematic overlay, dot density, pie chart or one of three data labels. The
 * handler reads _currentOpenMapDataWindow, the name of the link label that opened the tree, to
 * choose a per-feature method. It then hides the tree's parent container. When the tree is rooted
 * at "Loan Information", each method wraps the selected loan variables in a single filter and
 * raises the current-file map-data event. Otherwise it takes the DemogVars stored in the selected
 * node's Tag and checks it. It then writes the selection into shared state: the map config
 * manager, the ThemeManager singleton, CurrentDemogVars, CurrentOverlayDemogVars or
 * CustomLabelHelper. It also updates the feature's "Current:" label and tooltip. Each per-feature
 * method catches every exception and passes it to the Enterprise Library policy named
 * "ExceptionPolicy".
 */
namespace LANVARIO.Map.View
{
    using MapInfo.Data;
    using MapInfo.Mapping.Thematics;
    using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
    using LANVARIO.Map.Controls;
    using LANVARIO.Map.Entities;
    using LANVARIO.Map.Events;
    using LANVARIO.Map.Manager;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Windows.Forms;
    /// <summary>
    /// Map Config Setting Form
    /// </summary>
    public partial class MapConfigSettingForm : BaseForm
    {
        /// <summary>
        /// Tree Control_ Apply Button Clicked
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">Apply Event Arg type e parameter</param>
        private void TreeControl_ApplyButtonClicked(object sender, ApplyEventArgs e)
        {
            // The cast yields null when nothing is selected or the node is not a TriStateTreeNode,
            // so both checks below guard on it.
            TriStateTreeNode selectedNode = e.Tree.SelectedNode as TriStateTreeNode;
            // Stays empty unless a non-root "Current File: Active Filter" node is selected. The
            // per-feature methods use an empty value to tell the user the current file has no
            // filter.
            string systemFilter = string.Empty;
            if (selectedNode != null && selectedNode.Parent != null)
            {
                if (selectedNode.Text == "Current File: Active Filter")
                {
                    // Reads the active system filter from the map control. The per-feature methods
                    // copy it into the node's DemogVars.AggregateExpr.
                    systemFilter = ThemeManager.Instance.MapControl.GetSystemFilter();
                }
            }

            // Dispatches on the link label recorded when the tree was opened. A value matching no
            // case runs no handler, but the tree is still hidden below.
            switch (this._currentOpenMapDataWindow)
            {
                case "linkLblSelectALayerThematicShading":
                    this.ApplyThematicShadingDataLayer(systemFilter, sender, e);
                    break;
                case "linkLblSelectALayerThematicOverlay":
                    this.ApplyThematicOverlayDataLayer(systemFilter, sender, e);
                    break;
                case "linkLblSelectALayerDotDensity":
                    this.ApplyDotDensityDataLayer(systemFilter, sender, e);
                    break;
                case "linkLblSelectALayerPieChart":
                    this.ApplyPieChartDataLayer(systemFilter, sender, e);
                    break;
                case "linkLblSelectALayerAddDataLabel1":
                    this.ApplyDataLabel1DataLayer(systemFilter, sender, e);
                    break;
                case "linkLblSelectALayerAddDataLabel2":
                    this.ApplyDataLabel2DataLayer(systemFilter, sender, e);
                    break;
                case "linkLblSelectALayerAddDataLabel3":
                    this.ApplyDataLabel3DataLayer(systemFilter, sender, e);
                    break;
            }

            // Runs after whichever handler was called, including ones that returned early or
            // showed a message box. Those handlers return only from themselves and catch their own
            // exceptions.
            if (e.Tree != null && e.Tree.Parent != null)
            {
                e.Tree.Parent.Hide();
            }
        }

        /// <summary>
        /// ApplyThematicShadingDataLayer
        /// </summary>
        /// <param name="systemFilter">systemFilter</param>
        /// <param name="sender">sender</param>
        /// <param name="e">Apply Event Arg type e parameter</param>

        private void ApplyThematicShadingDataLayer(string systemFilter, object sender, ApplyEventArgs e)
        {
            try
            {
                // May be null. The loan-information branch does not need it, and the other branch
                // checks it first.
                TriStateTreeNode selectedNode = e.Tree.SelectedNode as TriStateTreeNode;
                // Treats the tree as a loan-variable tree when either the first visible node or
                // the first root node is titled "Loan Information". A scrolled tree is still
                // recognised through Nodes[0].
                if ((e.Tree.TopNode.Text == "Loan Information") || (e.Tree.Nodes[0].Text == "Loan Information"))
                {
                    // The result is used as the WHERE clause of the filter built below. An empty
                    // string means no loan variable produced a condition.
                    string loanVars = this._mapConfigManager.SelectedLoanVars(e.Tree);
                    if (loanVars == string.Empty)
                    {
                        // Replaces an empty selection with the always-true SQL predicate, so the
                        // filter matches every row instead of carrying an empty WHERE clause.
                        loanVars = " 1 = 1 ";
                    }

                    // Builds event args holding a new collection with exactly one filter under the
                    // table alias "lar".
                    ShowCurrentFileFilterDialogEventArgs dta = new ShowCurrentFileFilterDialogEventArgs();
                    WKFS.Wiz.Context.Filter filter = new WKFS.Wiz.Context.Filter();
                    filter.WHEREClause = loanVars;
                    filter.TableAlias = "lar";
                    dta.Filters = new System.Collections.ObjectModel.Collection<WKFS.Wiz.Context.Filter>();
                    dta.Filters.Add(filter);

                    // Raises the current-file map-data event with that filter. This branch changes
                    // no theme state and does not touch the apply flags below.
                    this.OnShowCurrentFileMapData(sender, dta);
                }
                else
                {
                    // With no selection, or with a root node selected, nothing is recorded, and
                    // control falls through to the apply-flag step.
                    if (selectedNode != null && selectedNode.Parent != null)
                    {
                        if (selectedNode.Parent.Text == "Loan Information")
                        {
                            // Leaving here also skips the apply-flag update below, so the
                            // ThemeManager flags keep their previous values.
                            return;
                        }

                        DemogVars demogVar = null;
                        if (selectedNode.Text == "Add New")
                        {
                            System.Windows.Forms.MessageBox.Show("Please select a valid layer.", "Info", MessageBoxButtons.OK);
                        }
                        else
                        {
                            // A Tag that is not a DemogVars gives null, which fails the validity
                            // check further down.
                            demogVar = selectedNode.Tag as DemogVars;
                            if (selectedNode.Text == "Current File: Active Filter" && demogVar != null)
                            {
                                // Writes the system filter into the DemogVars held by the node
                                // itself, so the node keeps this expression for later applies. An
                                // empty filter leaves AggregateExpr empty, which fails the check
                                // and leads to the "no filter" warning.
                                demogVar.AggregateExpr = systemFilter;
                            }
                        }

                        // Records 1 when the node sits directly under "Current File" and 0
                        // otherwise. This happens before validation, so an invalid pick still
                        // updates the flag.
                        if (selectedNode.Parent.Text == "Current File")
                        {
                            this._mapConfigManager.IsCurrentFileThematicShading = 1;
                        }
                        else
                        {
                            this._mapConfigManager.IsCurrentFileThematicShading = 0;
                        }

                        // A usable layer needs a DemogVars with non-empty Tables and
                        // AggregateExpr. Anything else goes to the message branch and leaves the
                        // previous selection in place.
                        if (demogVar != null && !demogVar.Tables.Equals(string.Empty) && !demogVar.AggregateExpr.Equals(string.Empty))
                        {
                            // Publishes the selection to the config manager and to
                            // CurrentDemogVars before the default-range update and the layer
                            // creation below are called.
                            this._mapConfigManager.LastSelectedThematicShading = demogVar;
                            CurrentDemogVars.DemogVars = this._mapConfigManager.LastSelectedThematicShading;
                            DefaultRangeManager.UpdateDefaltRangeThemeSettingForSpecialVars();

                            // Long names are cut for the label. A 45-character name shows as
                            // "Current: " followed by its first 39 characters and "...". A name of
                            // exactly 40 characters is shown whole.
                            if (this._mapConfigManager.LastSelectedThematicShading.VarName.Length > 40)
                            {
                                this.lblSelectALayerThematicShading.Text = string.Format("Current: {0}...", this._mapConfigManager.LastSelectedThematicShading.VarName.Substring(0, 39));
                            }
                            else
                            {
                                this.lblSelectALayerThematicShading.Text = string.Format("Current: {0}", this._mapConfigManager.LastSelectedThematicShading.VarName);
                            }

                            // The tooltip always carries the full, untruncated name.
                            this.toolTipMapConfigSetting.SetToolTip(this.lblSelectALayerThematicShading, this._mapConfigManager.LastSelectedThematicShading.VarName);
                            // Builds the thematic layer only after the selection and the default
                            // range settings have been updated.
                            ThemeManager.Instance.MapControl.TabsManager.CreateThematicLayer();
                            // Remembers the node currently selected in the range-theme tree
                            // control, not the node from e.Tree.
                            this._treeNodeThematicShading = this.selectDataLayerRangeThemeTreeControl.Tree.SelectedNode as TriStateTreeNode;
                        }
                        else
                        {
                            // Separates the case where the user picked the active-filter node but
                            // the current file has no filter from every other invalid pick.
                            if (selectedNode.Text == "Current File: Active Filter" && systemFilter.Equals(string.Empty))
                            {
                                System.Windows.Forms.MessageBox.Show("The Current File does not have a filter. Please select a filter.", "Warning", MessageBoxButtons.OK);
                            }
                            else
                            {
                                System.Windows.Forms.MessageBox.Show("Please select a valid layer.", "Info", MessageBoxButtons.OK);
                            }
                        }
                    }
                    // Decides the apply flag from the label text alone. It also runs after a
                    // failed pick, so an earlier valid selection keeps ApplyTheme true.
                    if (!lblSelectALayerThematicShading.Text.Equals("Current: No layer selected"))
                    {
                        // Any label other than the placeholder enables the theme under the name
                        // "default".
                        ThemeManager.Instance.ApplyThemeName = "default";
                        ThemeManager.Instance.ApplyTheme = true;
                    }
                    else
                    {
                        // The placeholder label turns thematic shading off.
                        ThemeManager.Instance.ApplyThemeName = "No layer selected";
                        ThemeManager.Instance.ApplyTheme = false;
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception goes to the named policy and the method returns normally, so the
                // caller still hides the tree.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// ApplyThematicOverlayDataLayer
        /// </summary>
        /// <param name="systemFilter">systemFilter</param>
        /// <param name="sender">sender</param>
        /// <param name="e">Apply Event Arg type e parameter</param>

        private void ApplyThematicOverlayDataLayer(string systemFilter, object sender, ApplyEventArgs e)
        {
            try
            {

                // May be null. The else-if below handles that by doing nothing.
                TriStateTreeNode selectedNode = e.Tree.SelectedNode as TriStateTreeNode;
                // Same loan-tree test as for thematic shading. Loan trees only raise the
                // current-file map-data event.
                if ((e.Tree.TopNode.Text == "Loan Information") || (e.Tree.Nodes[0].Text == "Loan Information"))
                {
                    string loanVars = this._mapConfigManager.SelectedLoanVars(e.Tree);
                    if (loanVars == string.Empty)
                    {
                        loanVars = " 1 = 1 ";
                    }

                    // Builds the single-filter event args with the always-true fallback applied
                    // above.
                    ShowCurrentFileFilterDialogEventArgs dta = new ShowCurrentFileFilterDialogEventArgs();
                    WKFS.Wiz.Context.Filter filter = new WKFS.Wiz.Context.Filter();
                    filter.WHEREClause = loanVars;
                    filter.TableAlias = "lar";
                    dta.Filters = new System.Collections.ObjectModel.Collection<WKFS.Wiz.Context.Filter>();
                    dta.Filters.Add(filter);

                    this.OnShowCurrentFileMapData(sender, dta);
                }
                else if (selectedNode != null && selectedNode.Parent != null)
                {
                    if (selectedNode.Parent.Text == "Loan Information")
                    {
                        // Loan-information child nodes end the method without recording anything.
                        return;
                    }

                    if (selectedNode.Text == "Add New")
                    {
                        System.Windows.Forms.MessageBox.Show("Please select a valid layer.", "Info", MessageBoxButtons.OK);
                    }
                    else
                    {
                        DemogVars demogVar = null;
                        // A Tag that is not a DemogVars leaves this null.
                        demogVar = selectedNode.Tag as DemogVars;
                        if (selectedNode.Text == "Current File: Active Filter" && demogVar != null)
                        {
                            // Mutates the node's own DemogVars. An empty system filter makes
                            // AggregateExpr empty and triggers the warning below.
                            demogVar.AggregateExpr = systemFilter;
                        }

                        // Set before validation, so an invalid or null selection still replaces
                        // the current overlay DemogVars.
                        CurrentOverlayDemogVars.DemogVars = demogVar;

                        // Records 1 when the node is a direct child of "Current File" and 0
                        // otherwise, regardless of whether the pick is valid.
                        if (selectedNode.Parent.Text == "Current File")
                        {
                            this._mapConfigManager.IsCurrentFileThematicOverlay = 1;
                        }
                        else
                        {
                            this._mapConfigManager.IsCurrentFileThematicOverlay = 0;
                        }

                        // Requires non-empty Tables and AggregateExpr before the overlay layer is
                        // recorded.
                        if (demogVar != null && !demogVar.Tables.Equals(string.Empty) && !demogVar.AggregateExpr.Equals(string.Empty))
                        {
                            // Stores the overlay layer on the ThemeManager before the default
                            // overlay settings are updated. No layer is created here.
                            ThemeManager.Instance.ThematicOverlaySelectedLayer = demogVar;
                            DefaultRangeManager.UpdateDefaltOverlayThemeSettingForSpecialVars();
                            // Long names are truncated. A 50-character name shows its first 39
                            // characters plus "...".
                            if (demogVar.VarName.Length > 40)
                            {
                                this.lblSelectALayerThematicOverlay.Text = string.Format("Current: {0}...", demogVar.VarName.Substring(0, 39));
                            }
                            else
                            {
                                this.lblSelectALayerThematicOverlay.Text = string.Format("Current: {0}", demogVar.VarName);
                            }
                            // The full name goes into the tooltip.
                            this.toolTipMapConfigSetting.SetToolTip(this.lblSelectALayerThematicOverlay, demogVar.VarName);
                            // Remembers the node selected in the overlay tree control.
                            this._treeNodeThematicOverlay = this.selectDataLayerOverlayTreeControl.Tree.SelectedNode as TriStateTreeNode;
                        }
                        else
                        {
                            // Warns specifically when the active-filter node was chosen but the
                            // map has no system filter.
                            if (selectedNode.Text == "Current File: Active Filter" && systemFilter.Equals(string.Empty))
                            {
                                System.Windows.Forms.MessageBox.Show("The Current File does not have a filter. Please select a filter.", "Warning", MessageBoxButtons.OK);
                            }
                            else
                            {
                                System.Windows.Forms.MessageBox.Show("Please select a valid layer.", "Info", MessageBoxButtons.OK);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged through the policy and swallowed.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// ApplyDotDensityDataLayer
        /// </summary>
        /// <param name="systemFilter">systemFilter</param>
        /// <param name="sender">sender</param>
        /// <param name="e">Apply Event Arg type e parameter</param>
        private void ApplyDotDensityDataLayer(string systemFilter, object sender, ApplyEventArgs e)
        {
            try
            {

                // May be null. The nested null check below guards it.
                TriStateTreeNode selectedNode = e.Tree.SelectedNode as TriStateTreeNode;
                // A loan-variable tree only raises the current-file map-data event and leaves the
                // dot-density flags untouched.
                if ((e.Tree.TopNode.Text == "Loan Information") || (e.Tree.Nodes[0].Text == "Loan Information"))
                {
                    string loanVars = this._mapConfigManager.SelectedLoanVars(e.Tree);
                    if (loanVars == string.Empty)
                    {
                        // An empty loan selection becomes the always-true predicate.
                        loanVars = " 1 = 1 ";
                    }

                    ShowCurrentFileFilterDialogEventArgs dta = new ShowCurrentFileFilterDialogEventArgs();
                    WKFS.Wiz.Context.Filter filter = new WKFS.Wiz.Context.Filter();
                    filter.WHEREClause = loanVars;
                    filter.TableAlias = "lar";
                    dta.Filters = new System.Collections.ObjectModel.Collection<WKFS.Wiz.Context.Filter>();
                    dta.Filters.Add(filter);

                    // Passes the single "lar" filter to the event subscribers.
                    this.OnShowCurrentFileMapData(sender, dta);
                }
                else
                {
                    // With no selection or a root node, nothing is recorded, but the apply-flag
                    // step below still runs.
                    if (selectedNode != null && selectedNode.Parent != null)
                    {
                        if (selectedNode.Parent.Text == "Loan Information")
                        {
                            // This early return also skips the apply-flag step.
                            return;
                        }
                        if (selectedNode.Text == "Add New")
                        {
                            System.Windows.Forms.MessageBox.Show("Please select a valid layer.", "Info", MessageBoxButtons.OK);
                        }
                        else
                        {
                            DemogVars demogVar = null;
                            // Takes the layer definition from the node's Tag. A Tag of any other
                            // type gives null.
                            demogVar = selectedNode.Tag as DemogVars;
                            if (selectedNode.Text == "Current File: Active Filter" && demogVar != null)
                            {
                                // Overwrites the node's own expression with the system filter. An
                                // empty filter leads to the warning branch.
                                demogVar.AggregateExpr = systemFilter;
                            }

                            // Records whether the layer comes from the "Current File" group,
                            // before validation.
                            if (selectedNode.Parent.Text == "Current File")
                            {
                                this._mapConfigManager.IsCurrentFileDotDensity = 1;
                            }
                            else
                            {
                                this._mapConfigManager.IsCurrentFileDotDensity = 0;
                            }

                            // Only a DemogVars with both Tables and AggregateExpr set is accepted.
                            if (demogVar != null && !demogVar.Tables.Equals(string.Empty) && !demogVar.AggregateExpr.Equals(string.Empty))
                            {
                                // Records the dot-density layer on the ThemeManager. This path
                                // updates no default range settings.
                                ThemeManager.Instance.DotDensitySmallApplySelectedLayer = demogVar;

                                // A 41-character name is shown as its first 39 characters and
                                // "...". Names up to 40 characters appear whole.
                                if (demogVar.VarName.Length > 40)
                                {
                                    this.lblSelectALayerDotDensity.Text = string.Format("Current: {0}...", demogVar.VarName.Substring(0, 39));
                                }
                                else
                                {
                                    this.lblSelectALayerDotDensity.Text = string.Format("Current: {0}", demogVar.VarName);
                                }

                                // The tooltip shows the complete name.
                                this.toolTipMapConfigSetting.SetToolTip(this.lblSelectALayerDotDensity, demogVar.VarName);
                                // Remembers the node selected in the dot-density tree control.
                                this._treeNodeDotDensity = this.TreeControlDotDensity.Tree.SelectedNode as TriStateTreeNode;
                            }
                            else
                            {
                                // Picks the warning for an empty system filter, or the generic
                                // message for any other invalid selection.
                                if (selectedNode.Text == "Current File: Active Filter" && systemFilter.Equals(string.Empty))
                                {
                                    System.Windows.Forms.MessageBox.Show("The Current File does not have a filter. Please select a filter.", "Warning", MessageBoxButtons.OK);
                                }
                                else
                                {
                                    System.Windows.Forms.MessageBox.Show("Please select a valid layer.", "Info", MessageBoxButtons.OK);
                                }
                            }
                        }
                    }
                    // The label text decides whether dot density is applied. A failed pick leaves
                    // the earlier label, so an earlier valid choice stays applied.
                    if (!lblSelectALayerDotDensity.Text.Equals("Current: No layer selected"))
                    {
                        // Enables dot density under the name "default".
                        ThemeManager.Instance.ApplyDotDensityName = "default";
                        ThemeManager.Instance.ApplyDotDensity = true;
                    }
                    else
                    {
                        // The placeholder label disables dot density.
                        ThemeManager.Instance.ApplyDotDensityName = "No layer selected";
                        ThemeManager.Instance.ApplyDotDensity = false;
                    }
                }
            }
            catch (Exception ex)
            {
                // Routes the exception to the policy and returns to the dispatcher.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// ApplyPieChartDataLayer
        /// </summary>
        /// <param name="systemFilter">systemFilter</param>
        /// <param name="sender">sender</param>
        /// <param name="e">Apply Event Arg type e parameter</param>
        private void ApplyPieChartDataLayer(string systemFilter, object sender, ApplyEventArgs e)
        {
            try
            {
                // Read but not needed. Only the loan-variable branch below acts.
                TriStateTreeNode selectedNode = e.Tree.SelectedNode as TriStateTreeNode;
                // Only a loan-variable tree does anything here. For any other tree, Apply leaves
                // all pie-chart state unchanged.
                if ((e.Tree.TopNode.Text == "Loan Information") || (e.Tree.Nodes[0].Text == "Loan Information"))
                {
                    string loanVars = this._mapConfigManager.SelectedLoanVars(e.Tree);
                    if (loanVars == string.Empty)
                    {
                        // Substitutes the always-true predicate for an empty loan selection.
                        loanVars = " 1 = 1 ";
                    }

                    ShowCurrentFileFilterDialogEventArgs dta = new ShowCurrentFileFilterDialogEventArgs();
                    WKFS.Wiz.Context.Filter filter = new WKFS.Wiz.Context.Filter();
                    filter.WHEREClause = loanVars;
                    filter.TableAlias = "lar";
                    dta.Filters = new System.Collections.ObjectModel.Collection<WKFS.Wiz.Context.Filter>();
                    dta.Filters.Add(filter);

                    // Hands the single-filter collection to the current-file map-data event
                    // subscribers.
                    this.OnShowCurrentFileMapData(sender, dta);
                }
            }
            catch (Exception ex)
            {
                // Exceptions go to the policy and are not rethrown.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// ApplyDataLabel1DataLayer
        /// </summary>
        /// <param name="systemFilter">systemFilter</param>
        /// <param name="sender">sender</param>
        /// <param name="e">Apply Event Arg type e parameter</param>
        private void ApplyDataLabel1DataLayer(string systemFilter, object sender, ApplyEventArgs e)
        {
            try
            {
                // A null selection sends control to the final else, which clears isDataLabelSet1.
                TriStateTreeNode selectedNode = e.Tree.SelectedNode as TriStateTreeNode;
                // Loan-variable trees raise the current-file event and leave isDataLabelSet1
                // unchanged.
                if ((e.Tree.TopNode.Text == "Loan Information") || (e.Tree.Nodes[0].Text == "Loan Information"))
                {
                    string loanVars = this._mapConfigManager.SelectedLoanVars(e.Tree);
                    if (loanVars == string.Empty)
                    {
                        // An empty loan selection becomes the always-true predicate.
                        loanVars = " 1 = 1 ";
                    }

                    ShowCurrentFileFilterDialogEventArgs dta = new ShowCurrentFileFilterDialogEventArgs();
                    WKFS.Wiz.Context.Filter filter = new WKFS.Wiz.Context.Filter();
                    filter.WHEREClause = loanVars;
                    filter.TableAlias = "lar";
                    dta.Filters = new System.Collections.ObjectModel.Collection<WKFS.Wiz.Context.Filter>();
                    dta.Filters.Add(filter);

                    // Raises the event with the single "lar" filter.
                    this.OnShowCurrentFileMapData(sender, dta);
                }
                else if (selectedNode != null)
                {
                    if (selectedNode.Parent.Text == "Loan Information")
                    {
                        // Returning here skips the isDataLabelSet1 update at the end of this
                        // branch.
                        return;
                    }
                    if (selectedNode.Text == "Add New")
                    {
                        System.Windows.Forms.MessageBox.Show("Please select a valid layer.", "Info", MessageBoxButtons.OK);
                    }
                    else
                    {
                        DemogVars demogVar = null;
                        // The node's Tag supplies the layer definition, or null if it is not a
                        // DemogVars.
                        demogVar = selectedNode.Tag as DemogVars;
                        if (selectedNode.Text == "Current File: Active Filter" && demogVar != null)
                        {
                            // Writes the system filter into the node's own DemogVars. An empty
                            // filter fails validation and shows the warning.
                            demogVar.AggregateExpr = systemFilter;
                        }

                        // Records whether label 1 comes from the "Current File" group, before
                        // validation.
                        if (selectedNode.Parent.Text == "Current File")
                        {
                            this._mapConfigManager.IsCurrentFileThematicDataLabel1 = 1;
                        }
                        else
                        {
                            this._mapConfigManager.IsCurrentFileThematicDataLabel1 = 0;
                        }

                        // Accepts the layer only when Tables and AggregateExpr are both non-empty.
                        if (demogVar != null && !demogVar.Tables.Equals(string.Empty) && !demogVar.AggregateExpr.Equals(string.Empty))
                        {
                            // SelectedDataLabel is shared by all three label slots and holds the
                            // most recent valid pick. The per-slot copy lives in CustomLabelHelper
                            // under key 1.
                            this._mapConfigManager.SelectedDataLabel = demogVar;
                            // Removing any existing entry first keeps key 1 unique, so re-applying
                            // replaces slot 1 instead of adding a second entry.
                            if (CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(1))
                            {
                                CustomLabelHelper.Instance.SeletedDataLabel.Remove(1);
                            }

                            CustomLabelHelper.Instance.SeletedDataLabel.Add(1, this._mapConfigManager.SelectedDataLabel);

                            // Names over 40 characters are shortened here to their first 30
                            // characters. A 45-character name shows as "Current: " plus 30
                            // characters plus "...".
                            if (this._mapConfigManager.SelectedDataLabel.VarName.Length > 40)
                            {
                                this.lblSelectALayerAddDataLabel1.Text = string.Format("Current: {0}...", this._mapConfigManager.SelectedDataLabel.VarName.Substring(0, 30));
                            }
                            else
                            {
                                this.lblSelectALayerAddDataLabel1.Text = string.Format("Current: {0}", this._mapConfigManager.SelectedDataLabel.VarName);
                            }

                            // The tooltip carries the full name.
                            this.toolTipMapConfigSetting.SetToolTip(this.lblSelectALayerAddDataLabel1, this._mapConfigManager.SelectedDataLabel.VarName);
                            // Remembers the node selected in CustomLabelHelper's tree for label 1.
                            this._treeNodeSelectDataLabel1 = CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.SelectedNode as TriStateTreeNode;
                        }
                        else
                        {
                            // Warns when the active-filter node was chosen but no system filter
                            // exists. Otherwise it asks for a valid layer.
                            if (selectedNode.Text == "Current File: Active Filter" && systemFilter.Equals(string.Empty))
                            {
                                System.Windows.Forms.MessageBox.Show("The Current File does not have a filter. Please select a filter.", "Warning", MessageBoxButtons.OK);
                            }
                            else
                            {
                                System.Windows.Forms.MessageBox.Show("Please select a valid layer.", "Info", MessageBoxButtons.OK);
                            }
                        }
                    }

                    // Set whenever a non-loan node was processed, even when validation failed and
                    // slot 1 was not updated.
                    CustomLabelHelper.Instance.isDataLabelSet1 = true;
                }
                else
                {
                    // Reached only when nothing was selected in a non-loan tree.
                    CustomLabelHelper.Instance.isDataLabelSet1 = false;
                }
            }
            catch (Exception ex)
            {
                // Exceptions are passed to the policy and swallowed, so the flag may not be
                // updated.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// ApplyDataLabel2DataLayer
        /// </summary>
        /// <param name="systemFilter">systemFilter</param>
        /// <param name="sender">sender</param>
        /// <param name="e">Apply Event Arg type e parameter</param>
        private void ApplyDataLabel2DataLayer(string systemFilter, object sender, ApplyEventArgs e)
        {
            try
            {
                // A null selection leads to the final else, which clears isDataLabelSet2.
                TriStateTreeNode selectedNode = e.Tree.SelectedNode as TriStateTreeNode;
                // Loan-variable trees only raise the current-file event.
                if ((e.Tree.TopNode.Text == "Loan Information") || (e.Tree.Nodes[0].Text == "Loan Information"))
                {
                    string loanVars = this._mapConfigManager.SelectedLoanVars(e.Tree);
                    if (loanVars == string.Empty)
                    {
                        // Always-true fallback for an empty loan selection.
                        loanVars = " 1 = 1 ";
                    }

                    ShowCurrentFileFilterDialogEventArgs dta = new ShowCurrentFileFilterDialogEventArgs();
                    WKFS.Wiz.Context.Filter filter = new WKFS.Wiz.Context.Filter();
                    filter.WHEREClause = loanVars;
                    filter.TableAlias = "lar";
                    dta.Filters = new System.Collections.ObjectModel.Collection<WKFS.Wiz.Context.Filter>();
                    dta.Filters.Add(filter);

                    // Raises the event with the single "lar" filter and leaves label 2 state
                    // untouched.
                    this.OnShowCurrentFileMapData(sender, dta);
                }
                else if (selectedNode != null)
                {
                    if (selectedNode.Parent.Text == "Loan Information")
                    {
                        // Skips the isDataLabelSet2 update.
                        return;
                    }
                    if (selectedNode.Text == "Add New")
                    {
                        System.Windows.Forms.MessageBox.Show("Please select a valid layer.", "Info", MessageBoxButtons.OK);
                    }
                    else
                    {
                        DemogVars demogVar = null;
                        // Reads the layer definition from the node's Tag.
                        demogVar = selectedNode.Tag as DemogVars;
                        if (selectedNode.Text == "Current File: Active Filter" && demogVar != null)
                        {
                            // Mutates the node's own DemogVars with the system filter. An empty
                            // filter causes the warning below.
                            demogVar.AggregateExpr = systemFilter;
                        }
                        // Records whether label 2 comes from the "Current File" group, before
                        // validation.
                        if (selectedNode.Parent.Text == "Current File")
                        {
                            this._mapConfigManager.IsCurrentFileThematicDataLabel2 = 1;
                        }
                        else
                        {
                            this._mapConfigManager.IsCurrentFileThematicDataLabel2 = 0;
                        }

                        // Needs non-empty Tables and AggregateExpr.
                        if (demogVar != null && !demogVar.Tables.Equals(string.Empty) && !demogVar.AggregateExpr.Equals(string.Empty))
                        {
                            // Overwrites the shared SelectedDataLabel, so it now reflects label 2
                            // whichever slot was set before.
                            this._mapConfigManager.SelectedDataLabel = demogVar;
                            // Clears any earlier slot-2 entry so the Add below stores a single
                            // entry for key 2.
                            if (CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(2))
                            {
                                CustomLabelHelper.Instance.SeletedDataLabel.Remove(2);
                            }


                            CustomLabelHelper.Instance.SeletedDataLabel.Add(2, this._mapConfigManager.SelectedDataLabel);

                            // Over 40 characters, the label shows the first 30 characters plus
                            // "...".
                            if (this._mapConfigManager.SelectedDataLabel.VarName.Length > 40)
                            {
                                this.lblSelectALayerAddDataLabel2.Text = string.Format("Current: {0}...", this._mapConfigManager.SelectedDataLabel.VarName.Substring(0, 30));
                            }
                            else
                            {
                                this.lblSelectALayerAddDataLabel2.Text = string.Format("Current: {0}", this._mapConfigManager.SelectedDataLabel.VarName);
                            }
                            // The tooltip shows the full name.
                            this.toolTipMapConfigSetting.SetToolTip(this.lblSelectALayerAddDataLabel2, this._mapConfigManager.SelectedDataLabel.VarName);
                            // Remembers the node selected in the label 2 tree control.
                            this._treeNodeSelectDataLabel2 = CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.SelectedNode as TriStateTreeNode;
                        }
                        else
                        {
                            // Chooses between the no-filter warning and the generic invalid-layer
                            // message.
                            if (selectedNode.Text == "Current File: Active Filter" && systemFilter.Equals(string.Empty))
                            {
                                System.Windows.Forms.MessageBox.Show("The Current File does not have a filter. Please select a filter.", "Warning", MessageBoxButtons.OK);
                            }
                            else
                            {
                                System.Windows.Forms.MessageBox.Show("Please select a valid layer.", "Info", MessageBoxButtons.OK);
                            }
                        }
                    }

                    // Marks label 2 as set after any non-loan pick that did not return early,
                    // valid or not.
                    CustomLabelHelper.Instance.isDataLabelSet2 = true;
                }
                else
                {
                    // No node was selected in a non-loan tree.
                    CustomLabelHelper.Instance.isDataLabelSet2 = false;
                }
            }
            catch (Exception ex)
            {
                // Policy handling. The method returns normally afterwards.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// ApplyDataLabel3DataLayer
        /// </summary>
        /// <param name="systemFilter">systemFilter</param>
        /// <param name="sender">sender</param>
        /// <param name="e">Apply Event Arg type e parameter</param>
        private void ApplyDataLabel3DataLayer(string systemFilter, object sender, ApplyEventArgs e)
        {
            try
            {
                // A null selection leads to the final else, which clears isDataLabelSet3.
                TriStateTreeNode selectedNode = e.Tree.SelectedNode as TriStateTreeNode;
                // Loan-variable trees only raise the current-file event and leave label 3
                // untouched.
                if ((e.Tree.TopNode.Text == "Loan Information") || (e.Tree.Nodes[0].Text == "Loan Information"))
                {
                    string loanVars = this._mapConfigManager.SelectedLoanVars(e.Tree);
                    if (loanVars == string.Empty)
                    {
                        // Always-true fallback for an empty loan selection.
                        loanVars = " 1 = 1 ";
                    }

                    ShowCurrentFileFilterDialogEventArgs dta = new ShowCurrentFileFilterDialogEventArgs();
                    WKFS.Wiz.Context.Filter filter = new WKFS.Wiz.Context.Filter();
                    filter.WHEREClause = loanVars;
                    filter.TableAlias = "lar";
                    dta.Filters = new System.Collections.ObjectModel.Collection<WKFS.Wiz.Context.Filter>();
                    dta.Filters.Add(filter);

                    // Raises the event with the single "lar" filter.
                    this.OnShowCurrentFileMapData(sender, dta);
                }
                else if (selectedNode != null)
                {
                    if (selectedNode.Parent.Text == "Loan Information")
                    {
                        // Skips the isDataLabelSet3 update.
                        return;
                    }
                    if (selectedNode.Text == "Add New")
                    {
                        System.Windows.Forms.MessageBox.Show("Please select a valid layer.", "Info", MessageBoxButtons.OK);
                    }
                    else
                    {
                        DemogVars demogVar = null;
                        // Reads the layer definition from the node's Tag. A non-DemogVars Tag
                        // gives null.
                        demogVar = selectedNode.Tag as DemogVars;
                        if (selectedNode.Text == "Current File: Active Filter" && demogVar != null)
                        {
                            // Copies the system filter into the node's DemogVars. An empty filter
                            // fails validation.
                            demogVar.AggregateExpr = systemFilter;
                        }

                        // Records whether label 3 comes from the "Current File" group, before
                        // validation.
                        if (selectedNode.Parent.Text == "Current File")
                        {
                            this._mapConfigManager.IsCurrentFileThematicDataLabel3 = 1;
                        }
                        else
                        {
                            this._mapConfigManager.IsCurrentFileThematicDataLabel3 = 0;
                        }

                        // Needs non-empty Tables and AggregateExpr before slot 3 is updated.
                        if (demogVar != null && !demogVar.Tables.Equals(string.Empty) && !demogVar.AggregateExpr.Equals(string.Empty))
                        {
                            // The shared SelectedDataLabel now holds the label 3 layer.
                            this._mapConfigManager.SelectedDataLabel = demogVar;
                            // Removing an existing key-3 entry lets the Add below replace it.
                            if (CustomLabelHelper.Instance.SeletedDataLabel.ContainsKey(3))
                            {
                                CustomLabelHelper.Instance.SeletedDataLabel.Remove(3);
                            }


                            CustomLabelHelper.Instance.SeletedDataLabel.Add(3, this._mapConfigManager.SelectedDataLabel);

                            // A 60-character name is shown as "Current: " plus its first 30
                            // characters and "...".
                            if (this._mapConfigManager.SelectedDataLabel.VarName.Length > 40)
                            {
                                this.lblSelectALayerAddDataLabel3.Text = string.Format("Current: {0}...", this._mapConfigManager.SelectedDataLabel.VarName.Substring(0, 30));
                            }
                            else
                            {
                                this.lblSelectALayerAddDataLabel3.Text = string.Format("Current: {0}", this._mapConfigManager.SelectedDataLabel.VarName);
                            }

                            // The full name stays available in the tooltip.
                            this.toolTipMapConfigSetting.SetToolTip(this.lblSelectALayerAddDataLabel3, this._mapConfigManager.SelectedDataLabel.VarName);
                            // Remembers the node selected in the label 3 tree control.
                            this._treeNodeSelectDataLabel3 = CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.SelectedNode as TriStateTreeNode;
                        }
                        else
                        {
                            // Chooses between the no-filter warning and the generic invalid-layer
                            // message.
                            if (selectedNode.Text == "Current File: Active Filter" && systemFilter.Equals(string.Empty))
                            {
                                System.Windows.Forms.MessageBox.Show("The Current File does not have a filter. Please select a filter.", "Warning", MessageBoxButtons.OK);
                            }
                            else
                            {
                                System.Windows.Forms.MessageBox.Show("Please select a valid layer.", "Info", MessageBoxButtons.OK);
                            }
                        }
                    }
                    // Marks label 3 as set after any non-loan pick that did not return early, even
                    // an invalid one.
                    CustomLabelHelper.Instance.isDataLabelSet3 = true;
                }
                else
                {
                    // No node was selected in a non-loan tree, so label 3 is marked unset.
                    CustomLabelHelper.Instance.isDataLabelSet3 = false;
                }
            }
            catch (Exception ex)
            {
                // Exceptions are handled by the policy, and control returns to the dispatcher,
                // which then hides the tree.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
    }
}
