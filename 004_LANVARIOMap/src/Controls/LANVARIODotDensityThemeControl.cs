using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using LANVARIO.Map.Manager;
using MapInfo.Mapping.Thematics;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Layer Preferences page for dot density. It hosts the DotDensityChangeSetting dialog as
    /// its page and keeps that dialog on a settings object of its own, so the dot density
    /// settings of the current map session (ThemeManager.DefaultDotDensityChangeSetting) stay as
    /// they are. SaveDotDensitySettings writes the page into MapControl.DefaultDotDensitySettings,
    /// which Layer Preferences then stores.
    /// </summary>
    public partial class LANVARIODotDensityThemeControl : UserControl
    {
        private readonly MapControl _mapControl;
        private readonly DotDensityChangeSetting _dotDensityChangeSetting;
        private readonly DotDensityChangeSettingsDialog _dotDensitySettings;

        /// <summary>
        /// Set while the dialog saves: the dialog closes itself after saving, which as a page it
        /// must not do.
        /// </summary>
        private bool _saving;

        public LANVARIODotDensityThemeControl(MapControl mapControl, DotDensityApplyPrefrence dotDensityApplyPrefrence)
        {
            InitializeComponent();
            _mapControl = mapControl;

            DotDensityChangeSettingsDialog sessionSettings = ThemeManager.Instance.DefaultDotDensityChangeSetting;
            // The dialog reads ThemeManager's settings while it is built. It is given the stored
            // defaults of the map control; with the Default preference it gets none and loads
            // them from the map configuration itself.
            ThemeManager.Instance.DefaultDotDensityChangeSetting = dotDensityApplyPrefrence == DotDensityApplyPrefrence.Default ? null : FromMapControlDefaults();
            try
            {
                _dotDensityChangeSetting = new DotDensityChangeSetting();
                _dotDensitySettings = ThemeManager.Instance.DefaultDotDensityChangeSetting;
            }
            finally
            {
                ThemeManager.Instance.DefaultDotDensityChangeSetting = sessionSettings;
            }
            _dotDensityChangeSetting.FormClosing += delegate(object sender, FormClosingEventArgs e)
            {
                e.Cancel = _saving;
            };
        }

        /// <summary>
        /// True when the value per dot of the last save was a number.
        /// </summary>
        public bool isNumber { get; private set; }

        /// <summary>
        /// The dialog becomes this page once the page has a window: without its frame and
        /// without its OK and Cancel buttons, whose work Layer Preferences' own buttons do. The
        /// dialog's own Load, which fills its fields, runs here on this page's settings object.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            DotDensityChangeSettingsDialog sessionSettings = ThemeManager.Instance.DefaultDotDensityChangeSetting;
            ThemeManager.Instance.DefaultDotDensityChangeSetting = _dotDensitySettings;
            try
            {
                _dotDensityChangeSetting.TopLevel = false;
                _dotDensityChangeSetting.FormBorderStyle = FormBorderStyle.None;
                _dotDensityChangeSetting.Dock = DockStyle.Fill;
                foreach (string buttonName in new string[] { "btnOK", "btnCancel" })
                {
                    foreach (Control button in _dotDensityChangeSetting.Controls.Find(buttonName, true))
                    {
                        button.Visible = false;
                    }
                }
                this.panelSettings.Controls.Add(_dotDensityChangeSetting);
                _dotDensityChangeSetting.Show();
            }
            finally
            {
                ThemeManager.Instance.DefaultDotDensityChangeSetting = sessionSettings;
            }
            base.OnLoad(e);
        }

        private DotDensityChangeSettingsDialog FromMapControlDefaults()
        {
            DotDensityChangeSettingsDialog settings = new DotDensityChangeSettingsDialog();
            settings.ValuePerDot = _mapControl.DefaultDotDensitySettings.MaxDots;
            // Stored by the size's name, as the dialog itself reads it.
            settings.DotSize = _mapControl.DefaultDotDensitySettings.DotSize == DotDensitySize.Two.ToString() ? DotDensitySize.Two : DotDensitySize.One;
            string[] rgb = _mapControl.DefaultDotDensitySettings.DotColor.Split(',');
            settings.DotColor = Color.FromArgb(Convert.ToInt32(rgb[0]), Convert.ToInt32(rgb[1]), Convert.ToInt32(rgb[2]));
            return settings;
        }

        /// <summary>
        /// Lets the dialog save into this page's settings object, then copies that object into
        /// the map control's defaults. A value per dot that is not a number saves nothing.
        /// </summary>
        public void SaveDotDensitySettings()
        {
            Control valueBox = _dotDensityChangeSetting.Controls.Find("txtDotValue", true)[0];
            isNumber = _dotDensityChangeSetting.isNumeric(valueBox.Text, NumberStyles.Float);
            if (!isNumber)
            {
                return;
            }

            DotDensityChangeSettingsDialog sessionSettings = ThemeManager.Instance.DefaultDotDensityChangeSetting;
            ThemeManager.Instance.DefaultDotDensityChangeSetting = _dotDensitySettings;
            _saving = true;
            try
            {
                _dotDensityChangeSetting.SaveDotDensitySettings();
            }
            finally
            {
                _saving = false;
                ThemeManager.Instance.DefaultDotDensityChangeSetting = sessionSettings;
            }

            _mapControl.DefaultDotDensitySettings.MaxDots = Convert.ToInt32(_dotDensitySettings.ValuePerDot);
            _mapControl.DefaultDotDensitySettings.DotSize = _dotDensitySettings.DotSize.ToString();
            Color dotColor = _dotDensitySettings.DotColor;
            _mapControl.DefaultDotDensitySettings.DotColor = dotColor.R + "," + dotColor.G + "," + dotColor.B;
        }
    }
}
