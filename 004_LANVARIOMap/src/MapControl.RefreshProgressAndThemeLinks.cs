/*
 * Handles the map control's disposal, its reaction to census and activity year changes, its
 * progress bar, the links that reopen the theme modify dialogs, and the spreading of the active
 * system filter into the selected variables. CustomAreaRefreshMap compares the stored
 * LastCensusYear and LastActivityYear with the defaults and the new year. Depending on the result,
 * it prompts the user and rebuilds the map, reloads it, or restarts the data tree threads and
 * reapplies any themes. GetSystemFilter builds one AND-joined WHERE expression, and
 * SystemFilterChanged writes it into every selected variable named "Current File: Active Filter".
 */
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using LANVARIO.Map.View;
using System;
using System.Drawing;
using System.Windows.Forms;
using WKFS.Wiz.Context;
namespace LANVARIO.Map
{
    using MapInfo.Windows.Controls;

    partial class MapControl
    {
        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Managed components are released only on the Dispose() path (disposing true) and only
            // if the container was created. The base call runs in either case.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Census years are checked first: if LastCensusYear differs from DefaultCensusYear, the
        /// user is asked whether to reset the map. Otherwise only an activity year change matters,
        /// and the reaction depends on the area type in CustomLabelHelper's StateOfForm. If neither
        /// year differs, the method does nothing.
        /// </summary>
        public void CustomAreaRefreshMap(int CensusYear, int ActivityYear)
        {
            try
            {
                // The Activity Year wording is the one used by the MSA branch. It is replaced with
                // Census Year wording when the census years differ.
                string strMessage = "There have been MSA and/or County changes in your selected Area(s) for the selected Activity Year, as a result your existing map cannot be redrawn. To avoid losing your current map, please select ‘Cancel’ and save your map.";
                if (LastCensusYear != this.DefaultCensusYear)
                {
                    strMessage = "There have been MSA and/or County changes in your selected Area(s) for the selected Census Year, as a result your existing map cannot be redrawn. To avoid losing your current map, please select ‘Cancel’ and save your map.";

                    // OK discards the current map and rebuilds it from defaults. Cancel leaves the
                    // drawn map in place.
                    switch (MessageBox.Show(strMessage, "Selected Year Change", MessageBoxButtons.OKCancel))
                    {
                        case DialogResult.OK:
                            // The default map is loaded before the old labels and thematic layers
                            // are cleared. A fresh thematic layer and legend are then built, and
                            // the data tree is restarted on the default connection string.
                            // SaveLastSetting runs last, so the next call compares against the new
                            // years.
                            this.LoadDefaultMap(false);

                            LANVARIO.Map.Entities.GetMapConfigurationSettings.applyMapSettingsEventArgs = null;
                            mapConfigSettingForm1.CleanLabelsFromMap();
                            mapConfigSettingForm1.CleanPieThematicfromMap();
                            mapConfigSettingForm1.CleanRangeThematicfromMap();
                            mapConfigSettingForm1.CleanDotDensityThematicfromMap();

                            _tabFileManager.CreateThematicLayer();
                            this.RefreshLoadLegend();

                            SQLDBManager.Instance.ConnectionString = DefaultConnectionString; ;
                            mapConfigSettingForm1.StartThreadsForDataTree(DefaultCensusYear);
                            SaveLastSetting();
                            break;

                        case DialogResult.Cancel:
                            // SetLastSettingToCurrent runs and isViewEntireMapAreaChange is
                            // cleared, with no change to the map.
                            SetLastSettingToCurrent();
                            isViewEntireMapAreaChange = false;
                            break;
                    }
                }
                else
                {
                    if (LastActivityYear != ActivityYear)
                    {
                        // State areas return without any prompt, reload or SaveLastSetting, so
                        // LastActivityYear keeps its old value.
                        if (CustomLabelHelper.Instance.StateOfForm.Type == AreaType.State)
                        {
                            isViewEntireMapAreaChange = false;
                            return;
                        }

                        if (CustomLabelHelper.Instance.StateOfForm.Type == AreaType.MSA)
                        {
                            // The database is asked whether the MSA map differs between the last
                            // and new activity years. If it does not, only the data tree is
                            // restarted, the map is kept, and SaveLastSetting is not called on
                            // this path.
                            if (!SQLDBManager.Instance.IsCustomAreaMSAMapChanged(this.LastActivityYear, ActivityYear))
                            {
                                SQLDBManager.Instance.ConnectionString = DefaultConnectionString;
                                mapConfigSettingForm1.StartThreadsForDataTree(DefaultCensusYear);
                                return;
                            }

                            // Uses the same OK/Cancel handling as the census branch, but with the
                            // Activity Year message.
                            switch (MessageBox.Show(strMessage, "Selected Year Change", MessageBoxButtons.OKCancel))
                            {
                                case DialogResult.OK:
                                    this.LoadDefaultMap(false);

                                    LANVARIO.Map.Entities.GetMapConfigurationSettings.applyMapSettingsEventArgs = null;
                                    mapConfigSettingForm1.CleanLabelsFromMap();
                                    mapConfigSettingForm1.CleanPieThematicfromMap();
                                    mapConfigSettingForm1.CleanRangeThematicfromMap();
                                    mapConfigSettingForm1.CleanDotDensityThematicfromMap();

                                    _tabFileManager.CreateThematicLayer();
                                    this.RefreshLoadLegend();

                                    SQLDBManager.Instance.ConnectionString = DefaultConnectionString;
                                    mapConfigSettingForm1.StartThreadsForDataTree(DefaultCensusYear);
                                    SaveLastSetting();
                                    break;

                                case DialogResult.Cancel:
                                    SetLastSettingToCurrent();
                                    isViewEntireMapAreaChange = false;
                                    break;
                            }
                        }
                        else if (CustomLabelHelper.Instance.StateOfForm.Type == AreaType.Tract || CustomLabelHelper.Instance.StateOfForm.Type == AreaType.County)
                        {
                            //if a map has been drawn from Activity Year 2013 or earlier to Activity Year 2014, the map would be redrawn with the updated boundaries
                            //Cases for reloading map
                            //1) year setting change from year prior to 2004 to a year after or equal to 2004 == (load al year data)
                            //2) year setting change from year after or equal to 2004 to a year priorto 2004 == (load al year data)
                            //3) year setting change from year prior to 2014 to a year after or equal to 2014 == (load al year data)
                            //4) year setting change from year after or equal to 2014 to a year priorto 2014 == (load al year data)
                            if ((LastActivityYear < 2004 && ActivityYear >= 2004) 
                                || (LastActivityYear >= 2004 && ActivityYear < 2004)
                                || (LastActivityYear < 2014 && ActivityYear >= 2014) 
                                || (LastActivityYear >= 2014 && ActivityYear < 2014))
                                this.ReloadMap(false);
                            else
                            {
                                // Reached when both years fall in the same range: before 2004,
                                // 2004 to 2013, or 2014 and later. For example, 2005 to 2010 stays
                                // inside 2004 to 2013, so the map is kept and only the data tree
                                // is restarted. A move from 2012 to 2015 crosses 2014 and takes
                                // the ReloadMap(false) path instead.
                                SQLDBManager.Instance.ConnectionString = DefaultConnectionString;
                                mapConfigSettingForm1.StartThreadsForDataTree(DefaultCensusYear);


                                // When any range, overlay, dot density or pie theme is on the map,
                                // OnMapSettingApply(null) is called after the data tree restart.
                                if (ThemeManager.Instance.IsRangeThemeOnMap
                                    || ThemeManager.Instance.IsOverlayThemeOnMap
                                    || ThemeManager.Instance.IsDotDensityThemeOnMap
                                    || ThemeManager.Instance.IsPieChartThemeOnMap)
                                {
                                    mapConfigSettingForm1.OnMapSettingApply(null);
                                }

                                // Records the new years here as well, so a later call with the
                                // same ActivityYear finds no change.
                                SaveLastSetting();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions are handed to the Enterprise Library "ExceptionPolicy". Whether they
                // propagate further depends on how that policy is configured.
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Displays a progress bar on the from.
        /// </summary>
        private void ShowProgress()
        {
            // Right-aligns the bar 5 pixels inside the map's width and keeps its vertical
            // position. For example, a map width of 800 and a bar width of 150 give x = 645.
            // DoEvents pumps pending messages so the bar paints even while the UI thread is busy.
            progressBar.Location = new Point(this.map.Width - (progressBar.Width + 5), progressBar.Location.Y);
            progressBar.BringToFront();
            progressBar.Value = 1;
            progressBar.Show();
            Application.DoEvents();
        }

        /// <summary>
        /// Invokes the progress bar's stack screen functionality. Makes sure we are on the correct thread before changing the controls.
        /// </summary>
        public void ShowProgressBar()
        {
            // Invoke runs ShowProgress on the thread that owns the control and blocks until it
            // returns, so callers on worker threads can use it. It requires the control's handle
            // to exist.
            ShowProgressDelegate dlgt = new ShowProgressDelegate(ShowProgress);
            this.Invoke(dlgt);

        }

        /// <summary>
        /// Hides the progress bar.
        /// </summary>
        public void HideProgressBar()
        {
            // Unlike ShowProgressBar, this touches the control directly, so it must run on the UI
            // thread. The value is reset to 0 so the next show starts from 1.
            progressBar.SendToBack();
            progressBar.Value = 0;
            progressBar.Hide();
            Application.DoEvents();
        }

        /// <summary>
        /// Sets the current value for the progress bar.
        /// </summary>
        public void SetProgressBarValue(int value)
        {
            // Called directly with no Invoke, so it must run on the UI thread. ProgressBar.Value
            // throws ArgumentOutOfRangeException for values outside Minimum to Maximum.
            progressBar.Value = value;
        }

        private void lnkLblRangeTheme_Click(object sender, System.EventArgs e)
        {
            // Opens the dialog only while a range theme is applied and the last theme name is not
            // the "NotApplyOnMap" marker. The preference is reset to None first. It becomes
            // ModifyThemeDialog only after the user confirms and the change is applied; on cancel
            // it stays None.
            if (ThemeManager.Instance.ApplyTheme
                && !string.Equals(ThemeManager.Instance.LastThemeName, "NotApplyOnMap"))
            {
                ThemeManager.Instance.IsModifyThemeApply = ThemeShadingApplyPrefrence.None;
                if (ThemeManager.Instance.ShowModifyRangedThemeDlg())
                {
                    ThemeManager.Instance.ApplyModifyRangedTheme();
                    ThemeManager.Instance.IsModifyThemeApply = ThemeShadingApplyPrefrence.ModifyThemeDialog;
                    RefreshLoadLegend();
                }
            }
        }

        private void lnkLblOverlayTheme_Click(object sender, System.EventArgs e)
        {
            // Follows the same pattern as the range link: the preference is None while the dialog
            // is open and becomes ModifyOverlayDialog only after a confirmed apply.
            if (ThemeManager.Instance.ApplyThematicOverlay)
            {
                ThemeManager.Instance.IsModifyOverlayApply = ThemeOverlayApplyPrefrence.None;
                if (ThemeManager.Instance.ShowModifyOverlayThemeDlg())
                {
                    ThemeManager.Instance.ApplyModifyThematicOverlayTheme();
                    ThemeManager.Instance.IsModifyOverlayApply = ThemeOverlayApplyPrefrence.ModifyOverlayDialog;
                    RefreshLoadLegend();
                }
            }
        }

        private void lnkLblDotTheme_Click(object sender, System.EventArgs e)
        {
            if (ThemeManager.Instance.ApplyDotDensity)
            {
                // The preference is set to DotDensityDialog before the dialog and stays set
                // whether or not the user confirms. The modified theme is applied only if dot
                // density is still on and a layer is selected after the dialog. The legend is
                // refreshed on any confirm.
                ThemeManager.Instance.IsDotDensityDialogApply = DotDensityPrefrence.DotDensityDialog;
                if (ThemeManager.Instance.ShowModifyDotDensityThemeDlg())
                {
                    if (ThemeManager.Instance.ApplyDotDensity && ThemeManager.Instance.DotDensitySelectedLayer != null)
                    {
                        ThemeManager.Instance.ApplyModifyDotDensityTheme(ThemeManager.Instance.IsLastDotDensityThemeDlgOpen);
                        ThemeManager.Instance.IsDotDensityDialogApply = DotDensityPrefrence.DotDensityDialog;
                    }

                    RefreshLoadLegend();
                }
            }
        }

        private void lnkLblPieTheme_Click(object sender, EventArgs e)
        {
            if (ThemeManager.Instance.ApplyPieTheme
                && !string.Equals(ThemeManager.Instance.LastPieThemeName, "NotApplyOnMap")
                && !string.Equals(ThemeManager.Instance.LastPieThemeName, "default"))
            {
                // The previous pie preference is saved so that a cancelled dialog restores it. On
                // confirm it stays ModifyPieDialog. The link also does nothing while the last pie
                // theme name is "default".
                PieApplyPrefrence lastPieApplyPreference = ThemeManager.Instance.IsModifyPieApply;
                ThemeManager.Instance.IsModifyPieApply = PieApplyPrefrence.ModifyPieDialog;
                if (ThemeManager.Instance.ShowModifyPieThemeDlg(true))
                {
                    ThemeManager.Instance.ApplyModifyPieTheme();
                    RefreshLoadLegend();
                    return;
                }
                ThemeManager.Instance.IsModifyPieApply = lastPieApplyPreference;
            }
        }

        /// <summary>
        /// Uses the same filter string in five places: the dot density layer, the selected data
        /// labels, the last thematic shading, the overlay layer and the pie columns. Only variables
        /// named "Current File: Active Filter" get a new AggregateExpr; all others are left as they
        /// are. An empty filter string is written as is.
        /// </summary>
        public void SystemFilterChanged()
        {
            try
            {
                string strSystemFilter = GetSystemFilter();

                if (ThemeManager.Instance.DotDensitySelectedLayer != null && ThemeManager.Instance.DotDensitySelectedLayer.VarName == "Current File: Active Filter")
                {
                    ThemeManager.Instance.DotDensitySelectedLayer.AggregateExpr = strSystemFilter;
                }

                if (CustomLabelHelper.Instance.SeletedDataLabel != null && CustomLabelHelper.Instance.SeletedDataLabel.Count > 0)
                {
                    // Dictionary values are changed in place and the collection itself is not
                    // modified, so the foreach stays valid.
                    foreach (var item in CustomLabelHelper.Instance.SeletedDataLabel)
                    {
                        if (item.Value.VarName == "Current File: Active Filter")
                        {
                            item.Value.AggregateExpr = strSystemFilter;
                        }
                    }
                }

                if (mapConfigSettingForm1.ConfigurationManager.LastSelectedThematicShading != null && mapConfigSettingForm1.ConfigurationManager.LastSelectedThematicShading.VarName == "Current File: Active Filter")
                {
                    mapConfigSettingForm1.ConfigurationManager.LastSelectedThematicShading.AggregateExpr = strSystemFilter;
                }

                if (ThemeManager.Instance.ThematicOverlaySelectedLayer != null && ThemeManager.Instance.ThematicOverlaySelectedLayer.VarName == "Current File: Active Filter")
                {
                    ThemeManager.Instance.ThematicOverlaySelectedLayer.AggregateExpr = strSystemFilter;
                }

                if (ThemeManager.Instance.PieColumnsInformation.Values != null && ThemeManager.Instance.PieColumnsInformation.Values.Count > 0)
                {
                    // Pie column variables are updated the same way as the labels above.
                    foreach (DemogVars demogVar in ThemeManager.Instance.PieColumnsInformation.Values)
                    {
                        if (demogVar.VarName == "Current File: Active Filter")
                        {
                            demogVar.AggregateExpr = strSystemFilter;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Joins the non-empty WHEREClause of each filter in DefaultFilterCollection, wrapping each
        /// in parentheses and separating them with AND. For example, "A=1", "" and "B&gt;2" give
        /// "(A=1) AND (B&gt;2)". With no filters, or only empty clauses, the result is an empty
        /// string. If an exception is handled, whatever was built so far is returned.
        /// </summary>
        public string GetSystemFilter()
        {
            string sysFilter = string.Empty;
            try
            {
                foreach (Filter filter in ThemeManager.Instance.MapControl.DefaultFilterCollection)
                {
                    if (!string.IsNullOrEmpty(filter.WHEREClause))
                    {
                        // An empty result so far marks the first clause, which gets no AND prefix.
                        if (sysFilter == string.Empty)
                        {
                            sysFilter = "(" + filter.WHEREClause + ")";
                        }
                        else
                        {
                            sysFilter += " AND (" + filter.WHEREClause + ")";
                        }
                    }
                    else
                    {
                        sysFilter += string.Empty; ;
                    }

                }

            }
            catch (Exception ex)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return sysFilter;
        }
    }
}
