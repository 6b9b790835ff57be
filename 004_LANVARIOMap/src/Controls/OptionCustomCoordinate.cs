using System;
using System.Windows.Forms;
using LANVARIO.Map.Manager;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// The custom coordinates dialog of the map's options menu. It hosts the shared
    /// CustomCoordinate panel of ThemeManager (the same one Layer Preferences shows), so file
    /// edits made here are saved as OptionMenu edits.
    /// </summary>
    public partial class OptionCustomCoordinate : Form
    {
        private readonly MapControl _mapControl;

        public OptionCustomCoordinate(MapControl mapControl)
        {
            InitializeComponent();
            this.ShowIcon = false;
            _mapControl = mapControl;
        }

        /// <summary>
        /// The panel is a single shared control, so it is taken into this dialog each time the
        /// dialog is shown, with its file list read again.
        /// </summary>
        protected override void OnVisibleChanged(EventArgs e)
        {
            if (this.Visible)
            {
                ThemeManager.Instance.custCoordApplyPrefrence = CustomCoordinateApplyPrefrence.OptionMenu;
                if (ThemeManager.Instance.custCoord == null)
                {
                    ThemeManager.Instance.custCoord = new CustomCoordinate(_mapControl);
                }
                ThemeManager.Instance.custCoord.PopulateCoordinateFile();
                this.panelDisplay.Controls.Clear();
                this.panelDisplay.Controls.Add(ThemeManager.Instance.custCoord);
            }
            base.OnVisibleChanged(e);
        }
    }
}
