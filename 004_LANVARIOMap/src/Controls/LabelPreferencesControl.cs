/*
 * Hosts five MapInfo label-source editors, one per tab, and binds them all to a single label
 * source. Assign Map before LabelSource: the LabelSource setter passes the map and source to the
 * editors only when a map is already set, and setting Map later does not repeat that setup.
 */
using System.ComponentModel;
using System.Windows.Forms;

using MapInfo.Mapping;

namespace LANVARIO.Map.Controls
{
    public partial class LabelPreferencesControl : UserControl
    {
        private MapInfo.Mapping.Map _map;
        private LabelSource _labelSource;
        public LabelPreferencesControl()
        {
            InitializeComponent();
            // Must follow InitializeComponent, since it edits child controls created there.
            InitializeControls();
        }

        private void InitializeControls()
        {
            // Hides parts of the rules editor by removing child controls by Name; RemoveByKey does
            // nothing when no child has that key.
            this.labelSourceRulesControl1.Controls.RemoveByKey("labelTextHelp");
            this.labelSourceRulesControl1.Controls.RemoveByKey("textBoxTieBreaker");
            this.labelSourceRulesControl1.Controls.RemoveByKey("buttonSet1");
            this.labelSourceRulesControl1.Controls.RemoveByKey("labelExpression");
            this.labelSourceRulesControl1.Controls.RemoveByKey("textBoxPriority");
            this.labelSourceRulesControl1.Controls.RemoveByKey("buttonSet2");
        }

        [Browsable(false)]
        public MapInfo.Mapping.Map Map
        {
            get { return _map; }
            set { _map = value; }
        }

        [Browsable(false)]
        public LabelSource LabelSource
        {
            get { return _labelSource; }
            set { 
                _labelSource = value;
                // With no map, the source is stored but the editors stay unbound.
                if (_map != null)
                {
                    // Each editor receives the map before its Setup call.
                    labelSourceVisibilityControl1.Map = _map;
                    labelSourceVisibilityControl1.Setup(value);

                    labelSourceAutolabelControl1.Map = _map;
                    labelSourceAutolabelControl1.Setup(value);

                    labelSourceStyleControl1.Map = _map;
                    labelSourceStyleControl1.Setup(value);

                    labelSourcePositionControl1.Map = _map;
                    labelSourcePositionControl1.Setup(value);

                    labelSourceRulesControl1.Map = _map;
                    labelSourceRulesControl1.Setup(value);
                }
            }
        }
    }
}
