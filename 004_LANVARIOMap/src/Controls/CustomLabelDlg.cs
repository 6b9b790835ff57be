/*
 * Form that hosts one CustomLabelControl with OK and Cancel buttons. OK disables this form and the
 * map control, shows a progress bar, waits on the map, applies the label choices, refreshes the
 * check boxes and sets DialogResult to OK. Its finally block then re-enables everything, hides the
 * progress bar and closes the form. Cancel closes the form with DialogResult Cancel. Exceptions in
 * either handler are passed to the Enterprise Library policy named "ExceptionPolicy".
 */
namespace LANVARIO.Map.Controls
{
    using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
    using LANVARIO.Map.Manager;
    using System;
    using System.Windows.Forms;

    /// <summary>
    /// custom label dialog class
    /// </summary>
    public partial class CustomLabelDlg : System.Windows.Forms.Form
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="CustomLabelDlg" /> class.
        /// </summary>
        public CustomLabelDlg()
        {
            this.InitializeComponent();
            this.ShowIcon = false;
        }

        /// <summary>
        /// Cancel button click event.
        /// </summary>
        /// <param name="sender">sender object</param>
        /// <param name="e">event args</param>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            try
            {
                this.Close();
                this.DialogResult = DialogResult.Cancel;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // The finally block closes the form even if the try block failed.
                this.Close();
            }
        }

        /// <summary>
        /// Ok button click event.
        /// </summary>
        /// <param name="sender">sender object</param>
        /// <param name="e">event args</param>
        private void btnOk_Click(object sender, EventArgs e)
        {
            try
            {
                // Disabling the form and the map controls stops other clicks while the labels are
                // rebuilt; the finally block re-enables both even if ApplyChanges throws.
                this.Enabled = false;
                ThemeManager.Instance.MapControl.EnableDisableControls(false);
                ThemeManager.Instance.MapControl.ShowProgressBar();
                ThemeManager.Instance.MapControl.SetProgressBarValue(10);

                // WaitForResponse runs before the labels are applied; the progress bar moves
                // through 10, 40 and 100 around the two steps.
                ThemeManager.Instance.MapControl.WaitForResponse();

                this.customLabelControl1.ApplyChanges();

                ThemeManager.Instance.MapControl.SetProgressBarValue(40);

                this.customLabelControl1.UpdateDataLabelSettings();

                ThemeManager.Instance.MapControl.SetProgressBarValue(100);

                // DialogResult is set to OK only after both steps succeed; after an exception it
                // is not set here, and the finally block still closes the form.
                this.DialogResult = DialogResult.OK;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                this.Enabled = true;
                ThemeManager.Instance.MapControl.EnableDisableControls(true);
                ThemeManager.Instance.MapControl.HideProgressBar();
                this.Close();
            }
        }
    }
}
