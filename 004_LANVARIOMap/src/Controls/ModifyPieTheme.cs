/*
 * Runs a modal editor for a MapInfo pie chart theme and its legend frame, with a live preview
 * legend. The constructor gives each theme category a fill style, either stored ones from
 * ThemeManager.Instance or a six-colour palette read from the map control. It then clones the
 * theme, so edits go to a working copy while the live theme is kept for Cancel. A ThemeLegendFrame
 * built from the copy sits on a preview legend, and named child controls of the MapInfo editing
 * controls are looked up at run time to hook repaint and validation handlers. Applying stores fill
 * styles, expressions and legend settings in ThemeManager, copies the working theme onto the live
 * one and runs FormClose, which empties the preview and removes the temporary legend from the map.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Data;
using System.Linq;

using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Mapping.Thematics;
using MapInfo.Mapping.Legends;
using MapInfo.Styles;
using LANVARIO.Map.Manager;
using MapInfo.Windows.Controls;
using LANVARIO.Map.Entities;

using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Dialog around two MapInfo editing controls: modifyPieThemeControl edits the working theme's
    /// styles, and modifyThemeLegendControl edits the legend frame shown in legendControlPreview.
    /// </summary>
    public class ModifyPieTheme : System.Windows.Forms.Form
    {
        #region constructors

        /// <summary>
        /// Snapshot of the legend frame's settings. setLegendPieSetting,
        /// RestoreLegendsFrameThemeSettings or the PieThemeFrame setter fill it. ShowPieChartDialog
        /// reads it when it rebuilds the frame, and accepting publishes it to ThemeManager.
        /// </summary>
        private LegendsFrameThemeSettings _PieFrameThemeSettings = null;
        /// <summary>
        /// Six default slice colours filled by InitThemeColors; the constructor picks one per
        /// category by index modulo its length.
        /// </summary>
        private Color[] _DefaultTheme;
        /// <summary>
        /// Default constructor - not for general use, the dialog requires a Map object
        /// </summary>
        private ModifyPieTheme()
        {
            // Only builds the controls; mapControl, _map, both themes and _frame stay unset on an
            // instance made this way.
            InitializeComponent();
            this.ShowIcon = false;
        }

        #region ModifyPieTheme constructor

        /// <summary>
        /// PieTheme constructor requires a Map object
        /// </summary>
        public ModifyPieTheme(MapControl mapControl, PieTheme theme)
        {
            // mapControl is stored before InitThemeColors runs, because that method reads the
            // palette strings from it.
            this.mapControl = mapControl;
            _map = mapControl.Map.Map;
            // The designer controls must exist before legendControlPreview is read below.
            InitializeComponent();
            InitThemeColors();

            //initialize the legend
            Legend legend = legendControlPreview.Legend;

            if (legendControlPreview.Legend == null)
            {
                // Without a preview legend, a 5 by 5 legend is created in the map's legend
                // collection and given to the preview. FormClose removes it again.
                legend = _legend = _map.Legends.CreateLegend(new Size(5, 5));
            }

            // If CreateLegend returned null, the preview keeps no legend and the frame built below
            // has nowhere to go.
            if (legend != null)
            {
                legendControlPreview.Legend = legend;
            }

            // With no stored fill styles, or fewer than there are categories, every category gets
            // the default solid palette. The palette holds six colours, which repeat from the
            // seventh category on.
            if ((ThemeManager.Instance.ThemePieFillStyle == null))
            {
                for (int i = 0; i < theme.Categories.Count; i++)
                {
                    // pattern 2 is a solid fill
                    SimpleInterior simpleInterior = new SimpleInterior(2, _DefaultTheme[i % _DefaultTheme.Length], _DefaultTheme[i % _DefaultTheme.Length], false);
                    theme.Categories[i].FillStyle = simpleInterior;
                }
            }
            else if ((ThemeManager.Instance.ThemePieFillStyle!= null) && (ThemeManager.Instance.ThemePieFillStyle.Count < theme.Categories.Count))
            {
                // Same fill as the null case. A stored list shorter than the category count is not
                // mixed with palette colours; every category gets a palette colour instead.
                for (int i = 0; i < theme.Categories.Count; i++)
                {
                    SimpleInterior simpleInterior = new SimpleInterior(2, _DefaultTheme[i % _DefaultTheme.Length], _DefaultTheme[i % _DefaultTheme.Length], false);
                    theme.Categories[i].FillStyle = simpleInterior;
                }
            }
            else
            {

                    // Here the stored list holds at least one style per category, so styles are
                    // copied by index. Style i goes to category i, and any extra stored styles are
                    // ignored.
                    if (ThemeManager.Instance.DefaultPieChartChangeSettings == null)
                    {

                        if (ThemeManager.Instance.ThemePieFillStyle.Count >= theme.Categories.Count)
                        {
                            for (int i = 0; i < theme.Categories.Count; i++)
                            {
                                theme.Categories[i].FillStyle = ThemeManager.Instance.ThemePieFillStyle[i];
                            }
                        }
                    }
                    else
                    {
                         // With the ChangeDisplay preference the categories keep the fill styles
                         // they arrived with. Any other preference overwrites them with the stored
                         // list.
                         if(ThemeManager.Instance.IsModifyPieApply != PieApplyPrefrence.ChangeDisplay)
                         {
                            for (int i = 0; i < theme.Categories.Count; i++)
                            {
                                theme.Categories[i].FillStyle = ThemeManager.Instance.ThemePieFillStyle[i];
                            }
                         }
                    }
            }
            // Clone the theme object and keep for Cancel operation
            _originalTheme = theme;

            // _theme is the working copy that the style controls edit (see Setup). Accepting
            // copies it onto _originalTheme in Apply, while Cancel copies _originalTheme back into
            // it, so the live theme only changes on accept.
            _theme = (PieTheme)theme.Clone();

            // CreatePieTheme reads _theme, so it has to follow the clone. It returns null when the
            // theme's table is closed.
            _frame = CreatePieTheme(legendControlPreview.Legend);
            modifyThemeLegendControl.Setup(_frame);

            legendControlPreview.Validated += new System.EventHandler(legendControlPreview_Validated);
            this.FormClosing += new FormClosingEventHandler(ModifyPieTheme_FormClosing);
            // Takes the first settings snapshot from the frame just built, so Restore Defaults and
            // a later rebuild have values to work from. With a null frame the snapshot stays null.
            this.setLegendPieSetting();
            Setup();
            // Starts as OK so that FormClose does not copy the original theme back unless Cancel
            // or Back has set Cancel.
            this.DialogResult = DialogResult.OK;

            // The inner controls are found by name through all descendants. A name that is not
            // found just leaves that handler unattached. Most of the handlers below repaint both
            // the preview and the legend settings control.
            Control[] boardercontrols = modifyThemeLegendControl.Controls.Find("checkBoxShowBorder", true);
            if (boardercontrols.Length > 0)
            {
                (boardercontrols[0] as System.Windows.Forms.CheckBox).CheckedChanged += new EventHandler(ModifyPieTheme_Boarder_CheckedChanged);
            }

            // Repaints of the border sample re-run the shared refresh, guarded against re-entry in
            // ModifyPieTheme_Invalidated.
            Control[] bordersamplecontrols = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonBorder", true);
            if (bordersamplecontrols.Length > 0)
            {
                (bordersamplecontrols[0] as StyleSampleBitmapButton).Invalidated += new InvalidateEventHandler(ModifyPieTheme_Invalidated);

            }

            Control[] labelshowcontrols = modifyThemeLegendControl.Controls.Find("checkBoxShowLabel", true);
            if (labelshowcontrols.Length > 0)
            {
                (labelshowcontrols[0] as System.Windows.Forms.CheckBox).CheckedChanged += new EventHandler(ModifyPieTheme_Boarder_CheckedChanged);
            }


            // Half-pie and graduated options live on the styles control, not on the legend
            // control, so they are searched there.
            Control[] halfpiescontrols = modifyPieThemeControl.Controls.Find("checkBoxHalfPies", true);
            if (halfpiescontrols.Length > 0)
            {
                (halfpiescontrols[0] as System.Windows.Forms.CheckBox).CheckedChanged += new EventHandler(ModifyPieTheme_Boarder_CheckedChanged);
            }




            Control[] checkboxgraduted= modifyPieThemeControl.Controls.Find("checkBoxGraduated", true);
            if (checkboxgraduted.Length > 0)
            {
                (checkboxgraduted[0] as System.Windows.Forms.CheckBox).CheckedChanged += new EventHandler(ModifyPieTheme_Boarder_CheckedChanged);
            }
            // The sort radio buttons use Click, so a change made in code through Checked does not
            // reach this handler.
            Control[] radiobuttonassending = modifyThemeLegendControl.Controls.Find("radioButtonAscending", true);
            if (radiobuttonassending.Length > 0)
            {
                (radiobuttonassending[0] as Control).Click += new EventHandler(ModifyPieTheme_Boarder_CheckedChanged);
            }

            Control[] radiobuttondissending = modifyThemeLegendControl.Controls.Find("radioButtonDescending", true);
            if (radiobuttondissending.Length > 0)
            {
                (radiobuttondissending[0] as Control).Click += new EventHandler(ModifyPieTheme_Boarder_CheckedChanged);
            }
            SubtitleText = modifyThemeLegendControl.Controls.Find("textBoxSubtitle", true);

            // Editing the selected range label repaints only the preview.
            Control[] customlabelcontrols = modifyThemeLegendControl.Controls.Find("textBoxSelectedLabel", true);
            if (customlabelcontrols.Length > 0)
            {
                (customlabelcontrols[0] as Control).TextChanged += new EventHandler(ModifyPieTheme_TextChanged);
            }
            // The start angle is checked when its box loses focus, not on each keystroke.
            Control[] controls = modifyPieThemeControl.Controls.Find("numericTextBoxStartAngle", true);
            if (controls.Length > 0)
            {
                controls[0].LostFocus += new EventHandler(this.ModifyPieTheme_LostFocus);
            }

            Control[] daiametercontrols = modifyPieThemeControl.Controls.Find("numericTextBoxDiameter", true);
            if (daiametercontrols.Length > 0)
            {
                daiametercontrols[0].LostFocus += new EventHandler(this.ModifyPieThemeDiameter_LostFocus);
            }
        }

        /// <summary>
        /// Accepts a start angle from 0 to 360 inclusive. Otherwise it shows a message and puts
        /// back a value. Any exception, such as a sender that is not a NumericTextBox, is
        /// swallowed.
        /// </summary>
        private void ModifyPieTheme_LostFocus(object sender, EventArgs e)
        {
            try
            {
                MapInfo.Windows.Controls.NumericTextBox NumTextBoxTheme = (MapInfo.Windows.Controls.NumericTextBox)sender;
                double val = 0.0d;
                // TryParse uses the current culture. For example, "400" parses but is above 360,
                // and "abc" fails to parse; both are rejected, while "0" and "360" pass.
                if (!double.TryParse(NumTextBoxTheme.Text, out val) || val > 360 || val < 0)
                {
                    MessageBox.Show("Valid Range is 0-360");
                    if (Theme != null)
                    {
                        // Theme returns _originalTheme, so the box is reset to the live theme's
                        // start angle, not to the value in the working copy.
                        NumTextBoxTheme.Text = Theme.StartAngle.ToString();
                    }
                    else
                    {
                        NumTextBoxTheme.Text = "180.00";
                    }
                }
            }
            catch
            { }
        }

        /// <summary>
        /// Shared repaint for border, label, half-pie, graduated and sort changes. It redraws the
        /// preview first, then pumps pending messages with DoEvents so that paint is processed,
        /// then redraws the legend settings control.
        /// </summary>
        private void ModifyPieTheme_Boarder_CheckedChanged(object sender, EventArgs e)
        {
            this.modifyThemeLegendControl.Invalidate();
            this.legendControlPreview.Invalidate();
            this.legendControlPreview.Update();
            this.legendControlPreview.Refresh();
            // DoEvents also runs any other queued input inside this handler before the second
            // redraw.
            System.Windows.Forms.Application.DoEvents();
            this.modifyThemeLegendControl.Invalidate();
            this.modifyThemeLegendControl.Update();
            this.modifyThemeLegendControl.Refresh();

        }

        /// <summary>
        /// Toggling AutoScroll off and back on makes the preview lay out its scroll region again,
        /// so the scroll bars follow a changed pie diameter.
        /// </summary>
        void ModifyPieThemeDiameter_LostFocus(object sender, EventArgs e)
        {
            this.legendControlPreview.AutoScroll = false;
            this.legendControlPreview.AutoScroll = true;

        }
        private void ModifyPieTheme_Invalidated(object sender, InvalidateEventArgs e)
        {
            // The refresh below invalidates the legend settings control with its children, this
            // border sample among them, which under Mono raises this event again; that nested
            // raise is skipped so the refresh does not recurse until the stack overflows.
            if (_refreshingBorderSample)
                return;
            // The flag is cleared in finally, so an exception in the refresh cannot leave later
            // border repaints blocked.
            _refreshingBorderSample = true;
            try
            {
                this.ModifyPieTheme_Boarder_CheckedChanged(sender, null);
            }
            finally
            {
                _refreshingBorderSample = false;
            }
        }
        void ModifyPieTheme_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Apply also calls this handler directly with null arguments, so FormClose can run
            // more than once for one dialog session.
            this.FormClose();
        }

        void ModifyPieTheme_TextChanged(object sender, EventArgs e)
        {
            // Update paints any pending invalid area now, and Refresh then forces a full repaint
            // of the preview.
            legendControlPreview.Update();
            legendControlPreview.Refresh();
        }

        #endregion //ModifyPieTheme constructor

        /// <summary>
        /// Refresh the legend settings control when the preview legend is validated.
        /// </summary>
        void legendControlPreview_Validated(object sender, EventArgs e)
        {
            // Keeps the settings control in step with the frame after the preview finishes
            // validation.
            modifyThemeLegendControl.Invalidate();
            modifyThemeLegendControl.Refresh();
        }

        /// <summary>
        /// Handle the ModifyPieThemeDlg closed event.
        /// </summary>
        private void ModifyPieThemeDlg_Closed(object sender, EventArgs e)
        {
            // Removes the temporary legend this form added to the map. The Contains check keeps
            // repeat calls harmless, and there are several: the Closed event, FormClose and the
            // error path in ShowPieChartDialog.
            if (_map.Legends.Contains(_legend))
            {
                _map.Legends.Remove(_legend);
            }
        }

        #endregion //constructors

        #region private event methods

        /// <summary>
        /// Handle the cancel button click:
        /// Restore the current theme and hide the dialog.
        /// Theme object does not get restored to the original.
        /// </summary>
        private void buttonCancel_Click(object sender, EventArgs e)
        {
            // The designer also gives this button DialogResult.Cancel, so when it is shown modally
            // the form closes and FormClose later sees Cancel.
            this.Visible = false;
            this.DialogResult = DialogResult.Cancel;
            // Copies the live theme back into the working copy and drops the edits; the live theme
            // itself is left untouched.
            _theme.Apply(_originalTheme);

            // If the preference was not to change the pie chart theme from the modify dialog,
            // restore the pie wizard settings
            if (ThemeManager.Instance.IsModifyPieApply != PieApplyPrefrence.ModifyPieDialog)
            {
                ThemeManager.Instance.MapConfigSetting.RestorePieWizardDialogBox();
            }

        }

        /// <summary>
        /// Handle the OK button click - close the dialog
        /// </summary>
        private void buttonAccept_Click(object sender, EventArgs e)
        {
            // A non-null sender marks the result as a custom display in ApplyModifyPieTheme.
            this.ApplyModifyPieTheme(sender);
        }
        private void ApplyModifyPieTheme(object sender)
        {
            // ShowPieChartDialog(false) passes null, and then IsCustomDisplay is left as it was.
            if (sender != null)
            {
                this.IsCustomDisplay = true;
            }
            // Takes a fresh snapshot of the frame and controls before the bin texts are replaced
            // below.
            setLegendPieSetting();
            Control[] customlabelcontrols = modifyThemeLegendControl.Controls.Find("listBoxLabels", true);
            if (customlabelcontrols.Length > 0)
            {

                // Without a frame this returns before Apply, so nothing is stored, the theme is
                // not applied and the dialog stays visible.
                if (_frame == null)
                    return;

                // Bin is rebuilt from the frame's row texts in row order, replacing the list box
                // items read by setLegendPieSetting. CreatePieTheme later reads Bin[i] for row i.
                _PieFrameThemeSettings.Bin = new System.Collections.Generic.List<string>();
                for (int i = 0; i < _frame.Rows.Count; i++)
                {
                    _PieFrameThemeSettings.Bin.Add(_frame.Rows[i].Text);
                }
            }
            this.Apply();
            // The settings are published only after Apply has updated the live theme.
            ThemeManager.Instance._PieFrameThemeCurrentSettings = _PieFrameThemeSettings;
            this.Visible = false;
        }

        /// <summary>
        /// Restore the default legend settings and rebuild the preview frame.
        /// </summary>
        private void btnRestoreDefault_Click(object sender, EventArgs e)
        {
            // CreatePieTheme appends its frame at the end of the legend, so the old frame is
            // cleared first or the preview would show two.
            legendControlPreview.Legend.Frames.Clear();
            _frame = CreatePieTheme(legendControlPreview.Legend);
            modifyThemeLegendControl.Setup(_frame);
            // The defaults go to the new frame. A null default leaves the frame and controls
            // unchanged, because ApplySettings checks for null.
            ApplySettings(ThemeManager.Instance._DefaultPieFrameThemeSettings);
        }

        /// <summary>
        /// Handle the back button click - return to the pie wizard.
        /// </summary>
        private void buttonBack_Click(object sender, EventArgs e)
        {
            try
            {
                // Cancel is set before the form closes, so FormClose copies the original theme
                // back into the working copy.
                this.DialogResult = DialogResult.Cancel;
                this.Visible = false;
                ThemeManager.Instance.MapConfigSetting.OpenPieWizardDialogBox();
            }
            catch (Exception ex)
            {
                // A wizard failure is passed to the exception policy, and the finally block still
                // closes this form.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                this.Close();
            }
        }

        /// <summary>
        /// Builds the pie legend frame for _theme on the given legend and returns it, or null when
        /// _theme is missing or its table is closed. The frame is appended to the legend, titled
        /// "Pie Chart" in underlined Arial 9, and given row texts from ThemeManager when a stored
        /// frame setting exists.
        /// </summary>
        private MapInfo.Mapping.Legends.ThemeLegendFrame CreatePieTheme(MapInfo.Mapping.Legends.Legend legend)
        {
            MapInfo.Mapping.Legends.ThemeLegendFrame frame = null;

            MapInfo.Styles.Font font = new MapInfo.Styles.Font("Arial", 9);
            font.TextDecoration = MapInfo.Styles.TextDecoration.Underline;
            MapInfo.Styles.Font rowTextFormat = new MapInfo.Styles.Font("Arial", 9);
            MapInfo.Styles.Font subTitleFormat = new MapInfo.Styles.Font("Arial", 9);
            if (_theme != null)
            {
                if (_theme.Table.IsOpen)
                {
                                            frame = LegendFrameFactory.CreateThemeLegendFrame("PieCircleChart",
                                                                                              "PieCircleChart_Alias",
                                                                                              _theme);



                    // Inserting at Frames.Count appends the frame after any that are already
                    // there.
                    legend.Frames.Insert(legend.Frames.Count, frame);
                    frame.Title = "Pie Chart";
                    frame.TitleStyle = font;
                    frame.SubTitleStyle = subTitleFormat;
                    frame.RowTextStyle = rowTextFormat;

                    int i = 0;
                    // Row i is paired with entry i of PieColumnsInformation, in its enumeration
                    // order.
                    var colTempvalleue = ThemeManager.Instance.PieColumnsInformation.ToArray();
                    for (; i < frame.Rows.Count; i++)
                    {


                        //to pass on the refresh-settings
                        if (ThemeManager.Instance.PieThemeFrame != null)
                        {
                            // With ShowRangeLabel, the stored Bin is used by index. For example,
                            // rows 0 to 2 with Bin ["A","B","C"] get A, B and C. Otherwise each
                            // row shows its column's VarName. Either list needs at least as many
                            // entries as the frame has rows.
                            if (ThemeManager.Instance.PieThemeFrame.ShowRangeLabel)
                            {

                                frame.Rows[i].Text = ThemeManager.Instance.PieThemeFrame.Bin[i];
                            }
                            else
                            {

                                frame.Rows[i].Text = colTempvalleue[i].Value.VarName;
                            }
                        }
                    }
                    if (ThemeManager.Instance.PieThemeFrame != null)
                    {
                        // The stored sort order is applied only when a stored frame setting
                        // exists; otherwise the factory's default stays.
                        frame.Ascending = ThemeManager.Instance.PieThemeFrame.Assending;
                    }

                }
            }
            return frame;
        }


        /// <summary>
        /// Releases the preview without showing the dialog. OK stops FormClose from copying the
        /// original theme back.
        /// </summary>
        public void Clean()
        {
            this.DialogResult = DialogResult.OK;
            this.FormClose();
        }

        /// <summary>
        /// Close
        /// </summary>
        public void FormClose()
        {

            // Clearing the frames first detaches the pie frame from the preview legend before the
            // legend is released.
            if (legendControlPreview != null && legendControlPreview.Legend != null && legendControlPreview.Legend.Frames != null)
                legendControlPreview.Legend.Frames.Clear();
            // Only a cancelled session with an open table restores the working copy from the live
            // theme, and Setup then reloads the style controls from it.
            if (this.DialogResult == DialogResult.Cancel && _originalTheme.Table.IsOpen)
            {
                _theme.Apply(_originalTheme);
                this.Setup();
            }

            //close out legend
            legendControlPreview.Legend = null;
            // Called directly as well, so the temporary legend leaves the map even when no Closed
            // event follows.
            this.ModifyPieThemeDlg_Closed(null, null);
        }
        /// <summary>
        /// Shows the dialog when isShow is true, or otherwise applies the current settings without
        /// showing it. If the preview lost its legend in an earlier FormClose, a new legend and
        /// frame are built first and filled from the stored settings, so _PieFrameThemeSettings
        /// must already be set. Failures go to the exception policy; in the shown case the preview
        /// is rebuilt once more and the dialog is opened anyway.
        /// </summary>
        public void ShowPieChartDialog(bool isShow)
        {
            try
            {
                Control[] controls = modifyPieThemeControl.Controls.Find("numericTextBoxDiameter", true);
                if (controls.Length > 0)
                {
                    // Focuses the diameter box and gives it back its own text after clearing it,
                    // so the box handles its value afresh, with the caret put at the start.
                    ActiveControl = controls[0];
                    String content = controls[0].Text;
                    controls[0].ResetText();
                    controls[0].Text = "";
                    controls[0].Text = content;
                    (controls[0] as MapInfo.Windows.Controls.NumericTextBox).Select(0, 0);

                }
                Control[] defaultcontrols = modifyThemeLegendControl.Controls.Find("buttonDefaults", true);
                if (defaultcontrols.Length > 0)
                {
                    // The current settings become the defaults only the first time, when none are
                    // stored yet. Later calls leave the defaults alone. Only the fields listed are
                    // copied; RangeLabel and Bin are not among them.
                    if (ThemeManager.Instance._DefaultPieFrameThemeSettings == null && _PieFrameThemeSettings != null)
                    {
                        ThemeManager.Instance._DefaultPieFrameThemeSettings = new LegendsFrameThemeSettings();
                        ThemeManager.Instance._DefaultPieFrameThemeSettings.Title = _PieFrameThemeSettings.Title;
                        ThemeManager.Instance._DefaultPieFrameThemeSettings.TitleStyle = _PieFrameThemeSettings.TitleStyle;
                        ThemeManager.Instance._DefaultPieFrameThemeSettings.SubTitle = _PieFrameThemeSettings.SubTitle;
                        ThemeManager.Instance._DefaultPieFrameThemeSettings.SubTitleStyle = _PieFrameThemeSettings.SubTitleStyle;
                        ThemeManager.Instance._DefaultPieFrameThemeSettings.RowTextStyle = _PieFrameThemeSettings.RowTextStyle;
                        ThemeManager.Instance._DefaultPieFrameThemeSettings.Assending = _PieFrameThemeSettings.Assending;

                        ThemeManager.Instance._DefaultPieFrameThemeSettings.Border = _PieFrameThemeSettings.Border;
                        ThemeManager.Instance._DefaultPieFrameThemeSettings.BorderStyle = _PieFrameThemeSettings.BorderStyle;
                        ThemeManager.Instance._DefaultPieFrameThemeSettings.ShowRangeCount = _PieFrameThemeSettings.ShowRangeCount;
                        ThemeManager.Instance._DefaultPieFrameThemeSettings.ShowEmptyRanges = _PieFrameThemeSettings.ShowEmptyRanges;
                        ThemeManager.Instance._DefaultPieFrameThemeSettings.ShowRangeLabel = _PieFrameThemeSettings.ShowRangeLabel;
                        ThemeManager.Instance._DefaultPieFrameThemeSettings.ShowDisplayBorder = _PieFrameThemeSettings.ShowDisplayBorder;
                        ThemeManager.Instance._DefaultPieFrameThemeSettings.TitleTextStyle = _PieFrameThemeSettings.TitleTextStyle;
                        ThemeManager.Instance._DefaultPieFrameThemeSettings.SubTitleTextStyle = _PieFrameThemeSettings.SubTitleTextStyle;
                        ThemeManager.Instance._DefaultPieFrameThemeSettings.DisplayBorderTextStyle = _PieFrameThemeSettings.DisplayBorderTextStyle;
                        ThemeManager.Instance._DefaultPieFrameThemeSettings.RangeLabelTextStyle = _PieFrameThemeSettings.RangeLabelTextStyle;
                    }
                    (defaultcontrols[0] as System.Windows.Forms.Button).Click += new EventHandler(btnRestoreDefault_Click);
                }

                // After FormClose the preview has no legend, so reopening builds a new temporary
                // legend and a new frame.
                if (legendControlPreview.Legend == null)
                {
                    Legend legend = null;

                        legend = _legend = _map.Legends.CreateLegend(new Size(5, 5));
                    
                    if (legend != null)
                    {
                        legendControlPreview.Legend = legend;
                    }
                    _frame = CreatePieTheme(legendControlPreview.Legend);
                    if (_frame == null)
                        return;
                    // Pushes the stored snapshot onto the new frame before Setup, so the settings
                    // control shows these values.
                    _frame.Title = _PieFrameThemeSettings.Title;
                    _frame.TitleStyle = _PieFrameThemeSettings.TitleStyle;
                    _frame.SubTitle = _PieFrameThemeSettings.SubTitle;
                    _frame.SubTitleStyle = _PieFrameThemeSettings.SubTitleStyle;
                    _frame.RowTextStyle = _PieFrameThemeSettings.RowTextStyle;
                    _frame.Ascending = _PieFrameThemeSettings.Assending;
                    _frame.Border = _PieFrameThemeSettings.Border;
                    _frame.BorderLineStyle = _PieFrameThemeSettings.BorderStyle;
                    modifyThemeLegendControl.Setup(_frame);
                    Control[] customlabelcontrols = modifyThemeLegendControl.Controls.Find("textBoxSelectedLabel", true);

                    // The stored label text goes back only if the custom-labels box was already
                    // checked. The box is set from the settings just afterwards.
                    if (customlabelcontrols.Length > 0 && _PieFrameThemeSettings.RangeLabel != null && checkUseCustomRangeLabels.Checked)
                    {
                        customlabelcontrols[0].Text = _PieFrameThemeSettings.RangeLabel;
                    }

                    checkUseCustomRangeLabels.Checked = _PieFrameThemeSettings.ShowRangeLabel;
                }
                if (isShow)
                {
                    // Copies each category's legend row visibility onto the frame row with the
                    // same index, so the frame needs at least as many rows as the theme has
                    // categories.
                    for (int i = 0; i < _theme.Categories.Count; i++)
                    {
                        MultiVariableThemeCategory category = _theme.Categories[i];
                        _frame.Rows[i].Visible = category.LegendRow.Visible;
                    }
                    ((System.Windows.Forms.ContainerControl)modifyThemeLegendControl).Validate();
                    modifyThemeLegendControl.Setup(_frame);

                    // Blocks until the dialog closes. The OK, Cancel and Back handlers do the
                    // applying or restoring themselves.
                    if (ShowDialog() == DialogResult.OK)
                    {
                        ((System.Windows.Forms.ContainerControl)modifyThemeLegendControl).Validate();
                    }
                }
                else
                {
                    // Runs the OK path without the dialog. The null sender leaves IsCustomDisplay
                    // unchanged.
                    ApplyModifyPieTheme(null);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                // A silent apply stops here. Otherwise the preview is rebuilt on a new legend, in
                // place of the one held so far, and the dialog is shown.
                if (!isShow)
                    return;
                try
                {
                    Legend legend = null;
                    // Removes the current temporary legend from the map before a new one takes its
                    // place.
                    this.ModifyPieThemeDlg_Closed(null, null);

                        legend = _legend = _map.Legends.CreateLegend(new Size(5, 5));

                    if (legend != null)
                    {
                        legendControlPreview.Legend = legend;
                    }
                    _frame = CreatePieTheme(legendControlPreview.Legend);

                    if (_frame == null)
                        return;
                    _frame.Title = _PieFrameThemeSettings.Title;
                    _frame.TitleStyle = _PieFrameThemeSettings.TitleStyle;
                    _frame.SubTitle = _PieFrameThemeSettings.SubTitle;
                    _frame.SubTitleStyle = _PieFrameThemeSettings.SubTitleStyle;
                    _frame.RowTextStyle = _PieFrameThemeSettings.RowTextStyle;
                    _frame.Ascending = _PieFrameThemeSettings.Assending;
                    _frame.Border = _PieFrameThemeSettings.Border;
                    _frame.BorderLineStyle = _PieFrameThemeSettings.BorderStyle;

                    Control[] customlabelcontrols = modifyThemeLegendControl.Controls.Find("textBoxSelectedLabel", true);

                    if (customlabelcontrols.Length > 0)
                    {
                        // Unlike the normal reopen, the stored range label is written whenever the
                        // box is found, whatever the checkbox state.
                        customlabelcontrols[0].Text = _PieFrameThemeSettings.RangeLabel;
                    }
                    checkUseCustomRangeLabels.Checked = _PieFrameThemeSettings.ShowRangeLabel;
                    modifyThemeLegendControl.Setup(_frame);
                    ShowDialog();
                }
                catch (Exception inner)
                {
                    ExceptionPolicy.HandleException(inner, "ExceptionPolicy");
                }
            }
        }
        /// <summary>
        /// Fills the six-colour default palette from six comma-separated strings on the map
        /// control. Each string gives red, green and blue as decimal integers, and Color.FromArgb
        /// makes an opaque colour. For example, "255,0,0" gives pure red. Non-numeric parts, fewer
        /// than three parts or values outside 0 to 255 throw; parts after the third are ignored.
        /// </summary>
        public void InitThemeColors()
        {
            // The palette is fixed at six colours. The constructor indexes it by category number,
            // modulo six.
            _DefaultTheme = new Color[6];
            String[] strArray = mapControl.DefaultPieChartColourList.FillColor1.Split(',');
            _DefaultTheme[0] = Color.FromArgb(System.Convert.ToInt32(strArray[0]), System.Convert.ToInt32(strArray[1]),
                                          System.Convert.ToInt32(strArray[2]));

            strArray = mapControl.DefaultPieChartColourList.FillColor2.Split(',');
            _DefaultTheme[1] = Color.FromArgb(System.Convert.ToInt32(strArray[0]), System.Convert.ToInt32(strArray[1]),
                                          System.Convert.ToInt32(strArray[2]));
             strArray = mapControl.DefaultPieChartColourList.FillColor3.Split(',');
             _DefaultTheme[2] = Color.FromArgb(System.Convert.ToInt32(strArray[0]), System.Convert.ToInt32(strArray[1]),
                                           System.Convert.ToInt32(strArray[2]));
             strArray = mapControl.DefaultPieChartColourList.FillColor4.Split(',');
             _DefaultTheme[3] = Color.FromArgb(System.Convert.ToInt32(strArray[0]), System.Convert.ToInt32(strArray[1]),
                                           System.Convert.ToInt32(strArray[2]));
             strArray = mapControl.DefaultPieChartColourList.FillColor5.Split(',');
             _DefaultTheme[4] = Color.FromArgb(System.Convert.ToInt32(strArray[0]), System.Convert.ToInt32(strArray[1]),
                                           System.Convert.ToInt32(strArray[2]));
             strArray = mapControl.DefaultPieChartColourList.FillColor6.Split(',');
             _DefaultTheme[5] = Color.FromArgb(System.Convert.ToInt32(strArray[0]), System.Convert.ToInt32(strArray[1]),
                                           System.Convert.ToInt32(strArray[2]));

        }

        #endregion //private event methods

        /// <summary>
        /// Loads the working copy, not the live theme, into the styles tab.
        /// </summary>
        private void Setup()
        {
            this.modifyPieThemeControl.Setup(this._theme);
        }

        /// <summary>
        /// Rebuilds ThemeManager's fill style and expression lists from the working copy and then
        /// copies the working copy onto the live theme. The lists are cleared when they already
        /// exist and created when missing. Entry i of each list belongs to category i; this is the
        /// stored list the constructor reads next time.
        /// </summary>
        private void Apply()
        {
            try
            {
                if (ThemeManager.Instance.ThemePieFillStyle == null)
                {
                    ThemeManager.Instance.ThemePieFillStyle = new List<BaseInterior>();
                }
                else
                {
                    ThemeManager.Instance.ThemePieFillStyle.Clear();
                }

                if (ThemeManager.Instance.ThemePieExpression == null)
                {
                    ThemeManager.Instance.ThemePieExpression = new List<string>();
                }
                else
                {
                    ThemeManager.Instance.ThemePieExpression.Clear();
                }

               
                for (int i = 0; i < _theme.Categories.Count; i++)
                {
                    ThemeManager.Instance.ThemePieFillStyle.Add(_theme.Categories[i].FillStyle);
                    ThemeManager.Instance.ThemePieExpression.Add(_theme.Categories[i].Expression);
                }


                // This is the only place where the edits reach the theme passed to the
                // constructor.
                _originalTheme.Apply(_theme);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // Runs even after an exception, so the session always ends as OK: the preview is
                // released and the working copy is not restored from the original.
                this.DialogResult = DialogResult.OK;
                this.ModifyPieTheme_FormClosing(null, null);
            }
        }

        /// <summary>
        /// Builds a new settings object from the frame and the legend controls and replaces the old
        /// snapshot. Fields not read here, such as ShowEmptyRanges, and any field whose control is
        /// not found, hold whatever a new LegendsFrameThemeSettings holds. With no frame it returns
        /// and keeps the previous snapshot.
        /// </summary>
        private void setLegendPieSetting()
        { 
              if (_frame == null)
                        return;
              _PieFrameThemeSettings = new LegendsFrameThemeSettings();
              _PieFrameThemeSettings.Title = _frame.Title;
              _PieFrameThemeSettings.TitleStyle = _frame.TitleStyle;
              _PieFrameThemeSettings.SubTitle = _frame.SubTitle;
              _PieFrameThemeSettings.SubTitleStyle = _frame.SubTitleStyle;
              _PieFrameThemeSettings.RowTextStyle = _frame.RowTextStyle;
              _PieFrameThemeSettings.Assending = _frame.Ascending;
              _PieFrameThemeSettings.Border = _frame.Border;
              _PieFrameThemeSettings.BorderStyle = _frame.BorderLineStyle;

                    StyleSampleBitmapButton controlGraphic = null;
                    Control[] titlefontcontrols = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonTitleFont", true);
                    if (titlefontcontrols.Length > 0)
                    {
                        controlGraphic = titlefontcontrols[0] as StyleSampleBitmapButton;
                        _PieFrameThemeSettings.TitleTextStyle = controlGraphic.TextStyle;
                    }

                    titlefontcontrols = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonSubtitleFont", true);
                    if (titlefontcontrols.Length > 0)
                    {
                        controlGraphic = titlefontcontrols[0] as StyleSampleBitmapButton;
                        _PieFrameThemeSettings.SubTitleTextStyle = controlGraphic.TextStyle;
                    }

                    titlefontcontrols = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonBorder", true);
                    if (titlefontcontrols.Length > 0)
                    {
                        controlGraphic = titlefontcontrols[0] as StyleSampleBitmapButton;
                        // The border sample's line style is stored in DisplayBorderTextStyle, and
                        // ApplySettings writes it back to the same button's LineStyle.
                        _PieFrameThemeSettings.DisplayBorderTextStyle = controlGraphic.LineStyle;
                    }

                    titlefontcontrols = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonLabelFont", true);
                    if (titlefontcontrols.Length > 0)
                    {
                        controlGraphic = titlefontcontrols[0] as StyleSampleBitmapButton;
                        _PieFrameThemeSettings.RangeLabelTextStyle = controlGraphic.TextStyle;
                    }

                    //CUSTOM LABEL
                    Control[] customlabelcontrols = modifyThemeLegendControl.Controls.Find("textBoxSelectedLabel", true);
                    if (customlabelcontrols.Length > 0)
                    {
                        _PieFrameThemeSettings.RangeLabel = customlabelcontrols[0].Text;
                    }
                    // ShowRangeLabel comes from the form's own checkbox, not from a control inside
                    // the legend control.
                    _PieFrameThemeSettings.ShowRangeLabel = checkUseCustomRangeLabels.Checked;

                    //SHOW RANGE COUNT
                    Control[] showcountcontrols = modifyThemeLegendControl.Controls.Find("checkBoxShowCount", true);
                    if (showcountcontrols.Length > 0)
                    {
                        _PieFrameThemeSettings.ShowRangeCount = (showcountcontrols[0] as MapInfo.Windows.Controls.CheckBox).Checked;
                    }

                    //BinDetail
                    Control[] bindetail = modifyThemeLegendControl.Controls.Find("listBoxLabels", true);
                    if (bindetail.Length > 0)
                    {
                        _PieFrameThemeSettings.Bin = new System.Collections.Generic.List<string>();
                        // OfType keeps only string items, in list order.
                        Array.ForEach((bindetail[0] as MapInfo.Windows.Controls.ListBox).Items.OfType<string>().ToArray(), item =>
                        {
                            _PieFrameThemeSettings.Bin.Add(item);
                        });

                    }

                    Control[] displayborder = modifyThemeLegendControl.Controls.Find("checkBoxShowBorder", true);
                    if (displayborder.Length > 0)
                    {
                        _PieFrameThemeSettings.ShowDisplayBorder = (displayborder[0] as MapInfo.Windows.Controls.CheckBox).Checked;
                    }
        }
        /// <summary>
        /// Writes a settings object onto the frame and onto the matching legend controls. It does
        /// nothing when the frame or the settings are null. Errors go to the exception policy, and
        /// anything already set before the failure stays set.
        /// </summary>
        private void ApplySettings(LegendsFrameThemeSettings _frameThemeSetting)
        {
            try
            {
                if ((_frame != null) && (_frameThemeSetting != null))
                {
                    //SET FRAME VAILUE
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

                    //setting the controls
                    Control[] controls = modifyThemeLegendControl.Controls.Find("textBoxTitle", true);
                    if (controls.Length > 0)
                    {
                        (controls[0] as MapInfo.Windows.Controls.TextBox).Text = _frameThemeSetting.Title;
                    }

                    controls = modifyThemeLegendControl.Controls.Find("textBoxSubtitle", true);
                    if (controls.Length > 0)
                    {
                        (controls[0] as MapInfo.Windows.Controls.TextBox).Text = _frameThemeSetting.SubTitle;

                    }

                    Control[] showcountcontrols = modifyThemeLegendControl.Controls.Find("checkBoxShowCount", true);
                    if (showcountcontrols.Length > 0)
                    {
                        if (_frameThemeSetting.ShowRangeCount)
                        {
                            (showcountcontrols[0] as MapInfo.Windows.Controls.CheckBox).Checked = true;

                        }
                        else
                        {
                            (showcountcontrols[0] as MapInfo.Windows.Controls.CheckBox).Checked = false;

                        }
                    }

                    // The settings drive the form's own custom-labels checkbox. checkBoxShowLabel
                    // is only used to decide whether to do so.
                    Control[] showRangeLabeltext = modifyThemeLegendControl.Controls.Find("checkBoxShowLabel", true);
                    if (showRangeLabeltext.Length > 0)
                    {
                        if (_frameThemeSetting.ShowRangeLabel)
                        {
                            checkUseCustomRangeLabels.Checked = true;

                        }
                        else
                        {
                            checkUseCustomRangeLabels.Checked = false;
                        }
                    }


                    // The loop sets the same box on each pass, so with one or more categories it
                    // ends checked, and with none it is left as it is.
                    if (showRangeLabeltext.Length > 0)
                    {
                        for (int i = 0; i < _theme.Categories.Count; i++)
                        {
                            (showRangeLabeltext[0] as MapInfo.Windows.Controls.CheckBox).Checked = true;
                        }
                    }

                    StyleSampleBitmapButton controlGraphic = null;
                    controls = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonTitleFont", true);
                    if (controls.Length > 0)
                    {
                        controlGraphic = controls[0] as StyleSampleBitmapButton;
                        controlGraphic.TextStyle = _frameThemeSetting.TitleTextStyle;
                        controlGraphic.Update();
                        controlGraphic.Refresh();

                    }

                    controls = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonSubtitleFont", true);
                    if (controls.Length > 0)
                    {
                        controlGraphic = controls[0] as StyleSampleBitmapButton;
                        controlGraphic.TextStyle = _frameThemeSetting.SubTitleTextStyle;
                        controlGraphic.Update();
                        controlGraphic.Refresh();

                    }


                    controls = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonBorder", true);
                    if (controls.Length > 0)
                    {
                        controlGraphic = controls[0] as StyleSampleBitmapButton;
                        controlGraphic.LineStyle = _frameThemeSetting.DisplayBorderTextStyle;
                        controlGraphic.Update();
                        controlGraphic.Refresh();

                    }

                    // Changing this box raises the CheckedChanged handler hooked in the
                    // constructor, which repaints the preview.
                    Control[] displayborder = modifyThemeLegendControl.Controls.Find("checkBoxShowBorder", true);
                    if (displayborder.Length > 0)
                    {
                        if (_frameThemeSetting.ShowDisplayBorder)
                        {
                            (displayborder[0] as MapInfo.Windows.Controls.CheckBox).Checked = true;

                        }
                        else
                        {
                            (displayborder[0] as MapInfo.Windows.Controls.CheckBox).Checked = false;
                        }
                    }

                    controls = modifyThemeLegendControl.Controls.Find("styleSampleBitmapButtonLabelFont", true);
                    if (controls.Length > 0)
                    {
                        controlGraphic = controls[0] as StyleSampleBitmapButton;
                        controlGraphic.TextStyle = _frameThemeSetting.RangeLabelTextStyle;
                        controlGraphic.Update();
                        controlGraphic.Refresh();

                    }

                    // Only one of the two radio buttons is set, and checking it in code clears its
                    // partner in the same group.
                    if (_frameThemeSetting.Assending)
                    {
                        Control[] assending = modifyThemeLegendControl.Controls.Find("radioButtonAscending", true);
                        if (assending.Length > 0)
                        {
                            (assending[0] as MapInfo.Windows.Controls.RadioButton).Checked = true;
                        }
                    }
                    else
                    {
                        Control[] desending = modifyThemeLegendControl.Controls.Find("radioButtonDescending", true);
                        if (desending.Length > 0)
                        {
                            (desending[0] as MapInfo.Windows.Controls.RadioButton).Checked = true;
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
        /// Restores persisted legend frame settings to the pie theme frame and the legend settings control.
        /// </summary>
        /// <param name="themeSettings">The persisted legend frame settings.</param>
        /// <param name="useAsTemplate">Not used.</param>
        public void RestoreLegendsFrameThemeSettings(LegendsFrameThemeSettings themeSettings, bool useAsTemplate)
        {
            _PieFrameThemeSettings = new LegendsFrameThemeSettings();
            _PieFrameThemeSettings.Title = themeSettings.Title;
            _PieFrameThemeSettings.TitleStyle = themeSettings.TitleStyle;
            _PieFrameThemeSettings.SubTitle = themeSettings.SubTitle;
            _PieFrameThemeSettings.SubTitleStyle = themeSettings.SubTitleStyle;
            _PieFrameThemeSettings.RowTextStyle = themeSettings.RowTextStyle;
            _PieFrameThemeSettings.Assending = themeSettings.Assending;
            _PieFrameThemeSettings.RangeLabel = themeSettings.RangeLabel;
            _PieFrameThemeSettings.ShowRangeLabel = themeSettings.ShowRangeLabel;
            _PieFrameThemeSettings.ShowLegendLabelString = themeSettings.ShowLegendLabelString;
            _PieFrameThemeSettings.Border = themeSettings.Border;
            _PieFrameThemeSettings.BorderStyle = themeSettings.BorderStyle;
            _PieFrameThemeSettings.ShowRangeCount = themeSettings.ShowRangeCount;
            _PieFrameThemeSettings.ShowEmptyRanges = themeSettings.ShowEmptyRanges;
            _PieFrameThemeSettings.ShowRangeLabel = themeSettings.ShowRangeLabel;
           
            checkUseCustomRangeLabels.Checked = _PieFrameThemeSettings.ShowRangeLabel;
            _frame.Title = themeSettings.Title;
            _frame.TitleStyle = themeSettings.TitleStyle;
            _frame.SubTitle = themeSettings.SubTitle;
            _frame.SubTitleStyle = themeSettings.SubTitleStyle;
            _frame.RowTextStyle = themeSettings.RowTextStyle;
            _frame.Ascending = themeSettings.Assending;

            _frame.Border = themeSettings.Border;
            _frame.BorderLineStyle = themeSettings.BorderStyle;
            _frame.ShowCount = themeSettings.ShowRangeCount;
            _frame.ShowEmptyRanges = themeSettings.ShowEmptyRanges;
                     
            // Setup refreshes the legend settings control from the frame whose fields were just
            // set.
            modifyThemeLegendControl.Setup(_frame);
        }

        #region public properties
        /// <summary>
        /// Return the currently modified theme object.
        /// </summary>
        public PieTheme Theme
        {
            // Returns the live theme given to the constructor, not the working copy, so edits show
            // here only after Apply.
            get
            {
                return _originalTheme;
            }
        }

        #endregion //public properties





        /// <summary>
        /// Perform required clean up for managed and unmanaged resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container when called from Dispose; finalizer calls go
            // straight to the base.
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }



        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.buttonBack = new MapInfo.Windows.Controls.Button();
            this.modifyThemeLegendControl = new MapInfo.Windows.Controls.ModifyThemeLegendControl();
            this.buttonApply = new MapInfo.Windows.Controls.Button();
            this.buttonAccept = new MapInfo.Windows.Controls.Button();
            this.tabPageLegend = new System.Windows.Forms.TabPage();
            this.checkUseCustomRangeLabels = new System.Windows.Forms.CheckBox();
            this.modifyPieThemeControl = new MapInfo.Windows.Controls.ModifyPieThemeControl();
            this.legendControlPreview = new MapInfo.Windows.Controls.LegendControl();
            this.tabControlModifyTheme = new MapInfo.Windows.Controls.TabControl();
            this.tabPageStyles = new System.Windows.Forms.TabPage();
            this.buttonCancel = new MapInfo.Windows.Controls.Button();
            this.tabPageLegend.SuspendLayout();
            this.tabControlModifyTheme.SuspendLayout();
            this.tabPageStyles.SuspendLayout();
            this.SuspendLayout();
            // 
            // buttonBack
            // 
            this.buttonBack.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.buttonBack.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.buttonBack.Location = new System.Drawing.Point(23, 491);
            this.buttonBack.Name = "buttonBack";
            this.buttonBack.Size = new System.Drawing.Size(76, 24);
            this.buttonBack.TabIndex = 11;
            this.buttonBack.Text = "<< Back";
            this.buttonBack.Visible = false;
            this.buttonBack.Click += new System.EventHandler(this.buttonBack_Click);
            // 
            // modifyThemeLegendControl
            // 
            this.modifyThemeLegendControl.Location = new System.Drawing.Point(4, 4);
            this.modifyThemeLegendControl.Name = "modifyThemeLegendControl";
            this.modifyThemeLegendControl.Size = new System.Drawing.Size(307, 544);
            this.modifyThemeLegendControl.TabIndex = 0;
            // 
            // buttonApply
            // 
            this.buttonApply.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.buttonApply.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.buttonApply.Location = new System.Drawing.Point(169, 491);
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Size = new System.Drawing.Size(76, 24);
            this.buttonApply.TabIndex = 10;
            this.buttonApply.Text = "Apply";
            this.buttonApply.Visible = false;
            // 
            // buttonAccept
            // 
            this.buttonAccept.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.buttonAccept.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.buttonAccept.Location = new System.Drawing.Point(545, 496);
            this.buttonAccept.Name = "buttonAccept";
            this.buttonAccept.Size = new System.Drawing.Size(76, 24);
            this.buttonAccept.TabIndex = 7;
            this.buttonAccept.Text = "OK";
            this.buttonAccept.Click += new System.EventHandler(this.buttonAccept_Click);
            // 
            // tabPageLegend
            // 
            this.tabPageLegend.Controls.Add(this.checkUseCustomRangeLabels);
            this.tabPageLegend.Controls.Add(this.modifyThemeLegendControl);
            this.tabPageLegend.Location = new System.Drawing.Point(4, 22);
            this.tabPageLegend.Name = "tabPageLegend";
            this.tabPageLegend.Size = new System.Drawing.Size(352, 458);
            this.tabPageLegend.TabIndex = 1;
            this.tabPageLegend.Text = "Legend";
            // 
            // checkUseCustomRangeLabels
            // 
            this.checkUseCustomRangeLabels.AutoSize = true;
            this.checkUseCustomRangeLabels.Location = new System.Drawing.Point(124, 386);
            this.checkUseCustomRangeLabels.Name = "checkUseCustomRangeLabels";
            this.checkUseCustomRangeLabels.Size = new System.Drawing.Size(171, 17);
            this.checkUseCustomRangeLabels.TabIndex = 1;
            this.checkUseCustomRangeLabels.Text = "Use Customized Range Labels";
            this.checkUseCustomRangeLabels.UseVisualStyleBackColor = true;
            // 
            // modifyPieThemeControl
            // 
            this.modifyPieThemeControl.Location = new System.Drawing.Point(4, 4);
            this.modifyPieThemeControl.Name = "modifyPieThemeControl";
            this.modifyPieThemeControl.Size = new System.Drawing.Size(348, 404);
            this.modifyPieThemeControl.TabIndex = 2;
            // 
            // legendControlPreview
            // 
            this.legendControlPreview.AutoScroll = true;
            this.legendControlPreview.Location = new System.Drawing.Point(369, 29);
            this.legendControlPreview.Name = "legendControlPreview";
            this.legendControlPreview.Size = new System.Drawing.Size(322, 456);
            this.legendControlPreview.TabIndex = 12;
            this.legendControlPreview.Text = "legendControl1";
            // 
            // tabControlModifyTheme
            // 
            this.tabControlModifyTheme.Controls.Add(this.tabPageStyles);
            this.tabControlModifyTheme.Controls.Add(this.tabPageLegend);
            this.tabControlModifyTheme.ItemSize = new System.Drawing.Size(42, 18);
            this.tabControlModifyTheme.Location = new System.Drawing.Point(5, 5);
            this.tabControlModifyTheme.Name = "tabControlModifyTheme";
            this.tabControlModifyTheme.SelectedIndex = 0;
            this.tabControlModifyTheme.Size = new System.Drawing.Size(360, 484);
            this.tabControlModifyTheme.TabIndex = 9;
            // 
            // tabPageStyles
            // 
            this.tabPageStyles.Controls.Add(this.modifyPieThemeControl);
            this.tabPageStyles.Location = new System.Drawing.Point(4, 22);
            this.tabPageStyles.Name = "tabPageStyles";
            this.tabPageStyles.Size = new System.Drawing.Size(352, 458);
            this.tabPageStyles.TabIndex = 0;
            this.tabPageStyles.Text = "Styles";
            // 
            // buttonCancel
            // 
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.buttonCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.buttonCancel.Location = new System.Drawing.Point(624, 497);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(76, 24);
            this.buttonCancel.TabIndex = 8;
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // ModifyPieTheme
            // 
            this.ClientSize = new System.Drawing.Size(703, 528);
            this.Controls.Add(this.buttonBack);
            this.Controls.Add(this.buttonApply);
            this.Controls.Add(this.buttonAccept);
            this.Controls.Add(this.legendControlPreview);
            this.Controls.Add(this.tabControlModifyTheme);
            this.Controls.Add(this.buttonCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "ModifyPieTheme";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Modify Pie Theme";
            this.Closed += new System.EventHandler(this.ModifyPieThemeDlg_Closed);
            this.Load += new System.EventHandler(this.ModifyPieTheme_Load);
            this.tabPageLegend.ResumeLayout(false);
            this.tabPageLegend.PerformLayout();
            this.tabControlModifyTheme.ResumeLayout(false);
            this.tabPageStyles.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        #region Component fields
        /// <summary>
        /// Source of the map and of the default palette strings.
        /// </summary>
        MapControl mapControl;

        MapInfo.Mapping.Map _map;
        /// <summary>
        /// Temporary legend created by this form and removed again by ModifyPieThemeDlg_Closed. It
        /// stays null if the preview already had a legend when the constructor ran.
        /// </summary>
        Legend _legend;
        /// <summary>
        /// True while ModifyPieTheme_Invalidated runs its refresh, so nested Invalidated events
        /// return at once.
        /// </summary>
        bool _refreshingBorderSample;
        PieTheme _theme = null;
        PieTheme _originalTheme = null;
        /// <summary>
        /// Pie frame on the preview legend. It is null when CreatePieTheme found no open table, and
        /// it is replaced on each rebuild.
        /// </summary>
        ThemeLegendFrame _frame;
        private MapInfo.Windows.Controls.Button buttonBack;
        private ModifyThemeLegendControl modifyThemeLegendControl;
        private MapInfo.Windows.Controls.Button buttonApply;
        private MapInfo.Windows.Controls.Button buttonAccept;
        private System.Windows.Forms.TabPage tabPageLegend;
        private ModifyPieThemeControl modifyPieThemeControl;
        private LegendControl legendControlPreview;
        private MapInfo.Windows.Controls.TabControl tabControlModifyTheme;
        private System.Windows.Forms.TabPage tabPageStyles;
        private MapInfo.Windows.Controls.Button buttonCancel;
        /// <summary>
        /// The form's own checkbox; it is the source and target of ShowRangeLabel in the settings
        /// snapshot.
        /// </summary>
        private System.Windows.Forms.CheckBox checkUseCustomRangeLabels;
        private System.Windows.Forms.Control[] SubtitleText;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;




        private void ModifyPieTheme_Load(object sender, EventArgs e)
        {
            // Tab 0 is the Styles page, added first in InitializeComponent, so each load opens on
            // the styles editor.
            this.tabControlModifyTheme.SelectTab(0);
        }

        #endregion //private fields and methods




        /// <summary>
        /// This form only sets it to true, from the OK button; a silent apply leaves it unchanged.
        /// </summary>
        public bool IsCustomDisplay { get; set; }

        /// <summary>
        /// Replaces the snapshot that ShowPieChartDialog uses to rebuild the frame. The next
        /// setLegendPieSetting replaces it again.
        /// </summary>
        public LegendsFrameThemeSettings PieThemeFrame
        {
            get
            {
                return _PieFrameThemeSettings;
            }
            set
            {
                _PieFrameThemeSettings = value;
            }
        }
        /// <summary>
        /// The back button starts hidden; callers reach it here to show it when the dialog is
        /// opened from the pie wizard.
        /// </summary>
        public MapInfo.Windows.Controls.Button BackButton
        {
            get { return buttonBack; }
        }
    }
}
