using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using LANVARIO.Map.Manager;
using MapInfo.Mapping.Legends;
using MapInfo.Mapping.Thematics;
using MapInfo.Styles;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// The modify-theme dialog of a ranged theme (thematic shading), in the manner of
    /// ModifyDotDensityThemeDlg and ModifyPieTheme: a Ranges tab for the theme's settings and a
    /// Legend tab for its legend frame, with a preview. ThemeManager keeps one dialog per theme
    /// and reads the theme, the settings controls and RangeThemeFrame from it; OK writes the
    /// dialog into the theme and the frame.
    /// </summary>
    public partial class ModifyRangedTheme : Form
    {
        private readonly MapControl _mapControl;
        private readonly ThemeLegendFrame _frame;
        private LegendsFrameThemeSettings _defaultFrameSettings;
        private decimal _roundBy;

        /// <summary>
        /// The theme the dialog modifies.
        /// </summary>
        public RangedTheme rangedTheme;

        public ModifyRangedTheme(MapControl mapControl, RangedTheme theme)
        {
            InitializeComponent();
            this.ShowIcon = false;
            _mapControl = mapControl;
            rangedTheme = theme;

            Legend legend = mapControl.Map.Map.Legends.CreateLegend(new Size(5, 5));
            this.legendControlPreview.Legend = legend;
            _frame = LegendFrameFactory.CreateThemeLegendFrame(FrameName, FrameName + "_Alias", theme);
            legend.Frames.Append(_frame);
            _frame.Changed += new LegendFrameChangedEventHandler(LegendPreview_LegendFrameChanged);
            this.modifyThemeLegendControl.Setup(_frame);
            this.Controls.Find("buttonDefaults", true)[0].Click += new EventHandler(btnRestoreDefault_Click);

            _roundBy = Convert.ToDecimal(theme.RoundBy);
            ShowThemeSettings();
            RangeThemeFrame = FrameSettings();
        }

        /// <summary>
        /// The name of the legend frame; the overlay dialog names its own.
        /// </summary>
        protected virtual string FrameName
        {
            get { return "RangedTheme"; }
        }

        /// <summary>
        /// The list in which a batch print keeps the bin styles of its first map.
        /// </summary>
        protected virtual List<CompositeStyle> BatchPrintBinStyles
        {
            get { return ThemeManager.Instance._pmmAABatchPrintBinStyle; }
            set { ThemeManager.Instance._pmmAABatchPrintBinStyle = value; }
        }

        /// <summary>
        /// The legend frame settings of the theme, as last applied or restored.
        /// </summary>
        public LegendsFrameThemeSettings RangeThemeFrame { get; set; }

        /// <summary>
        /// The value ranges are rounded to. It is kept while rounding is off, so turning rounding
        /// on again uses it.
        /// </summary>
        public decimal RoundBy
        {
            get { return _roundBy; }
        }

        private void ShowThemeSettings()
        {
            this.lblDistributionValue.Text = rangedTheme.Distribution.ToString();
            this.numericUpDownRangeCount.Value = rangedTheme.Bins.Count;
            this.chkAllowEmptyRange.Checked = rangedTheme.AllowEmptyRanges;
            this.chkRoundBy.Checked = rangedTheme.Rounding;
            this.numericUpDownRoundBy.Value = _roundBy;
            this.numericUpDownRoundBy.Enabled = rangedTheme.Rounding;
        }

        /// <summary>
        /// The frame's current settings, with the text and visibility of each range row.
        /// </summary>
        private LegendsFrameThemeSettings FrameSettings()
        {
            LegendsFrameThemeSettings settings = new LegendsFrameThemeSettings();
            settings.Title = _frame.Title;
            settings.TitleStyle = _frame.TitleStyle;
            settings.SubTitle = _frame.SubTitle;
            settings.SubTitleStyle = _frame.SubTitleStyle;
            settings.RowTextStyle = _frame.RowTextStyle;
            settings.Assending = _frame.Ascending;
            settings.Border = _frame.Border;
            settings.BorderStyle = _frame.BorderLineStyle;
            settings.ShowRangeCount = _frame.ShowCount;
            settings.ShowEmptyRanges = _frame.ShowEmptyRanges;
            settings.ShowRangeLabel = this.checkUseCustomRangeLabels.Checked;
            settings.Bin = new List<string>();
            settings.BinVisible = new List<bool>();
            for (int i = 0; i < _frame.Rows.Count; i++)
            {
                settings.Bin.Add(_frame.Rows[i].Text);
                settings.BinVisible.Add(_frame.Rows[i].Visible);
            }
            return settings;
        }

        /// <summary>
        /// Puts saved settings on the frame. Row texts are written only when the settings hold
        /// custom range labels for every row.
        /// </summary>
        private void ApplyFrameSettings(LegendsFrameThemeSettings settings)
        {
            _frame.Title = settings.Title;
            _frame.TitleStyle = settings.TitleStyle;
            _frame.SubTitle = settings.SubTitle;
            _frame.SubTitleStyle = settings.SubTitleStyle;
            _frame.RowTextStyle = settings.RowTextStyle;
            _frame.Ascending = settings.Assending;
            _frame.Border = settings.Border;
            _frame.BorderLineStyle = settings.BorderStyle;
            _frame.ShowCount = settings.ShowRangeCount;
            _frame.ShowEmptyRanges = settings.ShowEmptyRanges;
            this.checkUseCustomRangeLabels.Checked = settings.ShowRangeLabel;
            if (settings.ShowRangeLabel && settings.Bin != null && settings.Bin.Count == _frame.Rows.Count)
            {
                for (int i = 0; i < _frame.Rows.Count; i++)
                {
                    _frame.Rows[i].Text = settings.Bin[i];
                }
            }
            if (settings.BinVisible != null && settings.BinVisible.Count == _frame.Rows.Count)
            {
                for (int i = 0; i < _frame.Rows.Count; i++)
                {
                    _frame.Rows[i].Visible = settings.BinVisible[i];
                }
            }
            this.modifyThemeLegendControl.Setup(_frame);
        }

        /// <summary>
        /// Puts saved frame settings on the legend. Used as a template, the saved titles and
        /// styles are taken but the range labels stay those of the current ranges.
        /// </summary>
        public void RestoreLegendsFrameThemeSettings(LegendsFrameThemeSettings themeSettings, bool useAsTemplate)
        {
            LegendsFrameThemeSettings settings = themeSettings;
            if (useAsTemplate)
            {
                settings = FrameSettings();
                settings.Title = themeSettings.Title;
                settings.TitleStyle = themeSettings.TitleStyle;
                settings.SubTitle = themeSettings.SubTitle;
                settings.SubTitleStyle = themeSettings.SubTitleStyle;
                settings.RowTextStyle = themeSettings.RowTextStyle;
                settings.Assending = themeSettings.Assending;
                settings.Border = themeSettings.Border;
                settings.BorderStyle = themeSettings.BorderStyle;
                settings.ShowRangeCount = themeSettings.ShowRangeCount;
                settings.ShowEmptyRanges = themeSettings.ShowEmptyRanges;
            }
            ApplyFrameSettings(settings);
            RangeThemeFrame = FrameSettings();
            RangeThemeFrame.UseAsTemplate = useAsTemplate;
        }

        /// <summary>
        /// Records the legend as it is now as the defaults that the legend's Defaults button
        /// brings back, after the legend rows have followed the theme's current ranges.
        /// </summary>
        public void RestoreDefaultTheme()
        {
            _frame.Regenerate();
            _defaultFrameSettings = FrameSettings();
            RangeThemeFrame = FrameSettings();
            this.modifyThemeLegendControl.Setup(_frame);
        }

        /// <summary>
        /// Keeps a round-by value while the theme itself does not round.
        /// </summary>
        public void RestoreRoundBy(decimal roundBy)
        {
            _roundBy = roundBy;
            this.numericUpDownRoundBy.Value = roundBy;
        }

        /// <summary>
        /// Computes the theme again from the Ranges tab: empty ranges, rounding, then values, bins
        /// and styles, in that order, and refreshes the legend.
        /// </summary>
        public void RecalculateThemes()
        {
            rangedTheme.AllowEmptyRanges = this.chkAllowEmptyRange.Checked;
            _roundBy = this.numericUpDownRoundBy.Value;
            rangedTheme.RoundBy = this.chkRoundBy.Checked ? Convert.ToDouble(_roundBy) : 0;
            rangedTheme.Recompute();
            rangedTheme.RecomputeBins();
            rangedTheme.RecomputeStyles();
            _frame.Recalculate();
            RangeThemeFrame = FrameSettings();
            this.modifyThemeLegendControl.Setup(_frame);
        }

        /// <summary>
        /// In a batch print every map is coloured like the first one: the first map's bin styles
        /// are kept, and each later map takes them over bin by bin.
        /// </summary>
        public void ApplyThemeForBatchPrinting()
        {
            if (BatchPrintBinStyles == null)
            {
                BatchPrintBinStyles = new List<CompositeStyle>();
            }
            if (BatchPrintBinStyles.Count == 0)
            {
                foreach (ModifierThemeBin bin in rangedTheme.Bins)
                {
                    BatchPrintBinStyles.Add((CompositeStyle)bin.Style.Clone());
                }
            }
            else
            {
                for (int i = 0; i < rangedTheme.Bins.Count && i < BatchPrintBinStyles.Count; i++)
                {
                    rangedTheme.Bins[i].Style.AreaStyle.Interior = BatchPrintBinStyles[i].AreaStyle.Interior;
                }
            }
            RangeThemeFrame = FrameSettings();
        }

        private void LegendPreview_LegendFrameChanged(object sender, EventArgs e)
        {
            this.legendControlPreview.Invalidate();
            this.legendControlPreview.Update();
        }

        private void btnRestoreDefault_Click(object sender, EventArgs e)
        {
            if (_defaultFrameSettings != null)
            {
                ApplyFrameSettings(_defaultFrameSettings);
            }
        }

        private void chkRoundBy_CheckedChanged(object sender, EventArgs e)
        {
            this.numericUpDownRoundBy.Enabled = this.chkRoundBy.Checked;
        }

        private void buttonAccept_Click(object sender, EventArgs e)
        {
            RecalculateThemes();
            this.DialogResult = DialogResult.OK;
        }
    }
}
