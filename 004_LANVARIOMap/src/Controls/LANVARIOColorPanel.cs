using System.Windows.Forms;
using MapInfo.Styles;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Colour picker dialog. Callers preset colorListBox1.SelectedColor, show the dialog and read
    /// the colour back after OK.
    /// </summary>
    public partial class LANVARIOColorPanel : Form
    {
        public LANVARIOColorPanel()
        {
            InitializeComponent();
            this.ShowIcon = false;
        }

        /// <summary>
        /// The fill built by the caller from the picked colour.
        /// </summary>
        public SimpleInterior FillStyle { get; set; }
    }
}
