using System.ComponentModel;
using System.Windows.Forms;
using MapInfo.Mapping;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Dialog around LabelPreferencesControl: the caller sets LabelSource, shows the dialog and,
    /// after OK, reads LabelSource back.
    /// </summary>
    public partial class LabelPreferencesDialog : Form
    {
        public LabelPreferencesDialog(MapInfo.Mapping.Map map)
        {
            InitializeComponent();
            this.ShowIcon = false;
            // The control sets its tabs up only when its map is known, so the map goes in first.
            this.labelPreferencesControl1.Map = map;
        }

        [Browsable(false)]
        public LabelSource LabelSource
        {
            get { return this.labelPreferencesControl1.LabelSource; }
            set { this.labelPreferencesControl1.LabelSource = value; }
        }
    }
}
