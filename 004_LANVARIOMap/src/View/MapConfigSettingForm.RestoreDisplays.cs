using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Reflection;
using MapInfo.Windows.Controls;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using ComboBox = System.Windows.Forms.ComboBox;
using Control = System.Windows.Forms.Control;
using Label = System.Windows.Forms.Label;
using LinkLabel = System.Windows.Forms.LinkLabel;
using MapInfo.Data;
using ListBox = System.Windows.Forms.ListBox;
using MessageBox = System.Windows.Forms.MessageBox;
using MethodInvoker = System.Windows.Forms.MethodInvoker;
using MouseEventArgs = System.Windows.Forms.MouseEventArgs;
using SQLException = System.Data.SqlClient.SqlException;
using TrackBar = System.Windows.Forms.TrackBar;
using TreeView = System.Windows.Forms.TreeView;
using TreeViewEventArgs = System.Windows.Forms.TreeViewEventArgs;

namespace LANVARIO.Map.View
{
    public partial class MapConfigSettingForm : BaseForm
    {
        /// <summary>
        /// Restore all theme information to the state last set manually by the user.
        /// Used if user has saved setting to template file from "Map Options" dialog, either at
        /// the default template file, or as User Defined Template file.
        /// Note:: This function will be used for both default & user defined template file case.
        /// </summary>
        /// <param name="useAsTemplate">Whether the saved workspace will be used as a template.</param>
        private void RestoreAllThemeDisplays(bool useAsTemplate)
        {
            // Restores every theme section in a fixed order: geography, range shading, pie, dot
            // density, overlay, data labels. The map is then refreshed once and the saved view
            // applied. When useAsTemplate is true the geographic breakdown and area type are left
            // as they are, so a template changes only the theme display settings.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            lblSelectALayerThematicShading.Text = "Current: No layer selected";
            if (!useAsTemplate)
            {
                RestoreGeographicBreakdown();
                // The area type is copied into the form state right after the radio buttons are
                // set. Later restores that read StateOfForm then see the workspace's breakdown and
                // not the one the dialog opened with.
                CustomLabelHelper.Instance.StateOfForm.Type = _workspaceManager.GetLegacyAreaType();
            }
            // A saved solid range theme only sets the "shading on map" flag here. Whether that
            // flag stays true depends on RestoreRangeThemeDisplay below succeeding.
            LegacyTheme legacyTheme = _workspaceManager.GetLegacyTheme(LegacyThemeType.RangeSolid);
            if (legacyTheme != null)
            {
                ThemeManager.Instance.rangeThemeShadingOnMap = true;
            }
            // specifically to handle a pie themed workspace which is saved as a template after applying a shading theme.
            // Though the explicit clear of _demogvar should not be necessary, to eliminate a possibilty of having any
            // residual demogvars. But this is a special case wherein the template of a pie themed workspace is being saved after 
            // the shading theme is applied. In such a case, while restoring back the shading theme if the fallback
            // to pie theme occurs, it should not carry it's  demogvar but set it to the one from saved pie template.
            // THe same might not hold true if the shading theme is custom set "Custom", in which case the demogvar derived from
            // the cutom shading set might need to be carried over, also in the eventual scenario of a shading theme fallback.
            ThemeManager.Instance.rangeThemeDemogvarFromPie = null;
            // If the range restore fails, the shading flag and ApplyTheme are cleared and the
            // shading selection is reset to the default filter, aggregate and table. The pie
            // fallback below then sees no range shading on the map.
            if (!RestoreRangeThemeDisplay(legacyTheme, useAsTemplate))
            {
                ThemeManager.Instance.rangeThemeShadingOnMap = false;
                ThemeManager.Instance.ApplyTheme = false;
                _mapConfigManager.LastSelectedThematicShading = new DemogVars
                {
                    VarName = ConstantHelper.DEFAULTRANGEDTHEMEFILTER,
                    AggregateExpr = ConstantHelper.DEFAULTRANGEAGGEXPR,
                    Tables = ConstantHelper.DEFAULRANGETABLE
                };
            }
            // The same local variable is reused for each theme type. Every restore call below gets
            // the theme of its own type, which may be null when the workspace has none.
            legacyTheme = _workspaceManager.GetLegacyTheme(LegacyThemeType.Pie);
            // In case of user saved setting->thematic shading theme "Range" and thematic theme "Pie", if now 
            // the user configures "Range", fallback on pie theme, as it was successful.
            if (RestorePieChartDisplay(legacyTheme, useAsTemplate) &&
                !ThemeManager.Instance.rangeThemeShadingOnMap)
            {
                // When the pie restored and no range shading survived, the pie theme is passed to
                // the range restore so the shading section takes its variable from the pie.
                // ApplyTheme is then cleared again, so this fallback never turns on theme
                // application by itself.
                RestoreRangeThemeDisplay(legacyTheme, useAsTemplate);
                ThemeManager.Instance.ApplyTheme = false;
            }

            // Dot density, overlay and data labels are restored whether or not the range or pie
            // restores succeeded. Their boolean results are ignored here.
            legacyTheme = _workspaceManager.GetLegacyTheme(LegacyThemeType.DotDensity);
            RestoreDotDensityDisplay(legacyTheme, useAsTemplate);

            legacyTheme = _workspaceManager.GetLegacyTheme(LegacyThemeType.RangeTransparent);
            RestoreThematicOverlayDisplay(legacyTheme, useAsTemplate);

            // Data labels are restored last so that the refresh below picks them up along with the
            // themes.
            LegacyCustLabel custLabels = _workspaceManager.GetLegacyCustLabel();
            RestoreDataLabelsDisplay(custLabels);

            // refresh QTM Theme and data labels 
            OnMapSettingApply(null);
            // The saved view is applied after the refresh so that the map extent from the
            // workspace is what stays on screen.
            _workspaceManager.SetSavedMapView();
            this.SetThemeVisibilityLegacy();
            // if not apply theme which mean we dont add themes for this workspace file, 
            // Remove the Themes from Themes save file
            if (!ThemeManager.Instance.ApplyTheme)   // well this check is done as this portion of code is legacy stuff
            {
                // With ApplyTheme false, the shading selection is dropped, so the default or
                // fallback set above is not written back as a saved theme.
                _mapConfigManager.LastSelectedThematicShading = null;
            }
        }

        /// <summary>
        /// Restore the screen's Geography Breakdown Area panel to its last set state.
        /// This function will be used for restoring User Defined Template Thematic Saved Setting only.
        /// </summary>
        /// <param name="savedID">The unique identifier for the user defined theme</param>
        private void RestoreGeographicBreakdown(int savedID)
        {
            // Overload keyed by a saved template ID. It returns without touching the form when no
            // display area is stored for that ID.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            // Restore the last selected geographic area
            FormDisplayArea areaForMapSettings = ThemeManager.Instance.RestoreDisplayArea(savedID);
            if (areaForMapSettings == null) return;
            // All four form-state fields are copied before SetCurrentMapSettingsFormState. The
            // radio-button string compared below then reflects the saved area and not the current
            // one.
            CustomLabelHelper.Instance.StateOfForm.GeoBreakDownArea = areaForMapSettings.GeoBreakDownArea;
            CustomLabelHelper.Instance.StateOfForm.DataFileDisplay = areaForMapSettings.DataFileDisplay;
            CustomLabelHelper.Instance.StateOfForm.MapView = areaForMapSettings.MapView;
            CustomLabelHelper.Instance.StateOfForm.Type = areaForMapSettings.Type;
            SetCurrentMapSettingsFormState();
            // Restore the Assessment Area, if selected
            if (CustomLabelHelper.Instance.StateOfForm.DataFileDisplay == "radioBtnUserDefineAssessment")
            {
                // The list and its summary string are cleared before the restore, so areas from an
                // earlier selection cannot stay mixed in.
                _mapConfigManager.LastSelectedAssessmentArea.Clear();
                _mapConfigManager.CurrentAssessmentAreas = string.Empty;
                _mapConfigManager.RestoreLastSelectedAssessmentArea(savedID);
                StringBuilder sb = new StringBuilder();
                foreach (UserDefinedSettings assessmentArea in _mapConfigManager.LastSelectedAssessmentArea)
                {
                    sb.Append(assessmentArea.Name.Trim() + ", ");
                }
                // The tree check marks are set from LastSelectedAssessmentArea. The summary string
                // is built separately from the same list.
                _mapConfigManager.SelectAssessmentAreas(assessmentAreaTreeControl.Tree);
                // Drops the trailing ", ". For example, "A, B, " becomes "A, B". An empty list
                // leaves sb empty, so the summary becomes an empty string.
                if (sb.Length > 2)
                {
                    sb = sb.Remove(sb.Length - 2, 2);
                }
                _mapConfigManager.CurrentAssessmentAreas = sb.ToString();
                SetAssessmentAreaValue();
            } // Restore the Custom Area selection, if selected
            else if (CustomLabelHelper.Instance.StateOfForm.DataFileDisplay == "radioBtnCustomArea")
            {
                CleanCustomArea();
                _mapConfigManager.RestoreLastSelectedCustomArea(savedID);
                // The label reads "Custom" only when at least one custom area was restored.
                // Otherwise SetCustomAreaValue shows whatever the cleared state gives.
                if (_mapConfigManager.CountSelectedCustomAreas > 0)
                {
                    _mapConfigManager.CurrentCustomAreas = "Custom";
                    toolTipMapConfigSetting.SetToolTip(lblCustomArea, "Custom");
                }
                SetCustomAreaValue();
            }
        }

        /// <summary>
        /// Restore the screen's Geography Breakdown Area panel to its last set state.
        /// This function will be used for restoring Thematic Saved Setting either of Default or User Defined Template.
        /// </summary>
        private void RestoreGeographicBreakdown()
        {
            // Overload for workspaces and templates. It maps the saved breakdown to one radio
            // button, then restores the data-file selection from the older area-type field.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            // Establish the new geographic area
            AreaType areatype = _workspaceManager.GetLegacyAreaType();
            switch (areatype)
            {
                case AreaType.Tract:
                    radioBtnCensusTract.Checked = true;
                    break;
                case AreaType.MSA:
                    radioBtnMSA.Checked = true;
                    break;
                case AreaType.County:
                    // County maps to the control named radioBtnCountry. This is the county option
                    // despite its name.
                    radioBtnCountry.Checked = true;
                    break;
                case AreaType.State:
                    radioBtnState.Checked = true;
                    break;
                // An unknown or unset area type falls back to census tract, the same as Tract.
                default:
                    radioBtnCensusTract.Checked = true;
                    break;
            }
            LegacyAreaType oldareatype = _workspaceManager.GetLegacyOldAreaType();
            switch (oldareatype)
            {
                case LegacyAreaType.Product:
                    radioBtnCurrentFile.Checked = true;
                    break;
                case LegacyAreaType.AA:
                        // The stored list and summary are cleared before the radio is checked, so
                        // any handler fired by the check sees an empty selection and not a stale
                        // one.
                        _mapConfigManager.LastSelectedAssessmentArea.Clear();
                        _mapConfigManager.CurrentAssessmentAreas = string.Empty;

                        radioBtnUserDefineAssessment.Checked = true;
                        _mapConfigManager.LastSelectedAssessmentArea =
                            _workspaceManager.GetLegacyAssessmentAreaList();
                         StringBuilder sb = new StringBuilder();
                        foreach (UserDefinedSettings assessmentArea in _mapConfigManager.LastSelectedAssessmentArea)
                        {
                            // Each restored assessment area is stamped with the dialog's current
                            // census year, whatever year it was saved under.
                            assessmentArea.CensusYear = CensusYear.ToString();
                            sb.Append(assessmentArea.Name.Trim() + ", ");
                        }
                        _mapConfigManager.SelectAssessmentAreas(assessmentAreaTreeControl.Tree);
                        // Removes the trailing ", " after the last name. With no areas the summary
                        // stays empty.
                        if (sb.Length > 2)
                        {
                            sb = sb.Remove(sb.Length - 2, 2);
                        }
                        _mapConfigManager.CurrentAssessmentAreas = sb.ToString();
                        SetAssessmentAreaValue();
                    break;
                case LegacyAreaType.Custom:
                    {
                        CleanCustomArea();
                        radioBtnCustomArea.Checked = true;
                        _mapConfigManager.LastSelectedCustomArea = _workspaceManager.GetLegacyCustomAreaList();
                        if (_mapConfigManager.CountSelectedCustomAreas > 0)
                        {
                            _mapConfigManager.CurrentCustomAreas = "Custom";
                            toolTipMapConfigSetting.SetToolTip(lblCustomArea, "Custom");
                        }
                        SetCustomAreaValue();
                    }
                    break;
                case LegacyAreaType.US:
                // US and MSA data-file modes have no saved list. They are shown as a custom-area
                // selection with every area of the current breakdown checked.
                case LegacyAreaType.MSA:
                    {
                        CleanCustomArea();
                        radioBtnCustomArea.Checked = true;
                        // Select all custom areas
                        SelectAllCustomAreaTreeView(areatype);

                        // The breakdown stored for this selection is State, or Tract when the map
                        // breakdown is MSA.
                        _mapConfigManager.LastSelectedGeoBreakdown = LANVARIO.Map.Entities.AreaType.State;
                        if (areatype == AreaType.MSA)
                        {
                            _mapConfigManager.LastSelectedGeoBreakdown =
                                LANVARIO.Map.Entities.AreaType.Tract;
                        }
                        _mapConfigManager.SelectCustomAreasTree(customAreaTreeControl.Tree, areatype);
                        
                        // After the manager selects the tree, every top-level node is checked
                        // explicitly. Checked child nodes only follow if TriStateTreeNode
                        // propagates them.
                        Array.ForEach((from node in customAreaTreeControl.Tree.Nodes.OfType<TriStateTreeNode>()
                                       select node).ToArray(), 
                                       node => node.Checked = true);
                        // The selected names and the count are recomputed from the tree, so the
                        // "Custom" label below reflects what is actually checked.
                        _mapConfigManager.SelectedCustomAreaNames(customAreaTreeControl.Tree, customAreaTreeControl.TreeNodes);
                        if (_mapConfigManager.CountSelectedCustomAreas > 0)
                        {
                            _mapConfigManager.CurrentCustomAreas = "Custom";
                            toolTipMapConfigSetting.SetToolTip(lblCustomArea, "Custom");
                        }
                        SetCustomAreaValue();
                    }
                    break;
            }
        }

        // Select All custom areas
        private void SelectAllCustomAreaTreeView(AreaType areaType)
        {
            // Checks every node in the custom-area list that matches the breakdown. County and
            // Tract share one list. Any other type checks nothing.
            switch (areaType)
            {
                case AreaType.State:
                    Array.ForEach(_mapConfigManager.CustomAreaStateTreeView.ToArray(), node => node.Checked = true);    
                    break;
                case AreaType.MSA:
                    Array.ForEach(_mapConfigManager.CustomAreaMSATreeView.ToArray(), node => node.Checked = true);
                    break;
                case AreaType.County:
                case AreaType.Tract:
                    Array.ForEach(_mapConfigManager.CustomAreaTreeView.ToArray(), node => node.Checked = true);
                    break;
                default:
                    break;
            }
        }
        /// <summary>
        /// Restore screen's Range Theme section to its last set state.
        /// This function will be used for user defined template.
        /// </summary>
        /// <param name="savedID">The unique identifier for the user defined theme</param>
        /// <returns>Indicates whether RangeThemeDisplaySetting loaded successfully or not.</returns>
        private bool RestoreRangeThemeDisplay(int savedID, bool useAsTemplate)
        {
            // Returns true only when the saved range settings load. Styles, legends and custom
            // ranges are still restored when a shading selection exists but the settings fail.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            // Restore the last selected layer
            bool result = false;
            if (_mapConfigManager.RestoreLastSelectedThematicShading(savedID) && _mapConfigManager.LastSelectedThematicShading != null)
            {
                // A stored flag of exactly "1" means the layer comes from the current file. Any
                // other value, including null, counts as 0.
                _mapConfigManager.IsCurrentFileThematicShading = (_mapConfigManager.LastSelectedThematicShading.IsFromCurrentFile == "1") ? 1 : 0;
                SyncThematicShadingDemogVars();
                // Restore settings if the dialog was previously shown
                RangeThemeChangeSettings defaultSettings = ThemeManager.Instance.DefaultRangeThemeChangeSettings.Copy();
                if (ThemeManager.Instance.RestoreRangeThemeSettings(savedID))
                {
                    result = true;
                }
                // Restore individual range style settings
                ThemeManager.Instance.RestoreRangeThemeStyles(savedID);
                // Restore common legends frame variables
                ThemeManager.Instance.RestoreRangeLegendsFrameThemeSettings(savedID, useAsTemplate);
                // Restore default range legend item settings
                ThemeManager.Instance.RestoreRangeThemeLegendItemSettings(savedID);
                // Restore custom range settings, if any
                ThemeManager.Instance.RestoreRangeThemeCustomRangeSettings(savedID);
                // Compare the default settings to the saved setting to decide whether to label as "Custom"
                if (defaultSettings != null &&
                    ThemeManager.Instance.DefaultRangeThemeChangeSettings != null &&
                    !defaultSettings.CompareTo(ThemeManager.Instance.DefaultRangeThemeChangeSettings))
                {
                    // The label is set only on a difference. When nothing changed, the label keeps
                    // whatever text it already had.
                    lblChangeDispSettingThematicShading.Text = "Current: Custom";
                }
            }
            return result;
        }

        /// <summary>
        /// Restore screen's Range Theme section to its last set state.
        /// </summary>
        /// <param name="theme">Saved Range theme</param>
        /// <returns>Indicates whether RangeThemeDisplaySetting loaded successfully or not.</returns>
        private bool RestoreRangeThemeDisplay(LegacyTheme theme, bool useAsTemplate)
        {
            // Workspace overload. The "Custom" label comes from the theme's own flag instead of a
            // comparison against the defaults.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            // Restore the last selected layer
            bool result = false;
            // Both the restore result and a non-null selection are required. A failed restore can
            // leave the previous selection set.
            if (_mapConfigManager.RestoreLastSelectedThematicShading(theme) && _mapConfigManager.LastSelectedThematicShading != null)
            {
                _mapConfigManager.IsCurrentFileThematicShading = (_mapConfigManager.LastSelectedThematicShading.IsFromCurrentFile == "1") ? 1 : 0;
                SyncThematicShadingDemogVars();
                if (theme.ThemeSettings != null && theme.ThemeSettings.RangedSettings != null)
                {
                    // With ranged settings present, manual-break distribution never shows
                    // "Custom", even when the theme is flagged custom.
                    if (theme.ThemeSettings.RangedSettings.RangeDistMethod != LegacyRangeDistMethod.Custom &&
                          theme.CustomThemeSetting)
                        {
                             lblChangeDispSettingThematicShading.Text = "Current: Custom";
                        }
                }
                else if (theme.CustomThemeSetting)
                {
                    lblChangeDispSettingThematicShading.Text = "Current: Custom";
                }

                // Restore settings if the dialog was previously shown
                if (ThemeManager.Instance.RestoreRangeThemeSettings(theme))
                {
                    result = true;
                }
                // Restore individual range style settings
                ThemeManager.Instance.RestoreRangeThemeStyles(theme);
                // Restore common legends frame variables
                ThemeManager.Instance.RestoreRangeLegendsFrameThemeSettings(theme, useAsTemplate);
                // Restore default range legend item settings
                ThemeManager.Instance.RestoreRangeThemeLegendItemSettings(theme);
                // Restore custom range settings, if any
                ThemeManager.Instance.RestoreRangeThemeCustomRangeSettings(theme);
            }
            return result;
        }

        /// <summary>
        /// Restore the screen's Pie Theme section to its last set state.
        /// This function will be used for user defined template.
        /// </summary>
        /// <param name="savedID">The unique identifier for the user defined theme</param>
        /// <returns>Indicates whether Pie Chart Display dialog loaded successfully.</returns>
        private bool RestorePieChartDisplay(int savedID, bool useAsTemplate)
        {
            // Returns true only when the pie chart settings load and the wizard is rebuilt. A pie
            // with columns but unreadable settings still restores styles and legends.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            // Inform theme manager to restore the pie chart information based on the passed savedID
            bool result = false;
            ThemeManager.Instance.RestorePieColumnInformation(savedID);
            // No column information means no pie. The wizard, the legend state and the "Custom"
            // label are then all left untouched.
            if (ThemeManager.Instance.PieColumnsInformation != null &&
                ThemeManager.Instance.PieColumnsInformation.Count > 0)
            {
                SyncPieChartDemogVars();
                // Copied before the restore, for the same default-versus-saved comparison as the
                // range section.
                PieThemeChartChangeSettings defaultSettings = ThemeManager.Instance.DefaultPieChartChangeSettings.Copy();
                if (ThemeManager.Instance.RestorePieChartSettings(savedID))
                {
                    _pieChartWizard.RestorePieChartWizard();
                    result = true;
                }
                // Restore fill style settings
                ThemeManager.Instance.RestoreThemePieFillStyle(savedID);
                // Restore common legends frame variables
                ThemeManager.Instance.RestorePieLegendsFrameThemeSettings(savedID, useAsTemplate);
                // Restore legend item setting
                ThemeManager.Instance.RestorePieLegendItemSettings(savedID);
                // Let theme manager know that pie chart dialog should be in pre-populated mode
                ThemeManager.Instance.IsLastPieThemeDlgOpen = true;
                // Compare the default settings to the saved setting to decide whether to label as "Custom"
                if (defaultSettings != null &&
                    ThemeManager.Instance.DefaultPieChartChangeSettings != null &&
                    !defaultSettings.CompareTo(ThemeManager.Instance.DefaultPieChartChangeSettings))
                {
                    lblChangeDispSettingPieChart.Text = "Current: Custom";
                }
            }
            return result;
        }

        /// <summary>
        /// Restore the screen's Pie Theme section to its last set state.
        /// </summary>
        /// <param name="theme">Saved Pie Chart theme</param>
        /// <returns>Indicates whether Pie Chart Display dialog loaded successfully.</returns>
        private bool RestorePieChartDisplay(LegacyTheme theme, bool useAsTemplate)
        {
            // Workspace overload. The "Custom" label is driven by the theme flag and is set before
            // the settings restore, whether or not that restore succeeds.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            // Inform theme manager to restore the pie chart information based on the passed theme
            bool result = false;
            ThemeManager.Instance.RestorePieColumnInformation(theme);
            if (ThemeManager.Instance.PieColumnsInformation != null &&
                ThemeManager.Instance.PieColumnsInformation.Count > 0)
            {
                SyncPieChartDemogVars();
                if (theme.CustomThemeSetting)
                {
                    lblChangeDispSettingPieChart.Text = "Current: Custom";
                }
                if (ThemeManager.Instance.RestorePieChartSettings(theme))
                {
                    _pieChartWizard.RestorePieChartWizard();
                    result = true;
                }
                // Restore fill style settings
                ThemeManager.Instance.RestoreThemePieFillStyle(theme);
                // Restore common legends frame variables
                ThemeManager.Instance.RestorePieLegendsFrameThemeSettings(theme, useAsTemplate);
                // Restore legend item setting
                ThemeManager.Instance.RestorePieLegendItemSettings(theme);
                // Let theme manager know that pie chart dialog should be in pre-populated mode
                ThemeManager.Instance.IsLastPieThemeDlgOpen = true;
            }
            return result;
        }

        /// <summary>
        /// Restore all the information created and setup by the pie chart dialog.
        /// </summary>
        private void RestorePieChartWizard()
        {
            // Rebuilds the pie wizard's data-source selection from the saved columns. The parent
            // path is taken from the first column only, and variable names are taken from every
            // column.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            if (ThemeManager.Instance.PieColumnsInformation != null &&
                ThemeManager.Instance.PieColumnsInformation.Count > 0)
            {
                List<string> parentIDList = new List<string>();
                List<string> varNameList = new List<string>();
                string indexerOfColSetting = string.Empty;
                bool firstTime = true;
                // Iterate thru all columns added for pie chart and break out the parent ids
                // and the var names of columns belonging to the last parent ID
                foreach (string index in ThemeManager.Instance.PieColumnsInformation.Keys)
                {
                    DemogVars current = ThemeManager.Instance.PieColumnsInformation[index];
                    if (firstTime)
                    {
                        // A first column whose table is "lardata" (any case) means the current
                        // file. The path is fixed to "Current File" then "LOAN", and that column
                        // is kept as the custom-file variable.
                        if (!string.IsNullOrEmpty(current.Tables) &&
                                string.Compare(current.Tables, "lardata", true) == 0)
                        {
                            parentIDList.Add("Current File");
                            parentIDList.Add("LOAN");
                            indexerOfColSetting = index;
                        }
                        else if (!string.IsNullOrEmpty(current.ParentID))
                        {
                            // Otherwise the parent ID is a backslash-separated path. For example,
                            // "A\B\C" gives the levels A, B and C.
                            parentIDList = current.ParentID.Split('\\').ToList<string>();
                        }
                        firstTime = false;
                    }
                    // Add the variable name
                    if (!string.IsNullOrEmpty(current.VarName))
                    {
                        // Columns with an empty name are skipped, so varNameList can be shorter
                        // than the column count.
                        varNameList.Add(current.VarName);
                    }
                }
                // With no parent path, for example when the first column has neither table nor
                // parent ID, nothing is restored.
                if (parentIDList.Count > 0)
                {
                    // Copy the pie column setting to the local setting
                    Dictionary<string, DemogVars> localPieColumnsInformation = new Dictionary<string, DemogVars>();
                    foreach (string demogVar in ThemeManager.Instance.PieColumnsInformation.Keys)
                    {
                        localPieColumnsInformation.Add(demogVar, ThemeManager.Instance.PieColumnsInformation[demogVar]);
                    }
                    {
                        DemogVars custfileDemogVar = null;
                        if (!string.IsNullOrEmpty(indexerOfColSetting))
                        {
                            custfileDemogVar = localPieColumnsInformation[indexerOfColSetting];
                        }
                        // The first path element selects the map-data combo. Each later element
                        // selects a data layer, and only the last one receives the variable names
                        // to check.
                        _pieChartWizard.RestoreComboPieChartMapData(parentIDList.First());
                        // With a one-element path this loop does not run, and no variables are
                        // reselected.
                        for (int id = 1; id < parentIDList.Count; id++)
                        {
                            if (id == (parentIDList.Count - 1))
                            {
                                _pieChartWizard.RestoreSelectedDataLayer(parentIDList[id], varNameList, custfileDemogVar);
                            }
                            else
                            {
                                _pieChartWizard.RestoreSelectedDataLayer(parentIDList[id], null, custfileDemogVar);
                            }
                        }
                        // Marks the pie as applied and leaves pre-populated dialog mode once the
                        // wizard reflects the saved columns.
                        ThemeManager.Instance.ApplyPieTheme = true;
                        ThemeManager.Instance.IsLastPieThemeDlgOpen = false;
                        // Restore the original column info;
                        ThemeManager.Instance.PieColumnsInformation.Clear();
                        foreach (string demogVar in localPieColumnsInformation.Keys)
                        {
                            ThemeManager.Instance.PieColumnsInformation.Add(demogVar, 
                                localPieColumnsInformation[demogVar]);
                        }
                        localPieColumnsInformation.Clear();
                    }
                }
            }
        }

        /// <summary>
        /// Restore the screen's Dot Density Settings section to its last set state.
        /// This function will be used for user defined template.
        /// </summary>
        /// <param name="savedID">The unique identifier for the user defined theme</param>
        /// <returns>Indicates whether Dot Density Settings dialog loades successfully.</returns>
        private bool RestoreDotDensityDisplay(int savedID, bool useAsTemplate)
        {
            // The outcome depends on whether a selected layer is restored. The result is true only
            // when the dot density settings themselves load.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            bool result = false;
            // Restore the last selected layer
            ThemeManager.Instance.RestoreDotDensitySelectedLayer(savedID);
            if (ThemeManager.Instance.DotDensitySelectedLayer != null)
            {
                _mapConfigManager.IsCurrentFileDotDensity = (ThemeManager.Instance.DotDensitySelectedLayer.IsFromCurrentFile == "1") ? 1 : 0;
                SyncDotDensityDemogVars();
                // Restore settings if the dialog was previously shown
                DotDensityChangeSettingsDialog defaultSettings = ThemeManager.Instance.DefaultDotDensityChangeSetting.Copy();
                if (ThemeManager.Instance.RestoreDotDensitySettings(savedID))
                {
                    result = true;
                }
                // Restore individual dot density style settings
                ThemeManager.Instance.RestoreDotDensityStyles(savedID);
                // Restore common legends frame settings
                ThemeManager.Instance.RestoreDotDensityLegendsFrameThemeSettings(savedID, useAsTemplate);
                // Compare the default settings to the saved setting to decide whether to label as "Custom"
                if (defaultSettings != null &&
                    ThemeManager.Instance.DefaultDotDensityChangeSetting != null &&
                    !defaultSettings.CompareTo(ThemeManager.Instance.DefaultDotDensityChangeSetting))
                {
                    lblChangeDispSettingDotDensity.Text = "Current: Custom";
                }
            }
            return result;
        }

        /// <summary>
        /// Restore the screen's Dot Density Settings section to its last set state.
        /// </summary>
        /// <param name="theme">Saved Dot Density theme</param>
        /// <returns>Indicates whether Dot Density Settings dialog loades successfully.</returns>
        private bool RestoreDotDensityDisplay(LegacyTheme theme, bool useAsTemplate)
        {
            // Workspace overload. The "Custom" label follows the theme flag, and legend items are
            // restored here. The saved-ID path restores styles instead.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            bool result = false;
            // Restore the last selected layer
            ThemeManager.Instance.RestoreDotDensitySelectedLayer(theme);
            if (ThemeManager.Instance.DotDensitySelectedLayer != null)
            {
                _mapConfigManager.IsCurrentFileDotDensity = (ThemeManager.Instance.DotDensitySelectedLayer.IsFromCurrentFile == "1") ? 1 : 0;
                SyncDotDensityDemogVars();
                if (theme.CustomThemeSetting)
                {
                    lblChangeDispSettingDotDensity.Text = "Current: Custom";
                }

                if (ThemeManager.Instance.RestoreDotDensitySettings(theme))
                {
                    result = true;
                }
                // Restore common legends frame settings and legend item settings
                ThemeManager.Instance.RestoreDotDensityLegendsFrameThemeSettings(theme, useAsTemplate);
                ThemeManager.Instance.RestoreDotDensityLegendItemSettings(theme);
            }
            return result;
        }

        /// <summary>
        /// Restore the screen's Thematic Overlay Settings section to its last set state.
        /// This function will be used for user defined template.
        /// </summary>
        /// <param name="savedID">The unique identifier for the user defined theme</param>
        /// <returns>Indicates whether Thematic Overlay Settings dialog loades successfully.</returns>
        private bool RestoreThematicOverlayDisplay(int savedID, bool useAsTemplate)
        {
            // Same pattern as the range section, applied to the transparent overlay layer. The
            // result reflects only whether the overlay settings loaded.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            bool result = false;
            // Restore the last selected layer
            ThemeManager.Instance.RestoreThematicOverlaySelectedLayer(savedID);
            if (ThemeManager.Instance.ThematicOverlaySelectedLayer != null)
            {
                _mapConfigManager.IsCurrentFileThematicOverlay = (ThemeManager.Instance.ThematicOverlaySelectedLayer.IsFromCurrentFile == "1") ? 1 : 0;
                SyncThematicOverlayDemogVars();
                // Restore settings if the dialog was previously shown
                OverlayThemeChangeSettings defaultSettings = ThemeManager.Instance.DefaultOverlayThemeChangeSettings.Copy();
                if (ThemeManager.Instance.RestoreThematicOverlaySettings(savedID))
                {
                    result = true;
                }
                // Restore individual range style settings
                ThemeManager.Instance.RestoreThematicOverlayStyles(savedID);
                // Restore common legends frame variables
                ThemeManager.Instance.RestoreOverlayLegendsFrameThemeSettings(savedID, useAsTemplate);
                // Restore default range legend item settings
                ThemeManager.Instance.RestoreThematicOverlayLegendItemSettings(savedID);
                // Restore custom range settings, if any
                ThemeManager.Instance.RestoreThematicOverlayCustomRangeSettings(savedID);
                // Compare the default settings to the saved setting to decide whether to label as "Custom"
                if (defaultSettings != null &&
                    ThemeManager.Instance.DefaultOverlayThemeChangeSettings != null &&
                    !defaultSettings.CompareTo(ThemeManager.Instance.DefaultOverlayThemeChangeSettings))
                {
                    lblChangeDispSettingThematicOverlay.Text = "Current: Custom";
                }
            }
            return result;
        }

        /// <summary>
        /// Restore the screen's Thematic Overlay Settings section to its last set state.
        /// </summary>
        /// <param name="theme">Saved Thematic Overlay theme</param>
        /// <returns>Indicates whether Thematic Overlay Settings dialog loades successfully.</returns>
        private bool RestoreThematicOverlayDisplay(LegacyTheme theme, bool useAsTemplate)
        {
            // Workspace overload. The "Custom" label follows the theme flag and is set before the
            // settings restore.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            bool result = false;
            // Restore the last selected layer
            ThemeManager.Instance.RestoreThematicOverlaySelectedLayer(theme);
            if (ThemeManager.Instance.ThematicOverlaySelectedLayer != null)
            {
                _mapConfigManager.IsCurrentFileThematicOverlay = (ThemeManager.Instance.ThematicOverlaySelectedLayer.IsFromCurrentFile == "1") ? 1 : 0;
                SyncThematicOverlayDemogVars();
                if (theme.CustomThemeSetting)
                {
                    lblChangeDispSettingThematicOverlay.Text = "Current: Custom";
                }
                if (ThemeManager.Instance.RestoreThematicOverlaySettings(theme))
                {
                    result = true;
                }
                // Restore individual range style settings
                ThemeManager.Instance.RestoreThematicOverlayStyles(theme);
                // Restore common legends frame variables
                ThemeManager.Instance.RestoreOverlayLegendsFrameThemeSettings(theme, useAsTemplate);
                // Restore default range legend item settings
                ThemeManager.Instance.RestoreThematicOverlayLegendItemSettings(theme);
                // Restore custom range settings, if any
                ThemeManager.Instance.RestoreThematicOverlayCustomRangeSettings(theme);
            }
            return result;
        }

        /// <summary>
        /// Restore the screen's Data Labels section to its last set state.
        /// This function will be used for user defined template.
        /// </summary>
        /// <param name="savedID">The unique identifier for the user defined theme</param>
        /// <returns>Indicates whether a saved template exisits from which a Data Label setting can be populated.</returns>
        private bool RestoreDataLabelsDisplay(int savedID)
        {
            // Returns true when at least one data label is restored. The display values and fonts
            // are loaded only in that case.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            bool result = false;
            // Restore the last selected data labels
            CustomLabelHelper.Instance.RestoreSeletedDataLabel(savedID);
            if ((CustomLabelHelper.Instance.SeletedDataLabel != null) &&
                (CustomLabelHelper.Instance.SeletedDataLabel.Count > 0))
            {
                // Restore the custom column display labels
                CustomLabelHelper.Instance.RestoredDataLabelsDisplayValuesOnly(savedID);
                result = true;
                SyncDataLabelsDemogVars();
                // "Custom" is shown when the saved label display values count as customised for
                // this ID.
                if (CustomLabelHelper.Instance.IsRestoredDataLabelsCustomDisplay(savedID))
                {
                    lblChangeDispSettingAddDataLabel1.Text = "Current: Custom";
                }
                // Restore the font styles
                CustomLabelHelper.Instance.RestoreDataLabelsFont(savedID);
            }
            return result;
        }
        
        /// <summary>
        /// Restore the screen's Data Labels section to its last set state.
        /// </summary>
        /// <param name="custLabels">Saved Data Label settings</param>
        /// <returns>Indicates whether a saved template exisits from which a Data Label setting can be populated.</returns>
        private bool RestoreDataLabelsDisplay(LegacyCustLabel custLabels)
        {
            // Workspace overload. Only the style override flag decides "Custom". Display values
            // are not restored separately here.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            bool result = false;
            // Restore the last selected data labels
            CustomLabelHelper.Instance.RestoreSeletedDataLabel(custLabels);
            if ((CustomLabelHelper.Instance.SeletedDataLabel != null) &&
                (CustomLabelHelper.Instance.SeletedDataLabel.Count > 0))
            {
                result = true;
                SyncDataLabelsDemogVars();
                if (custLabels.StyleOverride)
                {
                    lblChangeDispSettingAddDataLabel1.Text = "Current: Custom";
                }
                // Restore the font styles
                CustomLabelHelper.Instance.RestoreDataLabelsFont(custLabels);
            }
            return result;
        }
    }
}
