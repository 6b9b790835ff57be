/*
 * Builds a modal dialog that stores the choices for the next range or overlay theme. The
 * constructor picks one of the two settings objects by theme type and creates it from the map
 * configuration the first time. It then copies that object into the controls through ShowSettings.
 * OK copies the controls back into the same shared object, so later dialogs and theme builds see
 * the new values. Cancel closes without writing, so the stored object keeps the values it had when
 * the dialog opened.
 */
using System;
using System.Windows.Forms;
using LANVARIO.Map.Manager;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// The "change display settings" dialog of thematic shading (ThemeType.Range) and thematic
    /// overlay (ThemeType.Overlay): distribution method, number of ranges, empty ranges and
    /// rounding of the range theme that the next apply builds. The dialog edits
    /// ThemeManager.DefaultRangeThemeChangeSettings or DefaultOverlayThemeChangeSettings. When
    /// those are not set yet, building the dialog sets them from the map configuration's
    /// defaults (MapControl.DefaultRangeThemeSettings or DefaultOverlayThemeSettings), so callers
    /// also build it just to reset them. OK writes the dialog back into them.
    /// </summary>
    public partial class ModifyRange_OverLaySettings : Form
    {
        private readonly ThemeType _themeType;

        /// <summary>
        /// The Overlay branch and the shading branch do the same steps on different settings
        /// objects. Any other ThemeType value takes the shading branch.
        /// </summary>
        public ModifyRange_OverLaySettings(ThemeType themeType)
        {
            InitializeComponent();
            this.ShowIcon = false;
            _themeType = themeType;
            MapControl mapControl = ThemeManager.Instance.MapControl;

            if (themeType == ThemeType.Overlay)
            {
                this.Text = "Thematic Overlay Display Settings";
                // The defaults are copied only while the shared object is null. Once it exists,
                // each later dialog shows the last values saved by OK, not the configuration
                // defaults.
                if (ThemeManager.Instance.DefaultOverlayThemeChangeSettings == null)
                {
                    OverlayThemeChangeSettings defaults = new OverlayThemeChangeSettings();
                    defaults.DistributionMethod = mapControl.DefaultOverlayThemeSettings.Method;
                    defaults.NumRanges = mapControl.DefaultOverlayThemeSettings.NumberOfRanges;
                    defaults.AllowEmptyRanges = mapControl.DefaultOverlayThemeSettings.AllowEmptyRanges;
                    defaults.Rounding = mapControl.DefaultOverlayThemeSettings.RoundRangeValues;
                    // The settings hold RoundBy as a decimal, which ShowSettings gives to a
                    // NumericUpDown.
                    defaults.RoundBy = Convert.ToDecimal(mapControl.DefaultOverlayThemeSettings.RoundBy);
                    ThemeManager.Instance.DefaultOverlayThemeChangeSettings = defaults;
                }
                OverlayThemeChangeSettings settings = ThemeManager.Instance.DefaultOverlayThemeChangeSettings;
                // The overlay and shading objects are separate, so changing one theme type's
                // choices never alters the other's.
                ShowSettings(settings.DistributionMethod, settings.NumRanges, settings.AllowEmptyRanges, settings.Rounding, settings.RoundBy);
            }
            else
            {
                this.Text = "Thematic Shading Display Settings";
                if (ThemeManager.Instance.DefaultRangeThemeChangeSettings == null)
                {
                    RangeThemeChangeSettings defaults = new RangeThemeChangeSettings();
                    defaults.DistributionMethod = mapControl.DefaultRangeThemeSettings.Method;
                    defaults.NumRanges = mapControl.DefaultRangeThemeSettings.NumberOfRanges;
                    defaults.AllowEmptyRanges = mapControl.DefaultRangeThemeSettings.AllowEmptyRanges;
                    defaults.Rounding = mapControl.DefaultRangeThemeSettings.RoundRangeValues;
                    defaults.RoundBy = Convert.ToDecimal(mapControl.DefaultRangeThemeSettings.RoundBy);
                    ThemeManager.Instance.DefaultRangeThemeChangeSettings = defaults;
                }
                RangeThemeChangeSettings settings = ThemeManager.Instance.DefaultRangeThemeChangeSettings;
                ShowSettings(settings.DistributionMethod, settings.NumRanges, settings.AllowEmptyRanges, settings.Rounding, settings.RoundBy);
            }
        }

        /// <summary>
        /// The method is shown by its name, e.g. "Equal Ranges"; a name the list lacks leaves the
        /// list without a selection, and OK then keeps the stored name.
        /// </summary>
        private void ShowSettings(string distributionMethod, decimal numRanges, bool allowEmptyRanges, bool rounding, decimal roundBy)
        {
            this.cmbDistributionMethod.SelectedItem = distributionMethod;
            // NumericUpDown throws ArgumentOutOfRangeException when a stored value lies outside
            // the control's Minimum and Maximum.
            this.numericUpDownRangeCount.Value = numRanges;
            this.chkAllowEmptyRange.Checked = allowEmptyRanges;
            this.chkRoundBy.Checked = rounding;
            this.numericUpDownRoundBy.Value = roundBy;
            // Setting Checked runs chkRoundBy_CheckedChanged only when the value actually changes.
            // The enabled state is therefore set here as well.
            this.numericUpDownRoundBy.Enabled = rounding;
        }

        private void chkRoundBy_CheckedChanged(object sender, EventArgs e)
        {
            this.numericUpDownRoundBy.Enabled = this.chkRoundBy.Checked;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            // This is null when ShowSettings found no matching list item and the user chose none.
            string distributionMethod = this.cmbDistributionMethod.SelectedItem as string;
            if (_themeType == ThemeType.Overlay)
            {
                // The constructor has already made sure this object exists.
                OverlayThemeChangeSettings settings = ThemeManager.Instance.DefaultOverlayThemeChangeSettings;
                if (distributionMethod != null)
                {
                    settings.DistributionMethod = distributionMethod;
                }
                // The overlay settings are given the count as an int, while the shading settings
                // below take the decimal unchanged.
                settings.NumRanges = Convert.ToInt32(this.numericUpDownRangeCount.Value);
                settings.AllowEmptyRanges = this.chkAllowEmptyRange.Checked;
                settings.Rounding = this.chkRoundBy.Checked;
                // The round-by value is saved even while rounding is unchecked, so the number
                // returns the next time the dialog opens.
                settings.RoundBy = this.numericUpDownRoundBy.Value;
            }
            else
            {
                RangeThemeChangeSettings settings = ThemeManager.Instance.DefaultRangeThemeChangeSettings;
                if (distributionMethod != null)
                {
                    settings.DistributionMethod = distributionMethod;
                }
                settings.NumRanges = this.numericUpDownRangeCount.Value;
                settings.AllowEmptyRanges = this.chkAllowEmptyRange.Checked;
                settings.Rounding = this.chkRoundBy.Checked;
                settings.RoundBy = this.numericUpDownRoundBy.Value;
            }
            // The caller sees OK only on this path. The stored settings have already been changed
            // by then.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // Nothing is written here, so the shared settings keep the values shown when the
            // dialog opened.
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
    }
}
