/*
 * Edits a dot density theme and its legend frame in a modal dialog. Edits go to a clone of the
 * caller's theme, which is copied back only when OK is pressed; Cancel reverts the clone instead.
 * The constructor builds a preview legend frame over the clone, wires the event handlers, and
 * derives bounds for the value per dot from a Max(MapData) query on the theme layer's table. The
 * max-dots spinner and the value-per-dot field drive each other through GetPerDotValue. On OK,
 * ApplyDotDensity snapshots the frame and legend-widget state into a LegendsFrameThemeSettings,
 * which ShowDotDensityDialog then stores in the shared ThemeManager singleton.
 */
using System;
using System.Windows.Forms;
using MapInfo.Mapping;
using MapInfo.Mapping.Thematics;
using MapInfo.Mapping.Legends;
using MapInfo.Styles;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using System.Collections.Generic;
using LANVARIO.Map.Manager;
using System.Drawing;
using MapInfo.Data;
using System.Linq;

namespace LANVARIO.Map.Controls
{
    public partial class ModifyDotDensityThemeDlg : System.Windows.Forms.Form
    {
        #region Class Member Declarations

        /// <summary>
        /// Source of a new legend when the preview control has none yet.
        /// </summary>
        MapInfo.Mapping.Map _map;
        /// <summary>
        /// Working clone that the dialog edits; _originalTheme is the caller's object and changes
        /// only through Apply in ApplyDotDensity.
        /// </summary>
        DotDensityTheme _theme;
        DotDensityTheme _originalTheme;
        /// <summary>
        /// Legend frame built over the clone; null when the theme's table is not open.
        /// </summary>
        ThemeLegendFrame _frame;
        /// <summary>
        /// Assigned the same reference as _frame wherever _frame is created, so Apply calls between
        /// the two act on one object.
        /// </summary>
        ThemeLegendFrame _originalFrame;
        /// <summary>
        /// Snapshot filled by ApplyDotDensity or RestoreLegendsFrameThemeSettings, and handed to
        /// ThemeManager after OK.
        /// </summary>
        private LegendsFrameThemeSettings _DotDensityFrameThemeSettings;
        /// <summary>
        /// False when no frame could be built; Setup then removes the Legend tab.
        /// </summary>
        private bool _showLegendTab = true;
        /// <summary>
        /// Copied into the snapshot's LabelEdit by ApplyDotDensity.
        /// </summary>
        private bool _labelEdit = false;
        /// <summary>
        /// Bounds on the value per dot typed into the units box, set in the constructor from the
        /// 999-dot and 1-dot cases. Example: Max(MapData)=5000 gives max=5000/1=5000 and
        /// min=round(5000/999,2)=5.01. Both stay 1 if the units box is not found.
        /// </summary>
        private double min = 1d;
        private double max = 1d;

        #endregion
        
        #region Public Properties
        /// <summary>
        /// Gets the current theme from the dialog
        /// </summary>
        public DotDensityTheme Theme
        {
            // Returns the caller's theme, so edits show here only after ApplyDotDensity has copied
            // the clone into it.
            get
            {
                return _originalTheme;
            }
        }

        //Base property for number dot setting.
        public decimal BaseDotValues
        {
            // Non-positive input becomes 1. NumericUpDown throws for values above its Maximum of
            // 999. Setting Value raises ValueChanged, which recomputes the clone's value per dot.
            set
            {
                numericUpDownMaxDots.Value = value > 0 ? value : 1;
            }
            get
            {
                return this.numericUpDownMaxDots.Value;
            }            
            
        }

        public decimal MaxDotValues
        {
            get;
            set;
        }

        /// <summary>
        /// Gets the current legend from the dialog
        /// </summary>
        public ThemeLegendFrame Legend
        {
            // Returns _originalFrame, the same object as the preview frame being edited.
            get
            {
                return _originalFrame;
            }
        }
        /// <summary>
        /// Lets callers read the snapshot after OK, or seed one before ShowDotDensityDialog reads
        /// its RangeLabel.
        /// </summary>
        public LegendsFrameThemeSettings DotDensityFrameThemeSettings
        {
            get { return _DotDensityFrameThemeSettings; }
            set { this._DotDensityFrameThemeSettings = value; }
        }
        /// <summary>
        /// Set to true by the OK click when it has a sender.
        /// </summary>
        public bool IsCustomDisplay
        {
            get;
            set;
        }
        #endregion

        #region Constructors/Destructors
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="map"></param>
        /// <param name="theme"></param>
        public ModifyDotDensityThemeDlg(MapInfo.Mapping.Map map, DotDensityTheme theme, MapInfo.Styles.Font TitleStyle,
                                          MapInfo.Styles.Font SubTitleStyle, MapInfo.Styles.Font RowTextStyle)
        {
            // The designer controls must exist before anything below reads them.
            InitializeComponent();
            this.ShowIcon = false;
            _map = map;
            _originalTheme = theme;
            // The clone isolates edits, so Cancel and closing the window leave the caller's theme
            // unchanged.
            _theme = (DotDensityTheme)theme.Clone();
            // Reuses the preview's legend, or creates a 5x5 one from the map, so the frame has a
            // legend to be appended to.
            Legend legend = this.legendControlPreview.Legend;

            if (this.legendControlPreview.Legend == null)
            {
                legend = map.Legends.CreateLegend(new Size(5, 5));
               
            }
            this.legendControlPreview.Legend = legend;

            // Builds the frame over _theme; this also appends it to the preview legend.
            _frame = CreateDotDensityLegendFrame(this.legendControlPreview.Legend, TitleStyle, SubTitleStyle, RowTextStyle);
           
            _originalFrame = _frame;
            // A null frame hides the Legend tab; Setup acts on this flag, so the flag must be set
            // before Setup runs.
            if (_frame == null)
                _showLegendTab = false;
            else
                _showLegendTab = true;
            // Repaints the preview when the frame changes.
            if (_frame != null)
                _frame.Changed += new LegendFrameChangedEventHandler(LegendPreview_LegendFrameChanged);
            // Refreshes the label box and the preview whenever the clone changes, including
            // changes made through the settings control.
            _theme.Changed += new EventHandler(RangeTheme_Changed);
            // Loads the clone into the settings control and, when a frame exists, the frame into
            // the legend control.
            Setup();

            // Recursive lookup by name, because the units box belongs to the settings control and
            // is not exposed as a field.
            var textBox = modifyDotDensityThemeControl.Controls.Find("numericTextBoxUnits", true);
            if (textBox.Length > 0)
            {

                (textBox[0]).Leave += new EventHandler(numericTextBoxUnits_ValueChanged);
                double MinUnitsValue;
                double.TryParse(textBox[0].Text, out MinUnitsValue);

                // A base of 1 dot gives the largest value per dot, which becomes max.
                decimal dMinBaseDefaultValue = 1;
                decimal dMinMaxValueDot;

                // A base of 999 dots gives the smallest value per dot, which becomes min. Example:
                // Max(MapData)=500 lowers the base to 500, so min=500/500=1.
                decimal dMaxBaseDefaultValue = 999;
                decimal dMaxMaxValueDot;

                // The layer alias comes from ThemeManager, so ApplyDotDensityThemeLayer must be
                // set before the dialog is built.
                double ValueDot1 = GetPerDotValue(LANVARIO.Map.Manager.ThemeManager.Instance.ApplyDotDensityThemeLayer.Alias, ref dMinBaseDefaultValue, out dMinMaxValueDot);
                max = ValueDot1;

                double ValueDot2 = GetPerDotValue(LANVARIO.Map.Manager.ThemeManager.Instance.ApplyDotDensityThemeLayer.Alias, ref dMaxBaseDefaultValue, out dMaxMaxValueDot);
                min = ValueDot2;
            }
            // Turns a value per dot entered by the user back into a dot count for the spinner.
            modifyDotDensityThemeControl.ValuePerDotChanged += new DelegateValuePerDotChanged(modifyDotDensityThemeControl_ValuePerDotChanged);

            (modifyThemeLegendControl.Controls.Find("buttonDefaults", true)[0] as Button).Click += new EventHandler(btnRestoreDefault_Click);
            // Pumps pending messages once the dialog has closed.
            this.FormClosed += new FormClosedEventHandler(ModifyDotDensityThemeDlg_FormClosed);
        }

        /// <summary>
        /// Runs on every change to the clone theme; sender is always _theme, which the cast relies
        /// on.
        /// </summary>
        void RangeTheme_Changed(object sender, EventArgs e)
        {
            // Looks up the show-label checkbox by name inside the library legend control.
            var checkBox = modifyThemeLegendControl.Controls.Find("checkBoxShowLabel", true);
            if (checkBox.Length > 0)
            {
                if (!(checkBox[0] as MapInfo.Windows.Controls.CheckBox).Checked)
                {
                    (checkBox[0] as MapInfo.Windows.Controls.CheckBox).Checked = false;
                }
            }

            // Searches the whole form recursively, because the label box is nested in the legend
            // control.
            var textBox = this.Controls.Find("textBoxSelectedLabel", true);
            if (textBox.Length > 0)
            {
                // Mirrors the theme's single legend row text into the box, with trailing
                // whitespace trimmed.
                textBox[0].Text = (sender as DotDensityTheme).LegendRow.Text.TrimEnd();
            }
            // Invalidate followed by Update repaints the preview at once instead of waiting for
            // the next paint message.
            this.legendControlPreview.Invalidate();
            this.legendControlPreview.Update();
        }

        /// <summary>
        /// Removes every frame from the preview legend; each step is null-guarded, so it is
        /// harmless before a legend exists.
        /// </summary>
        public void ClearDotDensityLegend()
        {
            if (this.legendControlPreview != null && this.legendControlPreview.Legend != null && this.legendControlPreview.Legend.Frames != null)
                this.legendControlPreview.Legend.Frames.Clear();
        }

        /// <summary>
        /// Returns null when Theme is null or its table is closed. The check uses the caller's
        /// theme, but the frame is built over the clone _theme.
        /// </summary>
        private ThemeLegendFrame CreateDotDensityLegendFrame(Legend legend, MapInfo.Styles.Font TitleStyle,
                                          MapInfo.Styles.Font SubTitleStyle, MapInfo.Styles.Font RowTextStyle)
        {
            ThemeLegendFrame frame = null;
            List<System.Drawing.Image> imgList = new List<System.Drawing.Image>();
            if (this.Theme != null && this.Theme.Table.IsOpen)
            {
                // The factory builds a theme legend frame for the clone under fixed id and alias
                // strings.
                frame = LegendFrameFactory.CreateThemeLegendFrame("DotDensityTheme", "DotDensityTheme_Alias", _theme);
                // Appending makes the frame part of the preview legend, so it is drawn there.
                legend.Frames.Append(frame);
                // With a selected layer, its VarName replaces the factory's default title.
                if (ThemeManager.Instance.DotDensitySelectedLayer != null)
                {
                    string origTitle = ThemeManager.Instance.DotDensitySelectedLayer.VarName;
                   
                    frame.Title = origTitle;
      
                   frame.TitleStyle = TitleStyle;
                    
                }
                // The three styles are always taken from the arguments.
                frame.TitleStyle = TitleStyle;
                frame.SubTitleStyle = SubTitleStyle;
                frame.RowTextStyle = RowTextStyle;
            }
            return frame;
        }
        
        /// <summary>
        /// Checks Max Value in the layer and returns the per dot value. While using this function, keep in mind that a dot is the execution of more than 1 dots.
        /// </summary>
        /// <param name="alias">Layer's table alias</param>
        /// <param name="baseDefaultValue">Base value for dots , default value is 50</param>
        /// <param name="maxValueDot">Out parameter. Max value of that particular table</param>
        /// <returns></returns>
        private double GetPerDotValue(string alias, ref decimal baseDefaultValue, out decimal maxValueDot)
        {
            // Runs a MapInfo SQL scalar query for the largest MapData value in the table named by
            // alias, then divides it by the dot count. A zero count becomes 50. A count above the
            // maximum is lowered to the maximum and written back through ref. Example: max 2000
            // with count 50 gives 40.00. Max 30 with count 50 lowers the count to 30 and gives
            // 1.00.
            MIConnection conn = new MIConnection();
            MICommand cmd = conn.CreateCommand();

            object value = null;
            // If the query throws, this stays equal to the dot count, because the empty catch
            // below swallows the exception.
            double ValuePerDot = 0;
            if (baseDefaultValue == 0)
                baseDefaultValue = Convert.ToDecimal(50); // Setting default value to 50

            ValuePerDot = Convert.ToDouble(baseDefaultValue);
            // NaN marks that the query never produced a parsed result.
            double MaxValue = Double.NaN;

            try
            {
                conn.Open();

                // Reads the MapData column of the layer table named by alias.
                cmd.CommandText = "Select Max(MapData) from " + alias;
                value = cmd.ExecuteScalar();
                // On a parse failure, TryParse leaves MaxValue at 0.
                double.TryParse(value.ToString(), out MaxValue);

                if (Convert.ToDouble(baseDefaultValue) > MaxValue)
                {
                    baseDefaultValue = Convert.ToDecimal(MaxValue);
                }

                // Value per dot is the maximum data value spread over the requested number of
                // dots.
                ValuePerDot = (value != null) ? MaxValue / Convert.ToDouble(baseDefaultValue) : Convert.ToInt32(baseDefaultValue);
            }
            catch
            {
            }
            finally
            {
                // Runs on success or failure, so the connection is closed in every case.
                if (conn != null)
                {
                    conn.Close();
                }
            }

            // Reports 0 rather than NaN when no maximum was obtained.
            maxValueDot = Double.IsNaN(MaxValue) ? 0 : Convert.ToDecimal(MaxValue);
            // Rounded to two decimals, the precision shown in the units box.
            return System.Math.Round(ValuePerDot, 2);
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Sets up the theme and legend control
        /// </summary>
        private void Setup()
        {
            // Loads the clone into the settings control.
            modifyDotDensityThemeControl.Setup(_theme);
            if (_showLegendTab)
            {
                // Copies _originalFrame into _frame, then shows the frame in the legend control.
                _frame.Apply(_originalFrame);
                modifyThemeLegendControl.Setup(_frame);
            }
            else
            {
                // Index 1 is the Legend tab, because the designer adds Settings first.
                this.tabControlModifyTheme.TabPages.RemoveAt(1);
            }
        }

        /// <summary>
        /// Applies the changes to the orginial theme
        /// </summary>
        public void ApplyDotDensity()
        {
            // Copies the clone into the caller's theme, so Theme now returns the edited values.
            _originalTheme.Apply(_theme);
            if (_showLegendTab)
            {
                _originalFrame.Apply(_frame);
            }
            // ThemeManager flags let other code see that this dialog ran, and whether it was
            // cancelled.
            ThemeManager.Instance.IsLastDotDensityThemeDlgOpen = true;

            // A fresh snapshot each time, so an earlier one is replaced rather than merged.
            this._DotDensityFrameThemeSettings = new LegendsFrameThemeSettings();
            this._DotDensityFrameThemeSettings.Title = _frame.Title;
            this._DotDensityFrameThemeSettings.TitleStyle = _frame.TitleStyle;
            this._DotDensityFrameThemeSettings.SubTitle = _frame.SubTitle;
            this._DotDensityFrameThemeSettings.SubTitleStyle = _frame.SubTitleStyle;
            this._DotDensityFrameThemeSettings.RowTextStyle = _frame.RowTextStyle;
            this._DotDensityFrameThemeSettings.Assending = _frame.Ascending;
            this._DotDensityFrameThemeSettings.Border = _frame.Border;
            this._DotDensityFrameThemeSettings.BorderStyle = _frame.BorderLineStyle;
            // Reused for each style button found below.
            MapInfo.Windows.Controls.StyleSampleBitmapButton btnStyle = null;

            // Library legend-control children are reached by name; any that are not found are
            // skipped.
            var btnTitleTextStyle = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonTitleFont", true);
            if (btnTitleTextStyle.Length > 0)
            {
                btnStyle = (btnTitleTextStyle[0] as MapInfo.Windows.Controls.StyleSampleBitmapButton);
                this._DotDensityFrameThemeSettings.TitleTextStyle = btnStyle.TextStyle;
            }

            var btnSubTitleTextStyle = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonSubtitleFont", true);
            if (btnSubTitleTextStyle.Length > 0)
            {
                btnStyle = (btnSubTitleTextStyle[0] as MapInfo.Windows.Controls.StyleSampleBitmapButton);
                this._DotDensityFrameThemeSettings.SubTitleTextStyle = btnStyle.TextStyle;
            }

            // The border button carries a line style, not a text style.
            var btnBottomCaptionTextStyle = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonBorder", true);
            if (btnBottomCaptionTextStyle.Length > 0)
            {
                btnStyle = (btnBottomCaptionTextStyle[0] as MapInfo.Windows.Controls.StyleSampleBitmapButton);
                this._DotDensityFrameThemeSettings.DisplayBorderTextStyle = btnStyle.LineStyle;
            }

            var btnRangeLabelTextStyle = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonLabelFont", true);
            if (btnRangeLabelTextStyle.Length > 0)
            {
                btnStyle = (btnRangeLabelTextStyle[0] as MapInfo.Windows.Controls.StyleSampleBitmapButton);
                this._DotDensityFrameThemeSettings.RangeLabelTextStyle = btnStyle.TextStyle;
            }

            // The label comes from the theme's legend row, not from the box's text; the box lookup
            // only gates the copy.
            var textBoxSelectedLabel = modifyThemeLegendControl.Controls.Find("textBoxSelectedLabel", true);

            if (textBoxSelectedLabel.Length > 0)
            {
                this._DotDensityFrameThemeSettings.RangeLabel = _theme.LegendRow.Text;
            }
           

            var checkBoxShowRangeLabel = modifyThemeLegendControl.Controls.Find("checkBoxShowLabel", true);

            if (checkBoxShowRangeLabel.Length > 0)
                this._DotDensityFrameThemeSettings.ShowRangeLabel = (checkBoxShowRangeLabel[0] as MapInfo.Windows.Controls.CheckBox).Checked;

            var checkBoxShowRangeCount = modifyThemeLegendControl.Controls.Find("checkBoxShowCount", true);

            if (checkBoxShowRangeCount.Length > 0)
                this._DotDensityFrameThemeSettings.ShowRangeCount = (checkBoxShowRangeCount[0] as MapInfo.Windows.Controls.CheckBox).Checked;

            // Bin receives the list box's string items in display order; OfType drops any
            // non-string items.
            var listBoxLabelValues = modifyThemeLegendControl.Controls.Find("listBoxLabels", true);

            if (listBoxLabelValues.Length > 0)
            {
                this._DotDensityFrameThemeSettings.Bin = new List<string>();
                (listBoxLabelValues[0] as MapInfo.Windows.Controls.ListBox).Items.OfType<string>().ToArray().ToList().ForEach(item =>
                {
                    this._DotDensityFrameThemeSettings.Bin.Add(item);
                });
            }

            var checkBoxShowBorder = modifyThemeLegendControl.Controls.Find("checkBoxShowBorder", true);

            if (checkBoxShowBorder.Length > 0)
                this._DotDensityFrameThemeSettings.ShowDisplayBorder = (checkBoxShowBorder[0] as MapInfo.Windows.Controls.CheckBox).Checked;

            this._DotDensityFrameThemeSettings.LabelEdit = _labelEdit;

            // The OK button has no DialogResult of its own, so this assignment is what closes the
            // modal dialog with OK.
            this.DialogResult = DialogResult.OK;
            ThemeManager.Instance.IsDotDensityDialogCancel = false;
        }

        /// <summary>
        /// Restores the dialog to default them settings
        /// </summary>
        public void RestoreDefaultTheme()
        {
            // Copies the current frame and widget state into ThemeManager's default settings,
            // which the Defaults button later restores through ApplySettings. Nothing happens if
            // the Defaults button cannot be found.
            if (modifyThemeLegendControl.Controls.Find("buttonDefaults", true).Length > 0)
            {
                ThemeManager.Instance._DefaultDotDensityFrameThemeSettings = new LegendsFrameThemeSettings();

                ThemeManager.Instance._DefaultDotDensityFrameThemeSettings.Title = _frame.Title;
                ThemeManager.Instance._DefaultDotDensityFrameThemeSettings.TitleStyle = _frame.TitleStyle;
                ThemeManager.Instance._DefaultDotDensityFrameThemeSettings.SubTitle = _frame.SubTitle;
                ThemeManager.Instance._DefaultDotDensityFrameThemeSettings.SubTitleStyle = _frame.SubTitleStyle;
                ThemeManager.Instance._DefaultDotDensityFrameThemeSettings.RowTextStyle = _frame.RowTextStyle;
                ThemeManager.Instance._DefaultDotDensityFrameThemeSettings.Assending = _frame.Ascending;
                ThemeManager.Instance._DefaultDotDensityFrameThemeSettings.Border = _frame.Border;
                ThemeManager.Instance._DefaultDotDensityFrameThemeSettings.BorderStyle = _frame.BorderLineStyle;
                ThemeManager.Instance._DefaultDotDensityFrameThemeSettings.ShowRangeCount = _frame.ShowCount;
                ThemeManager.Instance._DefaultDotDensityFrameThemeSettings.ShowEmptyRanges = _frame.ShowEmptyRanges;
              
                MapInfo.Windows.Controls.StyleSampleBitmapButton btnStyle = null;

                var btnTitleTextStyle = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonTitleFont", true);
                if (btnTitleTextStyle.Length > 0)
                {
                    btnStyle = (btnTitleTextStyle[0] as MapInfo.Windows.Controls.StyleSampleBitmapButton);
                    ThemeManager.Instance._DefaultDotDensityFrameThemeSettings.TitleTextStyle = btnStyle.TextStyle;
                }

                var btnSubTitleTextStyle = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonSubtitleFont", true);
                if (btnSubTitleTextStyle.Length > 0)
                {
                    btnStyle = (btnSubTitleTextStyle[0] as MapInfo.Windows.Controls.StyleSampleBitmapButton);
                    ThemeManager.Instance._DefaultDotDensityFrameThemeSettings.SubTitleTextStyle = btnStyle.TextStyle;
                }

                var btnBottomCaptionTextStyle = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonBorder", true);
                if (btnBottomCaptionTextStyle.Length > 0)
                {
                    btnStyle = (btnBottomCaptionTextStyle[0] as MapInfo.Windows.Controls.StyleSampleBitmapButton);
                    ThemeManager.Instance._DefaultDotDensityFrameThemeSettings.DisplayBorderTextStyle = btnStyle.LineStyle;
                }

                var btnRangeLabelTextStyle = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonLabelFont", true);
                if (btnRangeLabelTextStyle.Length > 0)
                {
                    btnStyle = (btnRangeLabelTextStyle[0] as MapInfo.Windows.Controls.StyleSampleBitmapButton);
                    ThemeManager.Instance._DefaultDotDensityFrameThemeSettings.RangeLabelTextStyle = btnStyle.TextStyle;
                }

                var checkBoxShowRangeLabel = modifyThemeLegendControl.Controls.Find("checkBoxShowLabel", true);

                if (checkBoxShowRangeLabel.Length > 0)
                    ThemeManager.Instance._DefaultDotDensityFrameThemeSettings.ShowRangeLabel = (checkBoxShowRangeLabel[0] as MapInfo.Windows.Controls.CheckBox).Checked;
            }
        }
                
        /// <summary>
        /// Pushes a settings object into the frame, then mirrors it into the legend control's
        /// widgets so the UI matches. Nothing happens if either the frame or the settings is null.
        /// Exceptions go to the Enterprise Library policy named "ExceptionPolicy".
        /// </summary>
        private void ApplySettings(LegendsFrameThemeSettings _frameThemeSetting)
        {
            try
            {
                if (_frame != null && _frameThemeSetting != null)
                {
                    _frame.Title = _frameThemeSetting.Title;
                    _frame.TitleStyle = _frameThemeSetting.TitleStyle;
                    _frame.SubTitle = _frameThemeSetting.SubTitle;
                    _frame.SubTitleStyle = _frameThemeSetting.SubTitleStyle;
                    _frame.RowTextStyle = _frameThemeSetting.RowTextStyle;
                    _frame.Ascending = _frameThemeSetting.Assending;
                    _frame.Border = _frameThemeSetting.Border;
                    _frame.BorderLineStyle = _frameThemeSetting.BorderStyle;
                    _frame.ShowCount = _frameThemeSetting.ShowRangeCount;
                    _frame.ShowEmptyRanges = _frameThemeSetting.ShowEmptyRanges;

                    // Text boxes are updated separately, because assigning frame properties does
                    // not change what the legend control displays.
                    var txtBoxTitle = modifyThemeLegendControl.Controls.Find("textBoxTitle", true);
                    if (txtBoxTitle.Length > 0)
                    {           
                        (txtBoxTitle[0] as MapInfo.Windows.Controls.TextBox).Text = _frameThemeSetting.Title;
                    }

                    var txtBoxSubTitle = modifyThemeLegendControl.Controls.Find("textBoxSubtitle", true);

                    if (txtBoxSubTitle.Length > 0)
                    {
                        (txtBoxSubTitle[0] as MapInfo.Windows.Controls.TextBox).Text = _frameThemeSetting.SubTitle;
                    }

                    var checkBoxShowRangeCount = modifyThemeLegendControl.Controls.Find("checkBoxShowCount", true);

                    // Checks or clears the count checkbox to match ShowRangeCount.
                    if (checkBoxShowRangeCount.Length > 0 && _frameThemeSetting.ShowRangeCount)
                    {
                        (checkBoxShowRangeCount[0] as MapInfo.Windows.Controls.CheckBox).Checked = true;
                    }
                    else if (checkBoxShowRangeCount.Length > 0)
                    { 
                        (checkBoxShowRangeCount[0] as MapInfo.Windows.Controls.CheckBox).Checked = false;
                    }

                    var checkBoxShowRangeLabel = modifyThemeLegendControl.Controls.Find("checkBoxShowLabel", true);

                    // When ShowRangeLabel is true, this sets the dialog's hidden
                    // checkUseCustomRangeLabels; only the false case changes the library's
                    // show-label checkbox.
                    if (checkBoxShowRangeLabel.Length > 0 && _frameThemeSetting.ShowRangeLabel)
                    {
                        this.checkUseCustomRangeLabels.Checked = true;
                    }
                    else if (checkBoxShowRangeLabel.Length > 0)
                    {
                        (checkBoxShowRangeLabel[0] as MapInfo.Windows.Controls.CheckBox).Checked = false;
                    }

                    var btnTitleTextStyle = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonTitleFont", true);
                    if (btnTitleTextStyle.Length > 0)
                    {
                        MapInfo.Windows.Controls.StyleSampleBitmapButton btnStyle = (btnTitleTextStyle[0] as MapInfo.Windows.Controls.StyleSampleBitmapButton);
                        btnStyle.TextStyle = _frameThemeSetting.TitleTextStyle;
                        // Update and then Refresh make the sample button repaint with its new
                        // style immediately.
                        btnStyle.Update();
                        btnStyle.Refresh();
                    }

                    var btnSubTitleTextStyle = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonSubtitleFont", true);
                    if (btnSubTitleTextStyle.Length > 0)
                    {
                        MapInfo.Windows.Controls.StyleSampleBitmapButton btnStyle = (btnSubTitleTextStyle[0] as MapInfo.Windows.Controls.StyleSampleBitmapButton);
                        btnStyle.TextStyle = _frameThemeSetting.SubTitleTextStyle;
                        btnStyle.Update();
                        btnStyle.Refresh();
                    }

                    var btnBottomCaptionTextStyle = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonBorder", true);
                    if (btnBottomCaptionTextStyle.Length > 0)
                    {
                        MapInfo.Windows.Controls.StyleSampleBitmapButton btnStyle = (btnBottomCaptionTextStyle[0] as MapInfo.Windows.Controls.StyleSampleBitmapButton);
                        btnStyle.LineStyle = _frameThemeSetting.DisplayBorderTextStyle;
                        btnStyle.Update();
                        btnStyle.Refresh();
                    }

                    var checkBoxShowBorder = modifyThemeLegendControl.Controls.Find("checkBoxShowBorder", true);

                    if (checkBoxShowBorder.Length > 0 && _frameThemeSetting.ShowDisplayBorder)
                    {
                        (checkBoxShowBorder[0] as MapInfo.Windows.Controls.CheckBox).Checked = true;
                    }
                    else if (checkBoxShowBorder.Length > 0)
                    {
                        (checkBoxShowBorder[0] as MapInfo.Windows.Controls.CheckBox).Checked = false;
                    }

                    var btnRangeLabelTextStyle = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonLabelFont", true);
                    if (btnRangeLabelTextStyle.Length > 0)
                    {
                        MapInfo.Windows.Controls.StyleSampleBitmapButton btnStyle = (btnRangeLabelTextStyle[0] as MapInfo.Windows.Controls.StyleSampleBitmapButton);
                        btnStyle.TextStyle = _frameThemeSetting.RangeLabelTextStyle;
                        btnStyle.Update();
                        btnStyle.Refresh();
                    }

                    // Only one of the two order buttons is checked, chosen by Assending.
                    if (_frameThemeSetting.Assending)
                    {
                        var radioButtonAscending = modifyThemeLegendControl.Controls.Find("radioButtonAscending", true);
                        if (radioButtonAscending.Length > 0)
                        {
                            (radioButtonAscending[0] as MapInfo.Windows.Controls.RadioButton).Checked = true;
                        }
                    }
                    else
                    {
                        var radioButtonDescending = modifyThemeLegendControl.Controls.Find("radioButtonDescending", true);
                        if (radioButtonDescending.Length > 0)
                        {
                            (radioButtonDescending[0] as MapInfo.Windows.Controls.RadioButton).Checked = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Shows the Dot Density Dialog 
        /// </summary>
        /// <returns>True when user apply created dot density else returns false</returns>
        public bool ShowDotDensityDialog()
        {
            //remove all frames and add new frame for dot density

            if (this.legendControlPreview.Legend == null)
            {
                // Rebuilds the preview legend and frame with Arial 9 fonts and a bold title, then
                // loads the frame from ThemeManager's stored settings.
                this.ClearDotDensityLegend();
                MapInfo.Styles.Font TitleStyle = new MapInfo.Styles.Font("Arial", 9);
                TitleStyle.TextDecoration = MapInfo.Styles.TextDecoration.Bold;
                MapInfo.Styles.Font SubTitleStyle = new MapInfo.Styles.Font("Arial", 9);
                MapInfo.Styles.Font RowTextStyle = new MapInfo.Styles.Font("Arial", 9);

                Legend legend = this.legendControlPreview.Legend;

                if (this.legendControlPreview.Legend == null)
                {
                    legend = _map.Legends.CreateLegend(new Size(5, 5));

                }
                this.legendControlPreview.Legend = legend;

                _frame = CreateDotDensityLegendFrame(this.legendControlPreview.Legend, TitleStyle, SubTitleStyle, RowTextStyle);

                _originalFrame = _frame;
                if (_frame == null)
                    _showLegendTab = false;
                else
                    _showLegendTab = true;
                // This subscription is not null-guarded, unlike the one in the constructor, so a
                // frame must exist here.
                _frame.Changed += new LegendFrameChangedEventHandler(LegendPreview_LegendFrameChanged);
                _theme.Changed += new EventHandler(RangeTheme_Changed);

                Setup();
                // Reads ThemeManager.Instance.DotDensityFrameThemeSettings without a null check,
                // so those settings must be set before this call.
                _frame.Title = ThemeManager.Instance.DotDensityFrameThemeSettings.Title;
                _frame.TitleStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.TitleStyle;
                _frame.SubTitle = ThemeManager.Instance.DotDensityFrameThemeSettings.SubTitle;
                _frame.SubTitleStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.SubTitleStyle;
                _frame.RowTextStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.RowTextStyle;
                _frame.Ascending = ThemeManager.Instance.DotDensityFrameThemeSettings.Assending;
                _frame.Border = ThemeManager.Instance.DotDensityFrameThemeSettings.Border;
                _frame.BorderLineStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.BorderStyle;

                var txtSelectedLabel = this.Controls.Find("textBoxSelectedLabel", true);

                if (txtSelectedLabel.Length > 0)
                {
                    txtSelectedLabel[0].Text = ThemeManager.Instance.DotDensityFrameThemeSettings.RangeLabel;
                }

                // Hides the border style button in this branch.
                var btnBottomCaptionTextStyle = this.Controls.Find("styleSampleBitmapButtonBorder", true);
                if (btnBottomCaptionTextStyle.Length > 0)
                {
                    btnBottomCaptionTextStyle[0].Visible = false;
                }
                var checkBoxShowRangeCount = modifyThemeLegendControl.Controls.Find("checkBoxShowCount", true);

                if (checkBoxShowRangeCount.Length > 0)
                {
                    (checkBoxShowRangeCount[0] as MapInfo.Windows.Controls.CheckBox).Checked = ThemeManager.Instance.DotDensityFrameThemeSettings.ShowRangeCount;
                }

                var checkBoxShowRangeLabel = modifyThemeLegendControl.Controls.Find("checkBoxShowLabel", true);

                if (checkBoxShowRangeLabel.Length > 0)
                {
                    (checkBoxShowRangeLabel[0] as MapInfo.Windows.Controls.CheckBox).Checked = ThemeManager.Instance.DotDensityFrameThemeSettings.ShowRangeLabel;
                }
            }
            else
            {

                MapInfo.Styles.Font TitleStyle = new MapInfo.Styles.Font("Arial", 9);
                TitleStyle.TextDecoration = MapInfo.Styles.TextDecoration.Bold;
                MapInfo.Styles.Font SubTitleStyle = new MapInfo.Styles.Font("Arial", 9);
                MapInfo.Styles.Font RowTextStyle = new MapInfo.Styles.Font("Arial", 9);

                // With an existing legend, only the show-label state, the range label and the
                // frame properties are refreshed from stored settings.
                var checkBoxShowRangeLabel = modifyThemeLegendControl.Controls.Find("checkBoxShowLabel", true);

                if (checkBoxShowRangeLabel.Length > 0)
                {
                    (checkBoxShowRangeLabel[0] as MapInfo.Windows.Controls.CheckBox).Checked = ThemeManager.Instance.DotDensityFrameThemeSettings.ShowRangeLabel;
                }

                // The range label comes from the dialog's own snapshot, when one has been
                // assigned.
                if (_DotDensityFrameThemeSettings != null)
                {
                    var txtSelectedLabel = this.Controls.Find("textBoxSelectedLabel", true);

                    if (txtSelectedLabel.Length > 0)
                    {
                        txtSelectedLabel[0].Text = _DotDensityFrameThemeSettings.RangeLabel;
                    }
                }
                _frame.Title = ThemeManager.Instance.DotDensityFrameThemeSettings.Title;
                _frame.TitleStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.TitleStyle;
                _frame.SubTitle = ThemeManager.Instance.DotDensityFrameThemeSettings.SubTitle;
                _frame.SubTitleStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.SubTitleStyle;
                _frame.RowTextStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.RowTextStyle;
                _frame.Ascending = ThemeManager.Instance.DotDensityFrameThemeSettings.Assending;
                _frame.Border = ThemeManager.Instance.DotDensityFrameThemeSettings.Border;
                _frame.BorderLineStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.BorderStyle;
            }

            // Modal. The result is OK only through ApplyDotDensity; Cancel and the window close
            // box give Cancel.
            if (ShowDialog() == DialogResult.OK)
            {
                // Stores the OK snapshot as the shared settings before recalculating, so
                // RecalculateDotDensityThemes reads these values back.
                ThemeManager.Instance.DotDensityFrameThemeSettings = this._DotDensityFrameThemeSettings;
                RecalculateDotDensityThemes();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Does nothing without a selected layer. A title edited away from the layer's VarName is
        /// kept in the snapshot; otherwise the frame and checkboxes are reloaded from
        /// ThemeManager's settings.
        /// </summary>
        public void RecalculateDotDensityThemes()
        {
            if (ThemeManager.Instance.DotDensitySelectedLayer != null)
            {
                if (_frame.Title != ThemeManager.Instance.DotDensitySelectedLayer.VarName)
                {
                    string origTitle = ThemeManager.Instance.DotDensitySelectedLayer.VarName;
                    this._DotDensityFrameThemeSettings.Title = _frame.Title;
                    this._DotDensityFrameThemeSettings.SubTitle = _frame.SubTitle;
                }
                else
                {
                    _frame.Title = ThemeManager.Instance.DotDensityFrameThemeSettings.Title;

                    _frame.TitleStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.TitleStyle;
                    _frame.SubTitle = ThemeManager.Instance.DotDensityFrameThemeSettings.SubTitle;
                    _frame.SubTitleStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.SubTitleStyle;
                    _frame.RowTextStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.RowTextStyle;
                    _frame.Ascending = ThemeManager.Instance.DotDensityFrameThemeSettings.Assending;
                    _frame.Border = ThemeManager.Instance.DotDensityFrameThemeSettings.Border;
                    _frame.BorderLineStyle = ThemeManager.Instance.DotDensityFrameThemeSettings.BorderStyle;

                    var checkBoxShowRangeLabel = this.Controls.Find("checkBoxShowLabel", true);

                    if (checkBoxShowRangeLabel.Length > 0)
                    {
                        (checkBoxShowRangeLabel[0] as MapInfo.Windows.Controls.CheckBox).Checked = ThemeManager.Instance.DotDensityFrameThemeSettings.ShowRangeLabel;
                    }
                   
                    var checkBoxShowRangeCount = modifyThemeLegendControl.Controls.Find("checkBoxShowCount", true);

                    if (checkBoxShowRangeCount.Length > 0)
                    {
                        (checkBoxShowRangeCount[0] as MapInfo.Windows.Controls.CheckBox).Checked = ThemeManager.Instance.DotDensityFrameThemeSettings.ShowRangeCount;
                    }
                }

                // Recalculate and then Regenerate rebuild the frame from the theme. Title and
                // subtitle are saved first, and restored if regeneration changed the title.
                _frame.Recalculate();
                string origTitle1 = _frame.Title;
                string origSubTitle1 = _frame.SubTitle;
                _frame.Regenerate();
                if (_frame.Title != origTitle1)
                {
                    _frame.Title = origTitle1;
                    _frame.SubTitle = origSubTitle1;
                }
                // Reloads the legend control and preview from the rebuilt frame.
                modifyThemeLegendControl.Setup(_frame);
                this.legendControlPreview.Update();
            }
        }    

        /// <summary>
        /// Copies stored settings into a fresh snapshot and into the frame. With useAsTemplate
        /// true, the stored range label is not applied; instead, the frame's current first row text
        /// is written back into both themeSettings and the snapshot. _frame must not be null.
        /// </summary>
        public void RestoreLegendsFrameThemeSettings(LegendsFrameThemeSettings themeSettings, bool useAsTemplate)
        {
            this._DotDensityFrameThemeSettings = new LegendsFrameThemeSettings();
            this._DotDensityFrameThemeSettings.Title = themeSettings.Title;
            this._DotDensityFrameThemeSettings.TitleStyle = themeSettings.TitleStyle;
            this._DotDensityFrameThemeSettings.SubTitle = themeSettings.SubTitle;
            this._DotDensityFrameThemeSettings.SubTitleStyle = themeSettings.SubTitleStyle;
            this._DotDensityFrameThemeSettings.RowTextStyle = themeSettings.RowTextStyle;
            this._DotDensityFrameThemeSettings.Assending = themeSettings.Assending;

            // ShowRangeLabel is copied only when a range label exists; otherwise the snapshot
            // keeps its default.
            if (String.IsNullOrEmpty(themeSettings.RangeLabel) == false)
            {
                if (!useAsTemplate)
                    this._DotDensityFrameThemeSettings.RangeLabel = themeSettings.RangeLabel;
                this._DotDensityFrameThemeSettings.ShowRangeLabel = themeSettings.ShowRangeLabel;
            }
            
            this._DotDensityFrameThemeSettings.ShowLegendLabelString = themeSettings.ShowLegendLabelString;

            this._DotDensityFrameThemeSettings.Border = themeSettings.Border;
            this._DotDensityFrameThemeSettings.BorderStyle = themeSettings.BorderStyle;

            this._DotDensityFrameThemeSettings.ShowRangeCount = themeSettings.ShowRangeCount;
            this._DotDensityFrameThemeSettings.ShowEmptyRanges = themeSettings.ShowEmptyRanges;
            
            _frame.Title = themeSettings.Title;
            _frame.TitleStyle = themeSettings.TitleStyle;
            _frame.SubTitle = themeSettings.SubTitle;
            _frame.SubTitleStyle = themeSettings.SubTitleStyle;
            _frame.RowTextStyle = themeSettings.RowTextStyle;
            _frame.Ascending = themeSettings.Assending;
            // The first row holds the single dot density label; this is guarded for frames with no
            // rows.
            if (_frame.Rows != null && _frame.Rows.Count > 0 && String.IsNullOrEmpty(themeSettings.RangeLabel) == false)
            {
                if (!useAsTemplate)
                    _frame.Rows[0].Text = themeSettings.RangeLabel;
                else
                {
                    themeSettings.RangeLabel = _frame.Rows[0].Text;
                    this._DotDensityFrameThemeSettings.RangeLabel = themeSettings.RangeLabel;
                }
            }

            // The hidden checkbox mirrors ShowRangeLabel even when no range label was given.
            this.checkUseCustomRangeLabels.Checked = themeSettings.ShowRangeLabel;
            
            _frame.Border = themeSettings.Border;
            _frame.BorderLineStyle = themeSettings.BorderStyle;
            _frame.ShowCount = themeSettings.ShowRangeCount;
            _frame.ShowEmptyRanges = themeSettings.ShowEmptyRanges;

            // Reloads the legend control so its widgets show the restored frame.
            modifyThemeLegendControl.Setup(_frame);
        }      
        #endregion

        #region EventHandler
        /// <summary>
        /// Processes pending messages once the dialog has closed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ModifyDotDensityThemeDlg_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Pumps pending window messages after the dialog closes.
            Application.DoEvents();
        }

        /// <summary>
        /// Recomputes the maximum number of dots from the changed value per dot
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void modifyDotDensityThemeControl_ValuePerDotChanged(object sender, EventArgs e)
        {
            // Converts a value per dot back into a dot count: the maximum data value divided by
            // the clone's value per dot, clamped to 1-999. Example: maximum 5000 and 20 per dot
            // give 250 dots. Setting BaseDotValues raises ValueChanged, which recomputes
            // 5000/250=20, so the two stay consistent.
            try
            {
                decimal dBaseDefaultValue = this.BaseDotValues;
                decimal dMaxMaxValueDot;
                // Called here only for its out parameter, the layer's maximum data value.
                GetPerDotValue(LANVARIO.Map.Manager.ThemeManager.Instance.ApplyDotDensityThemeLayer.Alias, ref dBaseDefaultValue, out dMaxMaxValueDot);

                // A value per dot of 0 makes decimal division throw; the catch below routes that
                // exception to the policy.
                decimal dMaxDots = dMaxMaxValueDot / (decimal)_theme.ValuePerDot;
                if (dMaxDots > 999)
                    this.BaseDotValues = 999;
                else if (dMaxDots < 1)
                    this.BaseDotValues = 1;
                else
                    this.BaseDotValues = dMaxDots;

                (modifyThemeLegendControl.Controls.Find("buttonDefaults", true)[0] as MapInfo.Windows.Controls.Button).PerformClick();
            }
            catch (Exception ex)
            {
                // The Defaults click above is reached only if every step before it succeeds.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Legend control style sample refresh after text and color change
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void LegendPreview_LegendFrameChanged(object sender, EventArgs e)
        {
            // Repaints the preview synchronously after any frame edit.
            this.legendControlPreview.Invalidate();
            this.legendControlPreview.Update();
        }

        /// <summary>
        /// Marks the display as customized and applies the dot density settings
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonAccept_Click(object sender, EventArgs e)
        {
            // A direct call with a null sender applies the changes without marking the display as
            // custom.
            if (sender != null)
                this.IsCustomDisplay = true;

            ApplyDotDensity();
        }

        /// <summary>
        /// Restores the dialog to the default settings
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnRestoreDefault_Click(object sender, EventArgs e)
        {
            // Restores ThemeManager's default settings; ApplySettings ignores a null value.
            ApplySettings(ThemeManager.Instance._DefaultDotDensityFrameThemeSettings);
        }

        private void tabControlModifyTheme_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Reloads the legend control whenever the Legend tab is shown, so it reflects edits
            // made on the Settings tab.
            if (this.tabControlModifyTheme.SelectedIndex == 1)
                modifyThemeLegendControl.Setup(_frame);
        }

        private void buttonCancel_Click(object sender, EventArgs e)
        {
            // Reverts the clone from the caller's theme, which stays untouched. The designer's
            // Cancel DialogResult closes the dialog.
            _theme.Apply(_originalTheme);
            if (_showLegendTab)
            {
                _frame.Apply(_originalFrame);
            }
            // Cancelling still marks the dialog as opened, and also sets the cancel flag.
            ThemeManager.Instance.IsLastDotDensityThemeDlgOpen = true;
            ThemeManager.Instance.IsDotDensityDialogCancel = true;
        }
      
        /// <summary>
        /// Re-calculates values based on updated max dot and prepares legend with re-format.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void numericUpDownMaxDots_ValueChanged(object sender, EventArgs e)
        {            
            // Turns the dot count into a value per dot, then writes it to the clone and the units
            // box. Example: maximum 5000 and 50 dots give 100.00.
            decimal dBaseDefaultValue = numericUpDownMaxDots.Value;
            decimal dMaxMaxValueDot;
            double dValuePerDot = GetPerDotValue(LANVARIO.Map.Manager.ThemeManager.Instance.ApplyDotDensityThemeLayer.Alias, ref dBaseDefaultValue, out dMaxMaxValueDot);
            _theme.ValuePerDot = dValuePerDot;

            var textBox = modifyDotDensityThemeControl.Controls.Find("numericTextBoxUnits", true);
            if (textBox.Length > 0)
            {
                textBox[0].Text = dValuePerDot.ToString();
            }

            // Changing the dot count clears LabelEdit on both the dialog snapshot and the shared
            // settings.
            if (_DotDensityFrameThemeSettings != null)
            {
                _DotDensityFrameThemeSettings.LabelEdit = false;
            }

            if (ThemeManager.Instance.DotDensityFrameThemeSettings != null)
            {
                ThemeManager.Instance.DotDensityFrameThemeSettings.LabelEdit = false;
            }            
        }

        /// <summary>
        /// Checks the typed text when focus leaves the spinner; non-numeric text is ignored. An
        /// out-of-range number shows a message and returns focus to the spinner.
        /// </summary>
        private void numericUpDownMaxDots_LostFocus(object sender, EventArgs e)
        {
            long result = 0;

            if (Int64.TryParse(numericUpDownMaxDots.Text, out result) == true)
            {
                if (result <= 0 || result > 999)
                {
                    System.Windows.Forms.MessageBox.Show("Please enter a value between 1 and 999.");
                    numericUpDownMaxDots.Focus();
                }
            }
        }

        /// <summary>
        /// Runs when focus leaves the units box. Unparsable text becomes 0. A value outside [min,
        /// max] is reset to min before the message is shown. Example: with min 5.01 and max 5000,
        /// typing 6000 sets the box back to 5.01.
        /// </summary>
        private void numericTextBoxUnits_ValueChanged(object sender, EventArgs e)
        {
            double val;
            double.TryParse((sender as MapInfo.Windows.Controls.TextBox).Text, out val);

            if (!(val >= min && val <= max))
            {
                (sender as MapInfo.Windows.Controls.TextBox).Text = min.ToString();
                System.Windows.Forms.MessageBox.Show("Please enter valid value with in Min :" + min + " and Max :" + max);
            }
        }
        #endregion
    }
}
