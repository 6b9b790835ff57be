using System;
using System.Windows.Forms;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Premium mapping panel for assessment area maps: a print/export link and the check box
    /// that takes the tracts outside the assessment area into the map. MapControl handles both
    /// events.
    /// </summary>
    public partial class PMMAssessmentAreaMap : UserControl
    {
        public PMMAssessmentAreaMap()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Raised by the Print/Export link.
        /// </summary>
        public event PMMGridAtlasMaps.PrintDialogDelegate PrintDialogClicked;

        /// <summary>
        /// Raised whenever the tract check box changes; the sender is the check box.
        /// </summary>
        public event EventHandler TractChecked;

        /// <summary>
        /// The "include tracts outside the assessment area" check box.
        /// </summary>
        public CheckBox CheckBoxTract
        {
            get { return this.chkTract; }
        }

        private void linkPrintExport_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            if (PrintDialogClicked != null)
            {
                PrintDialogClicked(sender, e);
            }
        }

        private void chkTract_CheckedChanged(object sender, EventArgs e)
        {
            if (TractChecked != null)
            {
                TractChecked(sender, e);
            }
        }
    }
}
