using System.ComponentModel;
using System.Windows.Forms;

namespace LANVARIO.Map.View
{
    /// <summary>
    /// A small wait panel: a caption above a progress bar. Callers show it in front of a form,
    /// step Value from 0 to 100 while they work and hide it again.
    /// </summary>
    public partial class ProgressBar : UserControl
    {
        public ProgressBar()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The caption shown above the bar, e.g. "Loading  Layer Preferences. Please wait...".
        /// </summary>
        [Browsable(true)]
        public string ProgressBarText
        {
            get { return this.lblProgress.Text; }
            set { this.lblProgress.Text = value; }
        }

        /// <summary>
        /// The bar position, 0 to 100.
        /// </summary>
        [Browsable(true)]
        public int Value
        {
            get { return this.progressBarValue.Value; }
            set
            {
                this.progressBarValue.Value = value;
                // The bar is repainted at once, because callers update it from the UI thread while
                // the work runs and no paint message is handled in between.
                this.progressBarValue.Refresh();
            }
        }
    }
}
