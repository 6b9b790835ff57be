using System;
using System.ComponentModel;
using System.Windows.Forms;
using LANVARIO.Map.Entities;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Dialog around LayerVisibilityControl for one layer of a map: LayerOptions fills the
    /// control and, read back after OK, carries the edited visibility, zoom range, style and
    /// label options.
    /// </summary>
    public partial class LayerOptionsDialog : Form
    {
        private LayerOptions _layerOptions;

        public LayerOptionsDialog(MapInfo.Mapping.Map map)
        {
            InitializeComponent();
            this.ShowIcon = false;
            this.layerVisibilityControl1.Map = map;
        }

        [Browsable(false)]
        public LayerOptions LayerOptions
        {
            get { return _layerOptions; }
            set
            {
                _layerOptions = value;
                this.Text = "Layer Options - " + value.LayerName;
                // The unit goes in before the range, so the range is shown in it.
                this.layerVisibilityControl1.ZoomDistanceUnit = value.ZoomDistanceUnit;
                this.layerVisibilityControl1.VisibilityChecked = value.LayerEnabled;
                this.layerVisibilityControl1.VisibleRange = value.VisibleRange;
                this.layerVisibilityControl1.VisibleRangeChecked = value.VisibleRangeEnabled;
                this.layerVisibilityControl1.LayerStyle = value.LayerStyle;
                this.layerVisibilityControl1.LabelSource = value.LabelSource;
            }
        }

        /// <summary>
        /// OK copies the control's values into the options before the dialog closes.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            _layerOptions.LayerEnabled = this.layerVisibilityControl1.VisibilityChecked;
            _layerOptions.VisibleRangeEnabled = this.layerVisibilityControl1.VisibleRangeChecked;
            _layerOptions.VisibleRange = this.layerVisibilityControl1.VisibleRange;
            _layerOptions.LayerStyleType = this.layerVisibilityControl1.LayerStyleType;
            _layerOptions.LayerStyle = this.layerVisibilityControl1.LayerStyle;
            _layerOptions.LabelOption = this.layerVisibilityControl1.LabelOption;
            _layerOptions.LabelSource = this.layerVisibilityControl1.LabelSource;
        }
    }
}
