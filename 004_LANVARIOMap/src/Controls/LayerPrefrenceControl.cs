/*
 * A Windows Forms user control for editing one map layer's preferences: visibility, zoom visible
 * range, label option and one style of area, line or symbol type. Callers assign LayerStyle, and
 * SetStyleButtons works out the style's kind, stores it as the current style, shows it on the
 * matching button and in the sample, and enables only that button. The layerStyleType field
 * records the kind, so the LayerStyle getter returns the matching current style. Clicking the
 * enabled button opens a MapInfo style dialog seeded with the current style; on OK the current
 * style and previews are replaced, and the Limit methods then cap sizes on preview copies. The
 * label option is read from and written to the combo box, and SetLabelSourceOption applies it to
 * LabelSource and to MapState.AutoLabelLayerList.
 */
namespace LANVARIO.Map.Controls
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows.Forms;
    using MapInfo.Mapping;
    using MapInfo.Styles;
    using LANVARIO.Map.Manager;
    using LANVARIO.Map.Entities;
    using MapInfo.Geometry;
    using MapInfo.Windows.Dialogs;

    /// <summary>
    /// LayerPrefrenceControl
    /// </summary>
    public partial class LayerPrefrenceControl : UserControl
    {
        /// <summary>
        /// Border width cap, compared against LineWidth.Value, for the area button preview.
        /// LimitSampleAreaSize applies it in pixels.
        /// </summary>
        private const double _AreaButtonStyleSizeLimit = 1d;
        private const double _LineButtonStyleSizeLimit = 1d;
        /// <summary>
        /// Point size cap for the symbol button preview. A style of size 60 is shown on the button
        /// at 36.
        /// </summary>
        private const double _SymbolButtonStyleSizeLimit = 36d;
        /// <summary>
        /// Point size cap for the large styleSample1 preview. It only takes effect above 96, so a
        /// size of 100 is previewed at 96 while a size of 60 is previewed as is.
        /// </summary>
        private const double _SymbolSampleStyleSizeLimit = 96d;
        /// <summary>
        /// Largest point size offered by the symbol dialog's size combo box. Items above 48 are
        /// removed and its MaximumValue is set to 48 on first use of the dialog.
        /// </summary>
        private const double _SymbolSizeLimit = 48d;

        /// <summary>
        /// Created on the first click of the labels button and reused on later clicks.
        /// </summary>
        private LabelPreferencesDialog labelPreferencesDlg;
        private MapInfo.Mapping.Map map;
        private LabelSource labelSource;
        private LabelOption labelOption;

        /// <summary>
        /// Style dialogs are created lazily by the button click handlers and kept for reuse, so
        /// each is built only once per control.
        /// </summary>
        private AreaStyleDlg areaStyleDlg;
        private LineStyleDlg lineStyleDlg;
        private SymbolStyleDlg symbolStyleDlg;

        /// <summary>
        /// Fallback styles, built in InitializeControls. They fill the buttons that do not match
        /// the layer's style kind, and they seed a dialog when the matching current style is null.
        /// </summary>
        private AreaStyle defaultAreaStyle;
        private BaseLineStyle defaultLineStyle;
        private BasePointStyle defaultSymbolStyle;

        /// <summary>
        /// The styles the LayerStyle getter hands back. Only the one matching layerStyleType is
        /// meaningful; the others keep whatever value they last held.
        /// </summary>
        private AreaStyle currentAreaStyle;
        private BaseLineStyle currentLineStyle;
        private BasePointStyle currentSymbolStyle;

        // The LayerStyleType indicates which kind of style (area, line or symbol)
        // is currently edited and returned for the layer.
        private LayerStyleType layerStyleType = LayerStyleType.Area;

        public ListItem oldcboCurrentSetting;

        /// <summary>
        /// Constructor.
        /// </summary>
        public LayerPrefrenceControl()
        {
            // Designer controls must exist before InitializeControls fills the combo box and
            // assigns styles to the buttons.
            InitializeComponent();
            this.InitializeControls();
        }

        /// <summary>
        /// Initialize control buttons and combobox input of the preference control.
        /// </summary>
        private void InitializeControls()
        {
            // The combo box holds exactly two items: No Label at index 0 and Auto Label at index
            // 1. The handlers below depend on index 0 being No Label. Each item's ID is the
            // LabelOption member name, which GetLabelOptionList later parses back.
            this.cboCurrentSetting.Items.Clear();
            ListItem label1 = new ListItem(LabelOption.None.ToString(), "No Label");
            this.cboCurrentSetting.Items.Add(label1);
            ListItem label2 = new ListItem(LabelOption.Auto.ToString(), "Auto Label");
            this.cboCurrentSetting.Items.Add(label2);
            // Bind the display to each ListItem's Name and the value to its ID.
            this.cboCurrentSetting.DisplayMember = "Name";
            this.cboCurrentSetting.ValueMember = "ID";
            // Selects the item whose ID matches the labelOption field's present value. If none
            // matches, the selection is left as it is.
            this.SetLabelOptionList(this.labelOption);
            // default symbol style
            string[] colorStr = ThemeManager.Instance.MapControl.DefaultCustCoordSymbolStyle.FontForeColor.Split(','); 
            // FontForeColor is expected as comma-separated red, green and blue parts; for example
            // "255, 0, 0" gives Color.FromArgb(255, 0, 0) after trimming. With fewer than three
            // parts, defaultSymbolStyle stays null, and the symbol button and currentSymbolStyle
            // receive null too.
            if (colorStr != null && colorStr.Length > 2)
            {
                this.defaultSymbolStyle = new MapInfo.Styles.SimpleVectorPointStyle(Convert.ToInt16(ThemeManager.Instance.MapControl.DefaultCustCoordSymbolStyle.FontCode), System.Drawing.Color.FromArgb(Convert.ToInt32(colorStr[0].Trim()), Convert.ToInt32(colorStr[1].Trim()), Convert.ToInt32(colorStr[2].Trim())), Convert.ToDouble(ThemeManager.Instance.MapControl.DefaultCustCoordSymbolStyle.FontSize));
            }
            // default line and area styles
            this.defaultLineStyle = new MapInfo.Styles.SimpleLineStyle(new MapInfo.Styles.LineWidth(1, MapInfo.Styles.LineWidthUnit.Pixel), 2, System.Drawing.Color.Gray);
            // The default area style reuses the default line style object as its border.
            this.defaultAreaStyle = new MapInfo.Styles.AreaStyle(this.defaultLineStyle, new MapInfo.Styles.SimpleInterior(1));
            // All three buttons start with the defaults, and the sample shows the default symbol
            // until LayerStyle is set.
            this.styleSampleBitmapButtonArea.AreaStyle = this.defaultAreaStyle;
            this.currentAreaStyle = this.defaultAreaStyle;
            this.styleSampleBitmapButtonLine.LineStyle = this.defaultLineStyle;
            this.currentLineStyle = this.defaultLineStyle;
            this.styleSampleBitmapButtonSymbol.SymbolStyle = this.defaultSymbolStyle;
            this.currentSymbolStyle = this.defaultSymbolStyle;
            this.styleSample1.ApplySymbol(this.defaultSymbolStyle);
            // control design - disable control buttons from user input
            this.styleSampleBitmapButtonArea.Enabled = false;
            this.styleSampleBitmapButtonLine.Enabled = false;
            this.styleSampleBitmapButtonSymbol.Enabled = false;
            // The buttons stay disabled until a recognised style is assigned through LayerStyle,
            // which enables the one matching button.
            this.layerStyleType = LayerStyleType.Area;
        }

#region Public Properties

        /// <summary>
        /// Enable/Disable modify visibility range.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public bool VisibilityEnabled
        {
            // Controls whether the user can toggle the visibility checkbox at all, not whether the
            // layer is visible. Browsable(false) keeps these runtime properties out of the
            // designer's property grid.
            get
            {
                return this.chkVisible.Enabled;
            }
            set
            {
                this.chkVisible.Enabled = value;
            }
        }

        /// <summary>
        /// Get and set whether the layer is visible.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public bool VisibilityChecked
        {
            get
            {
                return chkVisible.Checked;
            }
            set
            {
                chkVisible.Checked = value;
            }
        }


        /// <summary>
        /// Set the Visibility of the range
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public bool VisibleRangeChecked
        {
            // Whether a zoom range restricts display; this is passed straight to the range
            // control, which the designer leaves disabled.
            get
            {
                return this.visibleRangeControl1.VisibleRangeEnabled;
            }
            set
            {
                this.visibleRangeControl1.VisibleRangeEnabled = value;
            }
        }

        /// <summary>
        /// Set the visible range
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public VisibleRange VisibleRange
        {
            get
            {
                return this.visibleRangeControl1.VisibleRange;
            }
            set
            {
                this.visibleRangeControl1.VisibleRange = value;
            }
        }

        /// <summary>
        /// Unit in which the range control shows and edits the visible range. The designer starts
        /// it at kilometres.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public DistanceUnit ZoomDistanceUnit {
            get
            {
                return this.visibleRangeControl1.DistanceUnit;
            }
            set
            {
                this.visibleRangeControl1.DistanceUnit=value;
            }

        }

        /// <summary>
        /// Get and set the current map
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public MapInfo.Mapping.Map Map
        {
            get
            {
                return this.map;
            }
            // Only read when the label preferences dialog is first created. Assigning a different
            // map after that first click does not reach the existing dialog.
            set
            {
                this.map = value;
            }
        }

        /// <summary>
        /// Get and set the label source.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public LabelSource LabelSource
        {
            get
            {
                return this.labelSource;
            }
            set
            {
                this.labelSource = value;
                // Only a null source changes the enabled state: it disables the label widgets.
                // Assigning a non-null source later leaves them in whatever state they already
                // have.
                if (this.labelSource == null)
                {
                    this.lblLabels.Enabled = false;
                    this.lblCurrentSetting.Enabled = false;
                    this.cboCurrentSetting.Enabled = false;
                    this.btnChangeLabels.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Get and set the label option.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public LabelOption LabelOption 
        {
            get
            {
                // Reads the combo box selection rather than the field, so the user's latest choice
                // is what callers get.
                return this.GetLabelOptionList();
            }
            set
            {
                // The field is stored and the combo box is synchronised. Because the combo box
                // only lists None and Auto, setting Manual leaves the existing selection
                // unchanged.
                this.labelOption = value;
                this.SetLabelOptionList(this.labelOption);
            }
        }

        /// <summary>
        /// Get the label option selected in the combobox.
        /// </summary>
        private LabelOption GetLabelOptionList()
        {
            // SelectedIndex is -1 when nothing is selected.
            if (this.cboCurrentSetting.SelectedIndex >= 0)
            {
                ListItem item = (ListItem)this.cboCurrentSetting.SelectedItem;
                // The item ID holds the enum member name written in InitializeControls, so
                // Enum.Parse turns "Auto" back into LabelOption.Auto.
                return (LabelOption)Enum.Parse(typeof(LabelOption), item.ID);
            }

            // With no selection, the control reports None.
            return LabelOption.None;
        }

        /// <summary>
        /// Set the label source option in combobox.
        /// </summary>
        /// <param name="labelOption">labelOption</param>
        private void SetLabelOptionList(LabelOption labelOption)
        {
            // Compares each item's ID with the enum name and selects the first match. An empty
            // combo box or an unmatched option changes nothing.
            if (this.cboCurrentSetting.Items.Count > 0)
            {
                foreach (ListItem item in this.cboCurrentSetting.Items)
                {
                    if (item.ID == labelOption.ToString())
                    {
                        this.cboCurrentSetting.SelectedItem = item;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// The SetLabelSourceOption sets the chosen label option for the preference.
        /// </summary>
        /// <param name="labelOption">labelOption</param>
        public void SetLabelSourceOption(LabelOption labelOption)
        {
            // Without a label source there is nothing to apply, so the call is a no-op.
            if (this.LabelSource == null)
            {
                return;
            }

            switch (labelOption)
            {
                // None turns labelling off and drops the layer's alias from the shared auto-label
                // list, if it is there.
                case LabelOption.None:
                    this.LabelSource.Enabled = false;
                    if (MapState.AutoLabelLayerList.ContainsKey(this.LabelSource.Alias))
                    {
                        MapState.AutoLabelLayerList.Remove(this.LabelSource.Alias);
                    }
                    break;
                // Auto turns labelling on with default label visibility enabled, and registers the
                // alias in the shared auto-label list with the value true.
                case LabelOption.Auto:
                    this.LabelSource.Enabled = true;
                    this.LabelSource.DefaultLabelProperties.Visibility.Enabled = true;
                    // Any existing entry is removed first, so the Add below does not meet an alias
                    // already present when Auto is applied twice.
                    if (MapState.AutoLabelLayerList.ContainsKey(this.LabelSource.Alias))
                    {
                        MapState.AutoLabelLayerList.Remove(this.LabelSource.Alias);
                    }
                    MapState.AutoLabelLayerList.Add(this.LabelSource.Alias, true);
                    break;
                // Manual keeps the source enabled but turns default label visibility off, and
                // leaves the auto-label list untouched.
                case LabelOption.Manual:
                    this.LabelSource.Enabled = true;
                    this.LabelSource.DefaultLabelProperties.Visibility.Enabled = false;
                    break;
            }
        }

        /// <summary>
        /// Get the LayerStyleType
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public LayerStyleType LayerStyleType
        {
            get
            {
                return this.layerStyleType;
            }
        }

        /// <summary>
        /// Get and Set the Layer's Style
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public Style LayerStyle
        {
            // The getter picks the current style by layerStyleType. After a style of unrecognised
            // kind is assigned, the type falls back to Area, and the last stored currentAreaStyle
            // is returned.
            get
            {
                // Return the style that matches the current layer style type.
                if (this.layerStyleType == LayerStyleType.Area)
                {
                    return this.currentAreaStyle;
                }
                else if (this.layerStyleType == LayerStyleType.Line)
                {
                    return this.currentLineStyle;
                }
                else if (this.layerStyleType == LayerStyleType.Symbol)
                {
                    return this.currentSymbolStyle;
                }

                // Reached only for a LayerStyleType value other than Area, Line or Symbol.
                return null;
            }
            set
            {
                // Determine the type of style passed in, then pass it on to the correct
                // function to be properly set in the preference control.
                if (!this.SetStyleButtons(value))
                {
                    // A composite style is not recognised directly, so its parts are tried in
                    // priority order: area, then line, then symbol. Only the first non-null part
                    // is used. If that part is itself unrecognised, for example a line style that
                    // is not a SimpleLineStyle, the control stays reset to its defaults.
                    if (value is CompositeStyle)
                    {
                        CompositeStyle compStyle = (CompositeStyle)value;
                        // A composite with all three parts null leaves the reset that the first
                        // SetStyleButtons call already performed.
                        if (compStyle.AreaStyle != null)
                        {
                            this.SetStyleButtons(compStyle.AreaStyle);
                        }
                        else if (compStyle.LineStyle != null)
                        {
                            this.SetStyleButtons(compStyle.LineStyle);
                        }
                        else if (compStyle.SymbolStyle != null)
                        {
                            this.SetStyleButtons(compStyle.SymbolStyle);
                        }
                    }
                }
            }
        }

#endregion

        /// <summary>
        /// Set the preference control's style buttons from the "style" passed in.
        /// </summary>
        /// <param name="style">The style.</param>
        /// <returns>True if the style type was recognised.</returns>
        private bool SetStyleButtons(Style style)
        {
            // Each branch stores the style as current, shows it on its button and in the sample,
            // fills the other two buttons with defaults, and enables only its own button. It
            // returns false, after a full reset to the defaults, when the style is none of the
            // handled kinds.
            bool styleSuccess = true;

            if (style is AreaStyle)
            {
                // Assign Values to the Button
                this.currentAreaStyle = ((AreaStyle)style);
                // SetApplyAll is called on the stored style's interior and border before it is
                // shown and returned.
                this.currentAreaStyle.Interior.SetApplyAll();
                this.currentAreaStyle.Border.SetApplyAll();
                this.styleSampleBitmapButtonArea.AreaStyle = (AreaStyle)style;
                // set style sample
                this.styleSampleBitmapButtonLine.LineStyle = this.defaultLineStyle;
                this.styleSampleBitmapButtonSymbol.SymbolStyle = this.defaultSymbolStyle;
                this.styleSample1.ApplyAreaStyle((AreaStyle)style);
                // Must follow the button assignment, because it caps the border width on a copy of
                // the button's style.
                this.LimitSampleAreaSize();
                // enable the matching style button.
                this.styleSampleBitmapButtonArea.Enabled = true;
                this.styleSampleBitmapButtonLine.Enabled = false;
                this.styleSampleBitmapButtonSymbol.Enabled = false;
                this.layerStyleType = LayerStyleType.Area;
            }
            else if (style is SimpleLineStyle)
            {
                // set style button
                this.styleSampleBitmapButtonArea.AreaStyle = this.defaultAreaStyle;
                // Only SimpleLineStyle is handled here. Other BaseLineStyle kinds fall through to
                // the reset branch and return false.
                this.currentLineStyle = (SimpleLineStyle)style;
                this.currentLineStyle.SetApplyAll();
                this.styleSampleBitmapButtonLine.LineStyle = ((SimpleLineStyle)style);
                this.styleSampleBitmapButtonSymbol.SymbolStyle = this.defaultSymbolStyle;
                // set style sample
                this.styleSample1.ApplyLineStyle((SimpleLineStyle)style);
                this.LimitSampleLineSize();
                // enable the matching style button.
                this.styleSampleBitmapButtonArea.Enabled = false;
                this.styleSampleBitmapButtonLine.Enabled = true;
                this.styleSampleBitmapButtonSymbol.Enabled = false;
                this.layerStyleType = LayerStyleType.Line;
            }
            else if (style is SimpleVectorPointStyle || style is FontPointStyle || style is BitmapPointStyle)
            {
                // set style button
                this.styleSampleBitmapButtonArea.AreaStyle = this.defaultAreaStyle;
                this.styleSampleBitmapButtonLine.LineStyle = this.defaultLineStyle;
                // Each point style kind is cast to its own type for the sample's ApplySymbol call;
                // all three end up in currentSymbolStyle.
                if (style is SimpleVectorPointStyle)
                {
                    this.currentSymbolStyle = (SimpleVectorPointStyle)style;
                    this.currentSymbolStyle.SetApplyAll();
                    this.styleSampleBitmapButtonSymbol.SymbolStyle = ((SimpleVectorPointStyle)style);
                    this.styleSample1.ApplySymbol((SimpleVectorPointStyle)style);
                }
                else if (style is FontPointStyle)
                {
                    this.currentSymbolStyle = (FontPointStyle)style;
                    this.currentSymbolStyle.SetApplyAll();
                    this.styleSampleBitmapButtonSymbol.SymbolStyle = ((FontPointStyle)style);
                    this.styleSample1.ApplySymbol((FontPointStyle)style);
                }
                else if (style is BitmapPointStyle)
                {
                    this.currentSymbolStyle = (BitmapPointStyle)style;
                    this.currentSymbolStyle.SetApplyAll();
                    this.styleSampleBitmapButtonSymbol.SymbolStyle = ((BitmapPointStyle)style);
                    this.styleSample1.ApplySymbol((BitmapPointStyle)style);
                }
                // The sample already shows the full-size style at this point; this call then caps
                // the sample at 96 and the button at 36 where needed.
                this.LimitSampleSymbolSize();
                // enable the matching style button.
                this.styleSampleBitmapButtonArea.Enabled = false;
                this.styleSampleBitmapButtonLine.Enabled = false;
                this.styleSampleBitmapButtonSymbol.Enabled = true;
                this.layerStyleType = LayerStyleType.Symbol;
            }
            else
            {
                // In the reset branch, all three buttons and the sample show defaults and every
                // button is disabled. The current style fields keep their earlier values.
                this.styleSampleBitmapButtonArea.AreaStyle = this.defaultAreaStyle;
                this.styleSampleBitmapButtonLine.LineStyle = this.defaultLineStyle;
                this.styleSampleBitmapButtonSymbol.SymbolStyle = this.defaultSymbolStyle;
                this.styleSample1.ApplySymbol(this.defaultSymbolStyle);
                this.styleSampleBitmapButtonArea.Enabled = false;
                this.styleSampleBitmapButtonLine.Enabled = false;
                this.styleSampleBitmapButtonSymbol.Enabled = false;
                this.layerStyleType = LayerStyleType.Area;
                // The false result lets the LayerStyle setter go on to try a composite style's
                // parts.
                styleSuccess = false;
            }

            return styleSuccess;
        }

        /// <summary>
        /// LimitSampleAreaSize
        /// </summary>
        private void LimitSampleAreaSize()
        {
            // Caps the border width shown on the area button. A border of width 3 is previewed at
            // 1 pixel, while a border already at 1 or below is left alone.
            if (this.styleSampleBitmapButtonArea.AreaStyle != null)
            {
                // The width is reduced on a clone, which is then assigned to the button, instead
                // of editing the button's style object in place.
                AreaStyle tempStyle = (AreaStyle)this.styleSampleBitmapButtonArea.AreaStyle.Clone();
                if (tempStyle.Border is SimpleLineStyle)
                {
                    SimpleLineStyle border = (SimpleLineStyle)tempStyle.Border;
                    // Compares LineWidth.Value without regard to its unit, and then writes the cap
                    // in pixels.
                    if (border.Width.Value > _AreaButtonStyleSizeLimit)
                    {
                        border.Width = new LineWidth(_AreaButtonStyleSizeLimit, LineWidthUnit.Pixel);
                        tempStyle.Border = border;
                        this.styleSampleBitmapButtonArea.AreaStyle = tempStyle;
                    }
                }
            }
        }

        /// <summary>
        /// LimitSampleLineSize
        /// </summary>
        private void LimitSampleLineSize()
        {
            // Only a SimpleLineStyle is capped. For other line styles the button keeps the style
            // unchanged.
            if (this.styleSampleBitmapButtonLine.LineStyle is SimpleLineStyle)
            {
                SimpleLineStyle tempStyle = (SimpleLineStyle)this.styleSampleBitmapButtonLine.LineStyle.Clone();
                // A line of width 4 is previewed on the button at 1 pixel; the clone is assigned
                // only when a cap is needed.
                if (tempStyle.Width.Value > _LineButtonStyleSizeLimit)
                {
                    tempStyle.Width = new LineWidth(_LineButtonStyleSizeLimit, LineWidthUnit.Pixel);
                    this.styleSampleBitmapButtonLine.LineStyle = tempStyle;
                }
            }
        }

        /// <summary>
        /// LimitSampleSymbolSize
        /// </summary>
        private void LimitSampleSymbolSize()
        {
            // Sample check first: it reads the button's still-uncapped size. Once the second check
            // below replaces the button style with one of size 36, the first check could never
            // trigger. For a size of 100, the sample gets 96 here and the button gets 36 below.
            if (this.styleSampleBitmapButtonSymbol.SymbolStyle.PointSize > _SymbolSampleStyleSizeLimit)
            {
                if (this.styleSampleBitmapButtonSymbol.SymbolStyle is SimpleVectorPointStyle)
                {
                    SimpleVectorPointStyle tempStyle = (SimpleVectorPointStyle)this.styleSampleBitmapButtonSymbol.SymbolStyle.Clone();
                    tempStyle.PointSize = _SymbolSampleStyleSizeLimit;
                    this.styleSample1.ApplySymbol(tempStyle);
                }
                else if (this.styleSampleBitmapButtonSymbol.SymbolStyle is FontPointStyle)
                {
                    FontPointStyle tempStyle = (FontPointStyle)this.styleSampleBitmapButtonSymbol.SymbolStyle.Clone();
                    tempStyle.PointSize = _SymbolSampleStyleSizeLimit;
                    this.styleSample1.ApplySymbol(tempStyle);
                }
                else if (this.styleSampleBitmapButtonSymbol.SymbolStyle is BitmapPointStyle)
                {
                    BitmapPointStyle tempStyle = (BitmapPointStyle)this.styleSampleBitmapButtonSymbol.SymbolStyle.Clone();
                    tempStyle.PointSize = _SymbolSampleStyleSizeLimit;
                    this.styleSample1.ApplySymbol(tempStyle);
                }
            }

            // Button cap, on a clone of the same style kind. A point style of another kind keeps
            // its size on the button.
            if (this.styleSampleBitmapButtonSymbol.SymbolStyle.PointSize > _SymbolButtonStyleSizeLimit)
            {
                if (this.styleSampleBitmapButtonSymbol.SymbolStyle is SimpleVectorPointStyle)
                {
                    SimpleVectorPointStyle tempStyle = (SimpleVectorPointStyle)this.styleSampleBitmapButtonSymbol.SymbolStyle.Clone();
                    tempStyle.PointSize = _SymbolButtonStyleSizeLimit;
                    this.styleSampleBitmapButtonSymbol.SymbolStyle = tempStyle;
                }
                else if (this.styleSampleBitmapButtonSymbol.SymbolStyle is FontPointStyle)
                {
                    FontPointStyle tempStyle = (FontPointStyle)this.styleSampleBitmapButtonSymbol.SymbolStyle.Clone();
                    tempStyle.PointSize = _SymbolButtonStyleSizeLimit;
                    this.styleSampleBitmapButtonSymbol.SymbolStyle = tempStyle;
                }
                else if (this.styleSampleBitmapButtonSymbol.SymbolStyle is BitmapPointStyle)
                {
                    BitmapPointStyle tempStyle = (BitmapPointStyle)this.styleSampleBitmapButtonSymbol.SymbolStyle.Clone();
                    tempStyle.PointSize = _SymbolButtonStyleSizeLimit;
                    this.styleSampleBitmapButtonSymbol.SymbolStyle = tempStyle;
                }
            }
        }

        /// <summary>
        /// Change the label display when user clicked the change labels buttons.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">EventArgs</param>
        private void btnChangeLabels_Click(object sender, EventArgs e)
        {
            // Without a label source the dialog is not opened; the user gets a message instead.
            if (this.LabelSource == null)
            {
                MessageBox.Show("The layer does not have a label source defined");
                return;
            }

            // Built once with the Map value current at this first click, then reused.
            if (this.labelPreferencesDlg == null)
            {
                this.labelPreferencesDlg = new LabelPreferencesDialog(this.Map);
            }
            this.labelPreferencesDlg.LabelSource = this.LabelSource;
            this.labelPreferencesDlg.ShowDialog();
            // On OK the source is reassigned through the LabelSource property, so a null result
            // would also disable the label widgets.
            if (this.labelPreferencesDlg.DialogResult == DialogResult.OK)
            {
                this.LabelSource = this.labelPreferencesDlg.LabelSource;
            }
        }

        /// <summary>
        /// User pressed on the symbol style button.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">EventArgs</param>
        private void styleSampleBitmapButtonSymbol_Click(object sender, EventArgs e)
        {
            //Make sure that the CurrentSymbolStyle is not null.
            if (this.currentSymbolStyle == null)
            {
                // Falls back to the default symbol so the dialog has a style to start from.
                this.currentSymbolStyle = this.defaultSymbolStyle;
                this.styleSampleBitmapButtonSymbol.SymbolStyle = this.defaultSymbolStyle;
            }
            // hide bitmap and font from user
            if (this.symbolStyleDlg == null)
            {
                this.symbolStyleDlg = new SymbolStyleDlg();
                this.symbolStyleDlg.ShowIcon = false;

                // Searches the dialog's control tree recursively by control name. The first
                // matching MapInfo TabControl loses the pages keyed "tabPage2" and "tabPage3";
                // RemoveByKey ignores keys that are not present.
                Control[] controls = this.symbolStyleDlg.Controls.Find("tabControl", true);
                if (controls.Count() > 0)
                {
                    foreach (Control ctr in controls)
                    {
                        if (ctr is MapInfo.Windows.Controls.TabControl)
                        {
                            TabControl tabControl = (TabControl)(ctr as MapInfo.Windows.Controls.TabControl);
                            tabControl.TabPages.RemoveByKey("tabPage2");
                            tabControl.TabPages.RemoveByKey("tabPage3");
                            break;
                        }
                    }
                }
                // Limits the point size choices in the dialog to _SymbolSizeLimit, so a user can't
                // pick symbols larger than 48 there.
                controls = this.symbolStyleDlg.Controls.Find("numericComboBox_PointSize", true);
                if (controls.Count() > 0)
                {
                    foreach (Control ctr in controls)
                    {
                        if (ctr is MapInfo.Windows.Controls.NumericComboBox)
                        {
                            MapInfo.Windows.Controls.NumericComboBox cb = (ctr as MapInfo.Windows.Controls.NumericComboBox);
                            cb.MaximumValue = _SymbolSizeLimit;
                            // Iterating from the end keeps RemoveAt from shifting items that have
                            // not been checked yet. Items 36, 48, 60 and 72 become 36 and 48.
                            // double.Parse requires every item's text to be numeric.
                            for (int i = cb.Items.Count - 1; i >= 0; i--)
                            {
                                if (double.Parse(cb.Items[i].ToString()) > _SymbolSizeLimit)
                                {
                                    cb.Items.RemoveAt(i);
                                }
                            }
                            break;
                        }
                    }
                }
            }

            // The dialog is seeded with the current style each time, so cancelling leaves the
            // control unchanged.
            this.symbolStyleDlg.SymbolStyle = this.currentSymbolStyle;
            // On OK the full-size style becomes current and is shown. LimitSampleSymbolSize then
            // caps only the previews.
            if (this.symbolStyleDlg.ShowDialog() == DialogResult.OK)
            {
                this.currentSymbolStyle = this.symbolStyleDlg.SymbolStyle;
                this.styleSampleBitmapButtonSymbol.SymbolStyle = this.symbolStyleDlg.SymbolStyle;
                this.styleSample1.ApplySymbol(this.symbolStyleDlg.SymbolStyle);
                this.LimitSampleSymbolSize();
            }
        }

        /// <summary>
        /// User pressed line style button.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">EventArgs</param>
        private void styleSampleBitmapButtonLine_Click(object sender, EventArgs e)
        {
            // A null current style is replaced by the default so the dialog always receives a
            // style.
            if (this.currentLineStyle == null)
            {
                this.currentLineStyle = this.defaultLineStyle;
                this.styleSampleBitmapButtonLine.LineStyle = this.defaultLineStyle;
            }

            // Created once and reused on later clicks.
            if (this.lineStyleDlg == null)
            {
                this.lineStyleDlg = new LineStyleDlg();
                this.lineStyleDlg.ShowIcon = false;
            }

            // Seeded with the current style; on Cancel nothing is changed.
            this.lineStyleDlg.LineStyle = this.currentLineStyle;
            // On OK the full-width style is stored as current. Only the button preview is then
            // capped to 1 pixel.
            if (this.lineStyleDlg.ShowDialog() == DialogResult.OK)
            {
                this.currentLineStyle = this.lineStyleDlg.LineStyle;
                this.styleSampleBitmapButtonLine.LineStyle = this.lineStyleDlg.LineStyle;
                this.styleSample1.ApplyLineStyle(this.lineStyleDlg.LineStyle);
                this.LimitSampleLineSize();
            }
        }

        /// <summary>
        /// User pressed area style button.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">EventArgs</param>
        private void styleSampleBitmapButtonArea_Click(object sender, EventArgs e)
        {
            // Make sure that the current area style is not null.
            if (this.currentAreaStyle == null)
            {
                this.currentAreaStyle = this.defaultAreaStyle;
                this.styleSampleBitmapButtonArea.AreaStyle = this.defaultAreaStyle;
            }

            // Created once and reused; ShowIcon is set on every click.
            if (this.areaStyleDlg == null)
            {
                this.areaStyleDlg = new AreaStyleDlg();
            }
            this.areaStyleDlg.ShowIcon = false;

            // read back style
            this.areaStyleDlg.AreaStyle = this.currentAreaStyle;
            // On OK the chosen style becomes current; the area button preview then gets its border
            // capped.
            if (this.areaStyleDlg.ShowDialog() == DialogResult.OK)
            {
                this.currentAreaStyle = this.areaStyleDlg.AreaStyle;
                this.styleSampleBitmapButtonArea.AreaStyle = this.areaStyleDlg.AreaStyle;
                this.styleSample1.ApplyAreaStyle(this.areaStyleDlg.AreaStyle);
                this.LimitSampleAreaSize();
            }
        }

        /// <summary>
        /// User selected the new item in the cboCurrentSetting combo box.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">EventArgs</param>
        private void cboCurrentSetting_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Auto labelling is refused while the layer is hidden: the user is told why, and the
            // selection reverts to index 0, No Label. Setting SelectedIndex raises this handler
            // again for No Label, where the test fails, so it does not repeat.
            if (!(this.chkVisible.Checked) && (this.cboCurrentSetting.SelectedItem.ToString() == "Auto Label"))
            {
                System.Windows.Forms.MessageBox.Show("Please set the layer visibility true for Current settings: Auto label");
                // fall back to the first setting of the combo box.
                this.cboCurrentSetting.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Keeps the rule that a hidden layer can't stay on Auto Label, applied from the checkbox
        /// side.
        /// </summary>
        private void chkVisible_CheckedChanged(object sender, EventArgs e)
        {
            // Unchecking visibility while Auto Label is selected silently switches the label
            // setting to No Label. Checking the box changes nothing.
            if (!(this.chkVisible.Checked) && (this.cboCurrentSetting.SelectedItem.ToString() == "Auto Label"))
            {
                // This raises cboCurrentSetting_SelectedIndexChanged for No Label, which shows no
                // message.
                this.cboCurrentSetting.SelectedIndex = 0;
            }
        }
    }
}
