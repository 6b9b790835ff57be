using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Custom view dialog: MapViewControl edits the centre and zoom of the map, and the two
    /// options choose whether the map's status shows the zoom or the cursor position. The
    /// caller reads MapViewControl and StatusDisplayType after OK.
    /// </summary>
    public partial class CustomViewDialog : Form
    {
        private MapInfo.Mapping.Map _map;

        public CustomViewDialog(MapInfo.Mapping.Map map)
        {
            InitializeComponent();
            this.ShowIcon = false;
            _map = map;
        }

        [Browsable(false)]
        public MapInfo.Mapping.Map Map
        {
            get { return _map; }
            set { _map = value; }
        }

        [Browsable(false)]
        public MapViewControl MapViewControl
        {
            get { return this.mapViewControl1; }
        }

        [Browsable(false)]
        public StatusDisplayType StatusDisplayType
        {
            get { return this.rbCursor.Checked ? StatusDisplayType.Cursor : StatusDisplayType.Zoom; }
            set
            {
                this.rbCursor.Checked = value == StatusDisplayType.Cursor;
                this.rbZoom.Checked = !this.rbCursor.Checked;
            }
        }

        /// <summary>
        /// The dialog is reused, so the map's current view is read each time it is shown.
        /// </summary>
        protected override void OnVisibleChanged(EventArgs e)
        {
            if (this.Visible && _map != null)
            {
                this.mapViewControl1.Setup(_map);
            }
            base.OnVisibleChanged(e);
        }
    }
}
