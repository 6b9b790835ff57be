using System;
using System.Drawing;
using System.Windows.Forms;
using MapInfo.Styles;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Layer Preferences page for data labels: the default label font, changed through the data
    /// label text style dialog of CustomLabelHelper, and the "Display Values Only" default.
    /// SaveChanges writes both into MapControl.DefaultDataLabelSettings, which Layer Preferences
    /// then stores in the map configuration.
    /// </summary>
    public partial class DataLabelSettings : UserControl
    {
        private readonly MapControl _mapControl;
        private readonly DataLabelApplyPrefrence _dataLabelApplyPrefrence;
        private MapInfo.Styles.Font _dataLabelFont;

        public DataLabelSettings(MapControl mapControl, DataLabelApplyPrefrence dataLabelApplyPrefrence)
        {
            InitializeComponent();
            _mapControl = mapControl;
            _dataLabelApplyPrefrence = dataLabelApplyPrefrence;
            // The font is built from the map control's default data label settings.
            _dataLabelFont = CustomLabelHelper.Instance.GetDefaultDataLabelFont();
            this.checkBoxDisplayValuesOnly.Checked = _mapControl.DefaultDataLabelSettings.DisplayValuesOnly;
            ShowFontSample();
        }

        private void ShowFontSample()
        {
            MapInfo.Styles.TextStyle textStyle = new MapInfo.Styles.TextStyle(_dataLabelFont);
            this.lblCurrentDisplayStyle.ApplySymbol(textStyle, "Aa", 0, MapInfo.Text.Alignment.Center, MapInfo.Text.Spacing.Normal);
        }

        private void linkLabelChangeDisplaySettings_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // The helper's dialog also keeps the two transparency sliders. The font is taken back
            // only when the dialog was confirmed.
            if (CustomLabelHelper.Instance.OpenDataLabelStyleDialog(_dataLabelFont, _dataLabelApplyPrefrence))
            {
                _dataLabelFont = CustomLabelHelper.Instance.DataLabelTextStyleDlg.FontStyle;
                ShowFontSample();
            }
        }

        /// <summary>
        /// Writes the font and the display option into the map control's defaults, in the text
        /// forms that MapConfigFileManager stores and GetDefaultDataLabelFont reads: colours as
        /// "R,G,B", the face style and the background effect by their names.
        /// </summary>
        public void SaveChanges()
        {
            MapControl.DefaultDataLabelSettingsInfo settings = _mapControl.DefaultDataLabelSettings;
            settings.FontName = _dataLabelFont.Name;
            settings.FontStyle = _dataLabelFont.FontFaceStyle.ToString();
            settings.FontSize = _dataLabelFont.Size;
            settings.FontForeColor = ToRgb(_dataLabelFont.ForeColor);
            settings.BackColor = ToRgb(_dataLabelFont.BackColor);
            settings.BackGround = _dataLabelFont.TextEffect.ToString();
            settings.TextEffectBold = _dataLabelFont.FontWeight == FontWeight.Bold;
            settings.TextEffectUnderline = _dataLabelFont.TextDecoration == TextDecoration.UnderLine;
            settings.TextEffectShadow = _dataLabelFont.Shadow;
            settings.TextEffectItalic = _dataLabelFont.FontFaceStyle == FontFaceStyle.Italic;
            settings.TextEffectAllCaps = _dataLabelFont.TextCase == TextCase.AllCaps;
            settings.TextEffectExpand = _dataLabelFont.DblSpace;
            settings.DisplayValuesOnly = this.checkBoxDisplayValuesOnly.Checked;
        }

        private static string ToRgb(Color color)
        {
            return color.R + "," + color.G + "," + color.B;
        }
    }
}
