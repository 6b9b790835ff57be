/*
 * Defines a borderless, disabled, almost transparent form (opacity 0.02) that shows a wait cursor,
 * has no control box, icon or taskbar entry and uses a manual start position; the constructor only
 * runs this layout setup and hides the icon.
 */
using System.Windows.Forms;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Summary description for frmHideMainForm.
    /// </summary>
    public partial class frmHideMainForm : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components = null;

        public frmHideMainForm()
        {
            InitializeComponent();
            this.ShowIcon = false;
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The component container is disposed only on explicit disposal, before the base form
            // releases its own resources.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            //
            // frmHideMainForm
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(292, 266);
            this.ControlBox = false;
            this.Enabled = false;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmHideMainForm";
            this.Opacity = 0.02;
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.UseWaitCursor = true;
            this.ResumeLayout(false);
        }
        #endregion
        #endregion
    }
}
