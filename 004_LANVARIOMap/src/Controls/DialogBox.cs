using System;
using System.Globalization;
using System.Windows.Forms;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Reminder shown before a dot density layer is chosen. MapConfigSettingForm shows it when
    /// the user setting "DT" holds no date, or a date three months or more in the past; OK stores
    /// today's date there, so the reminder comes back three months later.
    /// </summary>
    public partial class DialogBox : Form
    {
        /// <summary>
        /// The user setting key that holds the date the reminder was last confirmed.
        /// </summary>
        private const string ReminderSettingKey = "DT";

        public DialogBox()
        {
            InitializeComponent();
            this.ShowIcon = false;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            try
            {
                // Written in the fixed culture that MapConfigSettingForm parses it with.
                string today = DateTime.Now.Date.ToString("d", new CultureInfo(ConstantHelper.DEFAULTCURRENTCULTURE));
                SQLDBManager.Instance.SaveUsersSettings(today, MapState.CurrentUser.Id, ReminderSettingKey, string.Empty, 0);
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
    }
}
