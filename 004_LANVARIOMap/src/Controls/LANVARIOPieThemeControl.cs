using System;
using System.Drawing;
using System.Windows.Forms;
using LANVARIO.Map.Manager;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Layer Preferences page for pie charts. It hosts the PIEChartChangeSetting dialog as its
    /// page and keeps that dialog on a settings object of its own, so the pie settings of the
    /// current map session (ThemeManager.DefaultPieChartChangeSettings) stay as they are.
    /// SavePieSettings writes the page into MapControl.DefaultPieChartSettings and
    /// MapControl.DefaultPieChartColourList, which Layer Preferences then stores.
    /// </summary>
    public partial class LANVARIOPieThemeControl : UserControl
    {
        private readonly MapControl _mapControl;
        private readonly PIEChartChangeSetting _pieChartChangeSetting;
        private readonly PieThemeChartChangeSettings _pieSettings;

        public LANVARIOPieThemeControl(MapControl mapControl, PieChartApplyPrefrence pieChartApplyPrefrence)
        {
            InitializeComponent();
            _mapControl = mapControl;

            PieThemeChartChangeSettings sessionSettings = ThemeManager.Instance.DefaultPieChartChangeSettings;
            // The dialog reads ThemeManager's settings while it is built. It is given the stored
            // defaults of the map control; with the Default preference it gets none and loads
            // them from the map configuration itself.
            ThemeManager.Instance.DefaultPieChartChangeSettings = pieChartApplyPrefrence == PieChartApplyPrefrence.Default ? null : FromMapControlDefaults();
            try
            {
                _pieChartChangeSetting = new PIEChartChangeSetting();
                _pieSettings = ThemeManager.Instance.DefaultPieChartChangeSettings;
            }
            finally
            {
                ThemeManager.Instance.DefaultPieChartChangeSettings = sessionSettings;
            }
        }

        /// <summary>
        /// The dialog becomes this page once the page has a window: without its frame and
        /// without its OK and Cancel buttons, whose work Layer Preferences' own buttons do. The
        /// dialog's own Load runs here, still on this page's settings object.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            PieThemeChartChangeSettings sessionSettings = ThemeManager.Instance.DefaultPieChartChangeSettings;
            ThemeManager.Instance.DefaultPieChartChangeSettings = _pieSettings;
            try
            {
                _pieChartChangeSetting.TopLevel = false;
                _pieChartChangeSetting.FormBorderStyle = FormBorderStyle.None;
                _pieChartChangeSetting.Dock = DockStyle.Fill;
                foreach (string buttonName in new string[] { "btnOK", "btnCancel" })
                {
                    foreach (Control button in _pieChartChangeSetting.Controls.Find(buttonName, true))
                    {
                        button.Visible = false;
                    }
                }
                this.panelSettings.Controls.Add(_pieChartChangeSetting);
                _pieChartChangeSetting.Show();
            }
            finally
            {
                ThemeManager.Instance.DefaultPieChartChangeSettings = sessionSettings;
            }
            base.OnLoad(e);
        }

        private PieThemeChartChangeSettings FromMapControlDefaults()
        {
            PieThemeChartChangeSettings settings = new PieThemeChartChangeSettings();
            settings.Diameter = _mapControl.DefaultPieChartSettings.Diameter;
            settings.Graduated = _mapControl.DefaultPieChartSettings.Graduated;
            settings.Half = _mapControl.DefaultPieChartSettings.HalfPie;
            MapControl.DefaultPieChartColourListInfo colours = _mapControl.DefaultPieChartColourList;
            settings.DefaultColor = new Color[]
            {
                FromRgb(colours.FillColor1), FromRgb(colours.FillColor2), FromRgb(colours.FillColor3),
                FromRgb(colours.FillColor4), FromRgb(colours.FillColor5), FromRgb(colours.FillColor6)
            };
            return settings;
        }

        /// <summary>
        /// Reads a stored "R,G,B" colour, e.g. "255,0,0".
        /// </summary>
        private static Color FromRgb(string rgb)
        {
            string[] parts = rgb.Split(',');
            return Color.FromArgb(Convert.ToInt32(parts[0]), Convert.ToInt32(parts[1]), Convert.ToInt32(parts[2]));
        }

        private static string ToRgb(Color color)
        {
            return color.R + "," + color.G + "," + color.B;
        }

        /// <summary>
        /// Lets the dialog save into this page's settings object, then copies that object into
        /// the map control's defaults.
        /// </summary>
        public void SavePieSettings()
        {
            PieThemeChartChangeSettings sessionSettings = ThemeManager.Instance.DefaultPieChartChangeSettings;
            ThemeManager.Instance.DefaultPieChartChangeSettings = _pieSettings;
            try
            {
                _pieChartChangeSetting.SavePieSettings();
            }
            finally
            {
                ThemeManager.Instance.DefaultPieChartChangeSettings = sessionSettings;
            }

            _mapControl.DefaultPieChartSettings.Diameter = _pieSettings.Diameter;
            _mapControl.DefaultPieChartSettings.Graduated = _pieSettings.Graduated;
            _mapControl.DefaultPieChartSettings.HalfPie = _pieSettings.Half;
            MapControl.DefaultPieChartColourListInfo colours = _mapControl.DefaultPieChartColourList;
            colours.FillColor1 = ToRgb(_pieSettings.DefaultColor[0]);
            colours.FillColor2 = ToRgb(_pieSettings.DefaultColor[1]);
            colours.FillColor3 = ToRgb(_pieSettings.DefaultColor[2]);
            colours.FillColor4 = ToRgb(_pieSettings.DefaultColor[3]);
            colours.FillColor5 = ToRgb(_pieSettings.DefaultColor[4]);
            colours.FillColor6 = ToRgb(_pieSettings.DefaultColor[5]);
        }
    }
}
