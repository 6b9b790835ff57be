using System;
using System.Windows.Forms;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Confirmation shown before a batch of maps is exported. IsOk tells the caller whether the
    /// user went on. With "Do not show this message again" checked, OK stores
    /// "&lt;kind of maps&gt;:True" under the given user setting key ("AEXPORT", "TEXPORT", "GEXPORT"
    /// or "BEXPORT"); MapControl.Export reads the part before ':' and skips the warning when it
    /// names the current kind of batch.
    /// </summary>
    public partial class WarnigForm : Form
    {
        private readonly string _settingKey;

        public WarnigForm(string message, string settingKey)
        {
            InitializeComponent();
            this.ShowIcon = false;
            this.lblMessage.Text = message;
            _settingKey = settingKey;
        }

        /// <summary>
        /// True once the user pressed OK.
        /// </summary>
        public bool IsOk { get; set; }

        /// <summary>
        /// The kind of maps a key stands for, in the words MapControl.Export compares with.
        /// </summary>
        private static string MapKindOf(string settingKey)
        {
            switch (string.IsNullOrEmpty(settingKey) ? ' ' : settingKey[0])
            {
                case 'A': return "Assessment Area Maps";
                case 'T': return "Time Interval Maps";
                case 'G': return "Grid Atlas Maps";
                case 'B': return "Location Maps";
                default: return string.Empty;
            }
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            IsOk = true;
            try
            {
                if (chkDoNotShow.Checked)
                {
                    SQLDBManager.Instance.SaveUsersSettings(MapKindOf(_settingKey) + ":" + true, MapState.CurrentUser.Id, _settingKey, string.Empty, 0);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            IsOk = false;
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
    }
}
