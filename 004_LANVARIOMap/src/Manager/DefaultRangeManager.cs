/*
 * Recognises three special demographic variables by name and, for the range theme and the overlay
 * theme separately, replaces their equal-range binning with fixed bins and fixed labels.
 * CustomRangeSettings holds the per-variable labels, minimums and maximums. DefaultRangeManager
 * reads the selected variable from CurrentDemogVars (range side) or CurrentOverlayDemogVars
 * (overlay side). It adjusts the default theme settings held by ThemeManager, overwrites bin
 * bounds and legend text in the modify dialogs, and runs caller-supplied DefaultRangeTask
 * delegates depending on whether a special variable is selected. Four static fields remember the
 * original default distribution method and range count, so they can be put back when a non-special
 * variable is chosen.
 */
using System;
using System.Linq;
using MapInfo.Mapping.Thematics;
using MapInfo.Data;
using MapInfo.Windows.Controls;
using MapInfo.Styles;
using LANVARIO.Map.Controls;
using System.Windows.Forms;
using System.Drawing;
using LANVARIO.Map.Entities;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using Button = System.Windows.Forms.Button;
using CheckBox = System.Windows.Forms.CheckBox;


namespace LANVARIO.Map.Manager
{
    /// <summary>
    /// The three arrays are parallel, one index per bin, and always have equal length: 4 for the
    /// two income types, 5 for PercentMinority and 0 for any other type.
    /// </summary>
    internal class CustomRangeSettings
    {
        public string[] RangeLabels;
        public double[] RangeMins;
        public double[] RangeMaxes;
        public CustomRangeSettings(SpecialVarType varType)
        {
            if (varType== SpecialVarType.IncomeAsPercentofMSAMedian)
            {
                this.RangeLabels = new string[] { "0.01% < 50%", "50% < 80%", "80% < 120%", ">= 120%" };
                this.RangeMins = new double[] { 0.01, 50, 80, 120 };
                this.RangeMaxes = new double[] { 50, 80, 120, 999};
            }
            else if (varType == SpecialVarType.PercentMinority)
            {
                this.RangeLabels = new string[] { "< 10%", "10% < 20%", "20% < 50%", "50% < 80%", "80% - 100%" };
                this.RangeMins = new double[] { 0, 10, 20, 50, 80 };
                this.RangeMaxes = new double[] { 10, 20, 50, 80, 100 };
            }
            else if (varType == SpecialVarType.IncomeCategory)
            {
                this.RangeLabels = new string[] { "Low", "Moderate", "Middle", "Upper" };
                // Income category values are the codes 1 to 4, so each bin holds exactly one code
                // below its exclusive maximum.
                this.RangeMins = new double[] { 1, 2, 3, 4 };
                this.RangeMaxes = new double[] { 2, 3, 4, 5 };
            }
            else
            {
                // Unknown and any other type get empty arrays.
                // RestoreDefaultRangeLabelsOnLegendTab returns on Length 0, and the index guard in
                // UpdateCustomRange turns every bin into a placeholder.
                this.RangeLabels = new string[] { };
                this.RangeMins = new double[] { };
                this.RangeMaxes = new double[] { };
            }
        }
    }

    internal static class DefaultRangeManager
    {
        /// <summary>
        /// Overwrites the caller's values only for the three special types; for Unknown, binCount
        /// and distributionMethod pass through unchanged. Every special type gets EqualRange, the
        /// distribution that UpdateCustomRangeIfRequired looks for before replacing bin bounds. The
        /// counts match GetDefaultBinCount and the CustomRangeSettings array lengths.
        /// </summary>
        internal static void SetDefaultRange(bool isOverlay, ref int binCount, ref DistributionMethod distributionMethod)
        {
            SpecialVarType varType = SpecialVarType.Unknown;
            if(isOverlay)
            {
                varType = GetSpecialVarTypeOverlay();
            }
            else
            {
                varType = GetSpecialVarTypeRange();
            }

            if (varType == SpecialVarType.IncomeAsPercentofMSAMedian)
            {
                binCount = 4;
                distributionMethod = DistributionMethod.EqualRange;
            }
            else if (varType == SpecialVarType.PercentMinority)
            {
                binCount = 5;
                distributionMethod = DistributionMethod.EqualRange;
            }
            else if (varType == SpecialVarType.IncomeCategory)
            {
                binCount = 4;
                distributionMethod = DistributionMethod.EqualRange;
            }
        }

        /// <summary>
        /// An empty string and 0 mean "not yet captured". Each value is captured once, on the first
        /// Update call that sees it set, and is never overwritten afterwards, so later "Custom"
        /// overrides are not remembered as the default.
        /// </summary>
        private static string _defaultRangeDistributionMethod = string.Empty;
        private static int _defaultRangeNumRanges = 0;
        private static string _defaultOverlayDistributionMethod = string.Empty;
        private static int _defaultOverlayNumRanges = 0;
        
        /// <summary>
        /// Example: if the overlay default was 7 ranges and "% Minority" is selected, the settings
        /// become "Custom" with 5 ranges; selecting a non-special variable later restores the
        /// captured 7 and the captured method.
        /// </summary>
        internal static void UpdateDefaltOverlayThemeSettingForSpecialVars()
        {
            OverlayThemeChangeSettings s = ThemeManager.Instance.DefaultOverlayThemeChangeSettings;
            // Capture has to run before the overwrite below; otherwise a first call made while a
            // special variable is selected would record "Custom" as the default.
            if (_defaultOverlayDistributionMethod.Length == 0)
            {
                _defaultOverlayDistributionMethod = s.DistributionMethod;
            }
            if (_defaultOverlayNumRanges == 0)
            {
                _defaultOverlayNumRanges = s.NumRanges;
            }

            SpecialVarType varType = GetSpecialVarTypeOverlay();

            if (varType == SpecialVarType.Unknown)
            {
                s.DistributionMethod = _defaultOverlayDistributionMethod;
                s.NumRanges = _defaultOverlayNumRanges;
            }
            else
            {
                s.DistributionMethod = "Custom";
                // PercentMinority has five bins; the two income types have four.
                s.NumRanges = (varType == SpecialVarType.PercentMinority) ? 5 : 4;    
            }
        }
        /// <summary>
        /// Same capture-then-override sequence as the overlay version, applied to the range theme
        /// defaults; NumRanges goes through Convert.ToInt32 when it is captured into the int field.
        /// </summary>
        internal static void UpdateDefaltRangeThemeSettingForSpecialVars()
        {
            SpecialVarType varType = GetSpecialVarTypeRange();

            RangeThemeChangeSettings s = ThemeManager.Instance.DefaultRangeThemeChangeSettings;
            if (_defaultRangeDistributionMethod.Length == 0)
            {
                _defaultRangeDistributionMethod = s.DistributionMethod;
            }
            if (_defaultRangeNumRanges == 0)
            {
                _defaultRangeNumRanges = Convert.ToInt32(s.NumRanges);
            }

            if (varType == SpecialVarType.Unknown)
            {
                s.DistributionMethod = _defaultRangeDistributionMethod;
                s.NumRanges = _defaultRangeNumRanges;
            }
            else
            {
                s.DistributionMethod = "Custom";
                s.NumRanges = (varType == SpecialVarType.PercentMinority) ? 5 : 4;
            }
        }
        /// <summary>
        /// Leaves the theme untouched unless its bin count equals the expected count for the
        /// selected variable, for example 5 bins for "% Minority". Only an EqualRange theme then
        /// gets the custom bounds and labels.
        /// </summary>
        internal static void UpdateCustomRangeIfRequired(ModifyRangedTheme modifyRangedThemeDlg, bool isFromAA)
        {
            if (modifyRangedThemeDlg.rangedTheme.Bins.Count != GetDefaultBinCount(false))
            {
                return;
            }
            // Reset first so the range label stays hidden unless the EqualRange branch finds a
            // special variable.
            modifyRangedThemeDlg.RangeThemeFrame.ShowRangeLabel = false;
            if ((modifyRangedThemeDlg.rangedTheme.Distribution == DistributionMethod.EqualRange))
            {
                SpecialVarType varType = GetSpecialVarTypeRange();
                UpdateCustomRange(varType, modifyRangedThemeDlg.rangedTheme.Bins, modifyRangedThemeDlg.RangeThemeFrame);
                if (varType != SpecialVarType.Unknown)
                {
                    modifyRangedThemeDlg.RangeThemeFrame.ShowRangeLabel = true;
                }
            }
        }
        internal static void UpdateCustomRangeIfRequiredOverlay(ModifyOverlayTheme modifyThematicOverLayThemeDlg, bool isFromAA)
        {
            if (modifyThematicOverLayThemeDlg.overlayTheme.Bins.Count != GetDefaultBinCount(true))
            {
                return;
            }
            modifyThematicOverLayThemeDlg.OverlayThemeFrame.ShowRangeLabel = false;
            if ((modifyThematicOverLayThemeDlg.overlayTheme.Distribution == DistributionMethod.EqualRange))
            {
                SpecialVarType varType = GetSpecialVarTypeOverlay();
                UpdateCustomRange(varType, modifyThematicOverLayThemeDlg.overlayTheme.Bins, modifyThematicOverLayThemeDlg.OverlayThemeFrame);
                if (varType != SpecialVarType.Unknown)
                {
                    modifyThematicOverLayThemeDlg.OverlayThemeFrame.ShowRangeLabel = true;
                }
            }
        }
        /// <summary>
        /// Clears the frame's bin list and adds exactly one entry per theme bin, keeping the two in
        /// step. Example: for PercentMinority with 5 bins, bin 2 gets Min 20, Max 50 and legend
        /// text "20% &lt; 50%". Bins past the label count keep their bounds and get the "0 to 0"
        /// placeholder, so with Unknown every bin becomes "0 to 0".
        /// </summary>
        private static void UpdateCustomRange(SpecialVarType varType, IModifierThemeBins bins, LegendsFrameThemeSettings settings)
        {
            CustomRangeSettings s = new CustomRangeSettings(varType);
            string[] labels = s.RangeLabels;
            double[] mins = s.RangeMins;
            double[] maxes = s.RangeMaxes;
           
            settings.Bin.Clear();
            for (int i = 0; i < bins.Count; i++)
            {
                if (i < labels.Length)
                {
                    bins[i].Min = mins[i];
                    bins[i].Max = maxes[i];
                    bins[i].LegendRow.Text = labels[i];
                    settings.Bin.Add(labels[i]);
                }
                else
                {
                    settings.Bin.Add("0 to 0");
                }
            }
        }
       
        /// <summary>
        /// No selected range variable counts as Unknown, so callers never have to check for that
        /// themselves.
        /// </summary>
        internal static SpecialVarType GetSpecialVarTypeRange()
        {
            if (CurrentDemogVars.DemogVars == null)
            {
                return SpecialVarType.Unknown;
            }
            return GetSpecialVarType(CurrentDemogVars.DemogVars.VarName);
        }
        internal static SpecialVarType GetSpecialVarTypeOverlay()
        {
            if (CurrentOverlayDemogVars.DemogVars == null)
            {
                return SpecialVarType.Unknown;

            }
            return GetSpecialVarType(CurrentOverlayDemogVars.DemogVars.VarName);
        }
        /// <summary>
        /// Matching is exact apart from case; any other name gives Unknown. The same three names
        /// appear in GetDefaultBinCount, and both must change together.
        /// </summary>
        internal static SpecialVarType GetSpecialVarType(string varName)
        {   
            SpecialVarType varType = SpecialVarType.Unknown;
            if (varName.Equals("Income as % of MSA Median", StringComparison.OrdinalIgnoreCase))
            {
                varType=SpecialVarType.IncomeAsPercentofMSAMedian;
            }
            else if (varName.Equals("% Minority", StringComparison.OrdinalIgnoreCase))
            {
                varType = SpecialVarType.PercentMinority;
            }
            else if (varName.Equals("Income Category", StringComparison.OrdinalIgnoreCase))
            {
                varType = SpecialVarType.IncomeCategory;
            }
            return varType;
        }

        /// <summary>
        /// The parameter is passed by ref so the caller's field receives the new Button. The button
        /// starts hidden; UpdateRestoreButtonRange or UpdateRestoreButtonOverlay decides when it
        /// shows. Each click runs the supplied task.
        /// </summary>
        internal static void SetupRestoreButton(ref Button btnRestoreDefaultRange, TabPage tabPage1, DefaultRangeTask task)
        {
            btnRestoreDefaultRange = new Button();
            btnRestoreDefaultRange.Location = new Point(160, 374);
            btnRestoreDefaultRange.Name = "btnRestoreDefaultRange";
            btnRestoreDefaultRange.Size = new Size(149, 23);
            btnRestoreDefaultRange.TabIndex = 8;
            btnRestoreDefaultRange.Text = "Restore Default Ranges";
            btnRestoreDefaultRange.UseVisualStyleBackColor = true;
            btnRestoreDefaultRange.Visible = false;
            btnRestoreDefaultRange.Click += (sender, e) =>
            {
                task();
            };
            tabPage1.Controls.Add(btnRestoreDefaultRange);
            // Child index 0 puts the button at the front of the tab page's z-order, so it is drawn
            // above overlapping controls.
            tabPage1.Controls.SetChildIndex(btnRestoreDefaultRange, 0);
        }
        /// <summary>
        /// The button is visible only while a special range variable is selected.
        /// </summary>
        internal static void UpdateRestoreButtonRange(Button btnRestoreDefaultRange, CheckBox checkUseCustomRangeLabels)
        {
            bool isVisible = GetSpecialVarTypeRange() != SpecialVarType.Unknown;

            btnRestoreDefaultRange.Visible = isVisible;
        }
        /// <summary>
        /// Overlay counterpart: visibility follows the overlay variable instead.
        /// </summary>
        internal static void UpdateRestoreButtonOverlay(Button btnRestoreDefaultRange, CheckBox checkUseCustomRangeLabels)
        {
            bool isVisible = GetSpecialVarTypeOverlay() != SpecialVarType.Unknown;

            btnRestoreDefaultRange.Visible = isVisible;
        }

        /// <summary>
        /// Runs the task only for non-EqualRange distributions, the opposite of the distribution
        /// that special-variable defaults use.
        /// </summary>
        internal static void AvoidIfDefaultRange(DistributionMethod distribution, DefaultRangeTask task)
        {
            if (distribution != DistributionMethod.EqualRange)
            {
                task();
            }
        }
        /// <summary>
        /// Runs the task only when no special variable is selected on the chosen side;
        /// AllowIfDefaultRangeVariables below is its exact complement.
        /// </summary>
        internal static void AvoidIfDefaultRangeVariables(bool isOverlay, DefaultRangeTask task)
        {
            SpecialVarType varType = SpecialVarType.Unknown;
            if (isOverlay)
            {
                varType = GetSpecialVarTypeOverlay();
            }
            else
            {
                varType = GetSpecialVarTypeRange();
            }

            if (varType == SpecialVarType.Unknown)
            {
                task();
            }
        }
        internal static void AllowIfDefaultRangeVariables(bool isOverlay, DefaultRangeTask task)
        {
            SpecialVarType varType = SpecialVarType.Unknown;
            if (isOverlay)
            {
                varType = GetSpecialVarTypeOverlay();
            }
            else
            {
                varType = GetSpecialVarTypeRange();
            }

            if (varType != SpecialVarType.Unknown)
            {
                task();
            }
        }

        internal static void RestoreDefaultRangeLabelsOnLegendTabRange(MapInfo.Windows.Controls.ModifyThemeLegendControl modifyThemeLegendControl1)
        {
            SpecialVarType varType = GetSpecialVarTypeRange();
            if (varType == SpecialVarType.Unknown)
            {
                return;
            }
            RestoreDefaultRangeLabelsOnLegendTab(varType, modifyThemeLegendControl1);
        }
        internal static void RestoreDefaultRangeLabelsOnLegendTabOverlay(MapInfo.Windows.Controls.ModifyThemeLegendControl modifyThemeLegendControl1)
        {
            SpecialVarType varType = GetSpecialVarTypeOverlay();
            if (varType == SpecialVarType.Unknown)
            {
                return;
            }
            RestoreDefaultRangeLabelsOnLegendTab(varType, modifyThemeLegendControl1);
        }
        /// <summary>
        /// Finds the legend list and the label text box by name anywhere under the control. Each
        /// fixed label is written by selecting a list item and setting its text through both the
        /// list and the text box. Any exception ends the method silently.
        /// </summary>
        private static void RestoreDefaultRangeLabelsOnLegendTab(SpecialVarType varType,MapInfo.Windows.Controls.ModifyThemeLegendControl modifyThemeLegendControl1)
        {
            try
            {
                Control[] ctrls1 = modifyThemeLegendControl1.Controls.Find("listBoxLabels", true);
                Control[] ctrls3 = modifyThemeLegendControl1.Controls.Find("textBoxSelectedLabel", true);

                CustomRangeSettings s = new CustomRangeSettings(varType);
                if (s.RangeLabels.Length == 0)
                {
                    return;
                }
                // If either named control is missing, the labels are left unchanged.
                if ((ctrls1.Length == 0) || (ctrls3.Length == 0))
                {
                    return;
                }
                MapInfo.Windows.Controls.ListBox listBoxLabels = ctrls1[0] as MapInfo.Windows.Controls.ListBox;
                MapInfo.Windows.Controls.TextBox textBoxSelectedLabel = ctrls3[0] as MapInfo.Windows.Controls.TextBox;

                int selectedIndex = listBoxLabels.SelectedIndex;
                listBoxLabels.SelectedIndex = 0;
                listBoxLabels.Text = string.Empty;
                textBoxSelectedLabel.Text = string.Empty;

                // The list is ordered opposite to the bins: label i goes to item Count-1-i. With 5
                // items, i = 0 writes "< 10%" into item 4, the bottom row.
                for (int i = 0; i < listBoxLabels.Items.Count; i++)
                {
                    listBoxLabels.SelectedIndex = listBoxLabels.Items.Count - i - 1;
                    listBoxLabels.Text = s.RangeLabels[i];
                    textBoxSelectedLabel.Text = string.Empty;
                    textBoxSelectedLabel.Text = s.RangeLabels[i];
                }
                // Puts back the user's earlier selection if it still exists, and otherwise falls
                // back to the first item.
                if (selectedIndex < listBoxLabels.Items.Count)
                {
                    listBoxLabels.SelectedIndex = selectedIndex;
                }
                else
                {
                    listBoxLabels.SelectedIndex = 0;
                }
            }
            catch
            {
            }
        }
        /// <summary>
        /// Rewrites each legend label as "min to max" from the current bin bounds, using the same
        /// reversed order. Then it unchecks the custom-labels box, because the labels are no longer
        /// the special-variable ones. If a named control is not found, indexing [0] throws and the
        /// error is logged, so nothing is rethrown.
        /// </summary>
        internal static void UpdateRangeLabelsOnLegendTab(DistributionMethod distributionMethod, IModifierThemeBins bins, MapInfo.Windows.Controls.ModifyThemeLegendControl modifyThemeLegendControl1, CheckBox checkUseCustomRangeLabels)
        {
            try
            {
                Control[] ctrls1 = modifyThemeLegendControl1.Controls.Find("listBoxLabels", true);
                Control[] ctrls3 = modifyThemeLegendControl1.Controls.Find("textBoxSelectedLabel", true);
                MapInfo.Windows.Controls.ListBox listBoxLabels = ctrls1[0] as MapInfo.Windows.Controls.ListBox;
                MapInfo.Windows.Controls.TextBox textBoxSelectedLabel = ctrls3[0] as MapInfo.Windows.Controls.TextBox;
                int selectedIndex= listBoxLabels.SelectedIndex;
                listBoxLabels.SelectedIndex = 0;
                listBoxLabels.Text = string.Empty;
                textBoxSelectedLabel.Text = string.Empty;

                for (int i = 0; i < bins.Count; i++)
                {
                    listBoxLabels.SelectedIndex = bins.Count - i-1;
                    // Example: bin 0 with Min 0 and Max 10 produces "0 to 10" on the last list
                    // item.
                    listBoxLabels.Text = string.Format("{0} to {1}", bins[i].Min, bins[i].Max);
                    textBoxSelectedLabel.Text = string.Format("{0} to {1}", bins[i].Min, bins[i].Max);
                }
                if (selectedIndex < listBoxLabels.Items.Count)
                {
                    listBoxLabels.SelectedIndex = selectedIndex;
                }
                else
                {
                    listBoxLabels.SelectedIndex = 0;
                }
                checkUseCustomRangeLabels.Checked = false;
            }
            catch (Exception ex )
            {
                Logger.Write("Error in  DefaultRangeManager.UpdateRangeLabelsOnLegendTab(): " + ex.Message);
            }
        }
       
        /// <summary>
        /// Looks only at the range-side variable, never the overlay one.
        /// </summary>
        internal static bool IsSpecialVariable()
        {
            if (GetSpecialVarTypeRange()==SpecialVarType.Unknown)
            {
                return false;
            }
            return true;
        }

       
        /// <summary>
        /// Gives the fixed bin count for the selected variable by name, or 0 for any other name,
        /// and must stay aligned with CustomRangeSettings. The decimal result is compared against
        /// the theme's bin count in the UpdateCustomRangeIfRequired methods.
        /// </summary>
        private static decimal GetDefaultBinCount(bool isOverlay)
        {
            string varName = string.Empty;
            if(isOverlay)
            {
                varName=CurrentOverlayDemogVars.DemogVars.VarName;
            }else
            {
                varName=CurrentDemogVars.DemogVars.VarName;
            }
            if (varName.Equals("Income as % of MSA Median", StringComparison.OrdinalIgnoreCase))
            {
                return 4;
            }
            else if (varName.Equals("% Minority", StringComparison.OrdinalIgnoreCase))
            {
                return 5;
            }
            else if (varName.Equals("Income Category", StringComparison.OrdinalIgnoreCase))
            {
                return 4;
            }
            else
            {
                return 0;
            }
        }


    }
}
