/*
 * Lets a user edit one map layer's visibility, zoom range, label mode and draw style, relaying
 * each setting to the designer's child controls. The host assigns LabelSource, LabelOption and
 * LayerStyle, then reads LayerStyle and LayerStyleType back. Label changes flow from the combo box
 * through SetLabelSourceOption into the LabelSource and the shared MapState.AutoLabelLayerList,
 * which is keyed by the source's Alias. Style changes go through SetStyleButtons or one of three
 * cached MapInfo style dialogs, then through the Limit* methods that shrink only what the preview
 * buttons and sample draw. InitializeControls must run after InitializeComponent because it uses
 * the child controls.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Styles;
using MapInfo.Windows.Dialogs;
using LANVARIO.Map.Entities;

namespace LANVARIO.Map.Controls
  {
  public partial class LayerVisibilityControl : UserControl
    {
    /// <summary>
    /// Caps the border width, in pixels, drawn on the area button. The stored area style keeps its
    /// real width.
    /// </summary>
    private const double _areaButtonStyleSizeLimit = 1.0;
    /// <summary>
    /// Caps the line width, in pixels, drawn on the line button.
    /// </summary>
    private const double _lineButtonStyleSizeLimit = 1.0;
    /// <summary>
    /// Caps the point size drawn on the symbol button. It is lower than the sample cap because the
    /// button is 40 by 40.
    /// </summary>
    private const double _symbolButtonStyleSizeLimit = 36.0;
    /// <summary>
    /// Caps the point size drawn in the larger styleSample1 preview.
    /// </summary>
    private const double _symbolSampleStyleSizeLimit = 96.0;
    /// <summary>
    /// Becomes the MaximumValue of the symbol dialog's size box. Preset sizes above it are removed
    /// from that box.
    /// </summary>
    private const double _symbolSizeLimit = 48.0;

    private LabelPreferencesDialog _labelPreferencesDlg;
    private MapInfo.Mapping.Map _map;
    private LabelSource _labelSource;
    private LANVARIO.Map.Entities.LabelOption _labelOption;

    private AreaStyleDlg _areaStyleDlg;
    private LineStyleDlg _lineStyleDlg;
    private SymbolStyleDlg _symbolStyleDlg;

    private AreaStyle _defaultAreaStyle;
    private BaseLineStyle _defaultLineStyle;
    private BasePointStyle _defaultSymbolStyle;

    private AreaStyle _currentAreaStyle;
    private BaseLineStyle _currentLineStyle;
    private BasePointStyle _currentSymbolStyle;

    private LANVARIO.Map.Entities.LayerStyleType _layerStyleType;

    /// <summary>
    /// Holds the combo selection captured when the control loads.
    /// </summary>
    public LANVARIO.Map.Entities.ListItem oldcboCurrentSetting;

    public LayerVisibilityControl()
      {
      // The designer has already wired cboCurrentSetting_SelectedIndexChanged by this point. The
      // selections made in InitializeControls therefore raise it, but it returns early because
      // LabelSource is still null.
      InitializeComponent();
      InitializeControls();
      }

    private void InitializeControls()
      {
      // Only None and Auto are listed. A Manual option finds no matching ID in SetLabelOptionList,
      // so the selection stays where it was.
      cboCurrentSetting.Items.Clear();
      LANVARIO.Map.Entities.ListItem noneLabel     = new LANVARIO.Map.Entities.ListItem(LANVARIO.Map.Entities.LabelOption.None.ToString(), "No Label");
      LANVARIO.Map.Entities.ListItem autoLabel = new LANVARIO.Map.Entities.ListItem(LANVARIO.Map.Entities.LabelOption.Auto.ToString(), "Auto Label");
      cboCurrentSetting.Items.Add(noneLabel);
      cboCurrentSetting.Items.Add(autoLabel);
      cboCurrentSetting.DisplayMember = "Name";
      cboCurrentSetting.ValueMember = "ID";

      // Selects the item whose ID matches _labelOption.ToString(), which is still the field's
      // default value at construction time.
      SetLabelOptionList(_labelOption);


      // The color is read as comma-separated red, green and blue parts. For example, "0, 128, 255"
      // trims and converts to Color.FromArgb(0, 128, 255).
      string[] rgbString = LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.DefaultCustCoordSymbolStyle.FontForeColor.Split(',');
      if (rgbString != null && rgbString.Length > 2)
        {
        _defaultSymbolStyle = new SimpleVectorPointStyle(Convert.ToInt16(LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.DefaultCustCoordSymbolStyle.FontCode),
                                                                      Color.FromArgb(Convert.ToInt32(rgbString[0].Trim()),
                                                                                      Convert.ToInt32(rgbString[1].Trim()),
                                                                                      Convert.ToInt32(rgbString[2].Trim())),
                                                                      Convert.ToDouble(LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.DefaultCustCoordSymbolStyle.FontSize));
        }

      // The default line is gray and one pixel wide, with line pattern 2.
      _defaultLineStyle = new SimpleLineStyle(new LineWidth(1.0, LineWidthUnit.Pixel), 2, Color.Gray);

      // The default area uses the default line as its border and fill pattern 1.
      _defaultAreaStyle = new AreaStyle(_defaultLineStyle, new SimpleInterior(1));

      //Area
      this.styleSampleBitmapButtonArea.AreaStyle = _defaultAreaStyle;
      // Each current style starts as its default, so LayerStyle returns a value even if it is
      // never assigned.
      _currentAreaStyle = _defaultAreaStyle;

      //Line
      this.styleSampleBitmapButtonLine.LineStyle = _defaultLineStyle;
      _currentLineStyle = _defaultLineStyle;

      //Symbol
      this.styleSampleBitmapButtonSymbol.SymbolStyle = _defaultSymbolStyle;
      _currentSymbolStyle = _defaultSymbolStyle;

      this.styleSample1.ApplySymbol(_defaultSymbolStyle);

      //Disable the buttons to begin with
      this.styleSampleBitmapButtonArea.Enabled = false;
      // All three buttons stay disabled until SetStyleButtons enables the one matching the
      // assigned style.
      this.styleSampleBitmapButtonLine.Enabled = false;
      this.styleSampleBitmapButtonSymbol.Enabled = false;

      // Matches the type the fallback branch of SetStyleButtons uses.
      _layerStyleType = LayerStyleType.Area;
      }


    /// <summary>
    /// This property and the four after it pass straight through to chkVisible or
    /// visibleRangeControl1. Browsable(false) hides them from the designer's property grid.
    /// </summary>
    [Browsable(false)]
    public bool VisibilityEnabled
      {
      get
        {
        return this.chkVisible.Enabled;
        }
      set
        {
        this.chkVisible.Enabled = value;
        }
      }
    [Browsable(false)]
    public bool VisibilityChecked
      {
      get
        {
        return this.chkVisible.Checked;
        }
      set
        {
        this.chkVisible.Checked = value;
        }
      }
    [Browsable(false)]
    public bool VisibleRangeChecked 
      {
      get
        {
        return this.visibleRangeControl1.VisibleRangeEnabled;
        }
      set
        {
        this.visibleRangeControl1.VisibleRangeEnabled = value;
        }
      }
    [Browsable(false)]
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
    [Browsable(false)]
    public DistanceUnit ZoomDistanceUnit 
      {
      get
        {
        return this.visibleRangeControl1.DistanceUnit;
        }
      set
        {
        this.visibleRangeControl1.DistanceUnit = value;
        }
      }

    /// <summary>
    /// Read only when the label preferences dialog is first created. A Map assigned after that does
    /// not reach the cached dialog.
    /// </summary>
    [Browsable(false)]
    public MapInfo.Mapping.Map Map { get { return _map; } set { _map = value; } }
    
    [Browsable(false)]
    public LabelSource LabelSource
      {
      get { return _labelSource; }
      // The field is set before SetLabelOption runs. If the combo selection changes there, the
      // event handler already sees the new source. Only the null case changes the Enabled state of
      // the label controls in this setter.
      set 
        {
        _labelSource = value;

        // This may change the source, setting Enabled to true, and may change the shared
        // auto-label list.
        SetLabelOption(_labelSource);

        //Deactivate controls if there is no label source
        if (_labelSource == null)
          {
          lblLabels.Enabled = false;
          lblCurrentSetting.Enabled = false;
          cboCurrentSetting.Enabled = false;
          btnChangeLabels.Enabled = false;
          }
        }
      }

    [Browsable(false)]
    public LANVARIO.Map.Entities.LabelOption LabelOption
      {
      // Reads the option from the combo box, not from _labelOption.
      get { return GetLabelOptionList(); }
      set
        {
        _labelOption = value;
        // If this changes the selection, the change event pushes the option into LabelSource
        // through SetLabelSourceOption.
        SetLabelOptionList(_labelOption);
        }
      }

   

    /// <summary>
    /// Maps the source's state onto the combo box. A disabled source gives None. An enabled source
    /// with default visibility on gives Auto. Any other enabled source gives None. For example, a
    /// source set to Manual by SetLabelSourceOption (Enabled true, visibility false) reads back as
    /// None.
    /// </summary>
    private void SetLabelOption(LabelSource labelSource)
      {
      _labelOption = LANVARIO.Map.Entities.LabelOption.None;

      if (labelSource != null)
        {
        if (!labelSource.Enabled)
          {
          _labelOption = LANVARIO.Map.Entities.LabelOption.None;
          // The alias is removed so that an unlabeled layer no longer counts as auto-labeled.
          if (LANVARIO.Map.Entities.MapState.AutoLabelLayerList.ContainsKey(labelSource.Alias))
            {
            LANVARIO.Map.Entities.MapState.AutoLabelLayerList.Remove(labelSource.Alias);
            }
          //Keep the label source enabled as it will be used when printing a map. 
          //If we set it to false, the map won't print labels. 
          //If we don't set it to true, the layerccontrol will toggle it to true when
          //displaying the labels in the current map.
          labelSource.Enabled = true;
          }
        else if (labelSource.DefaultLabelProperties.Visibility.Enabled)
          {
          _labelOption = LANVARIO.Map.Entities.LabelOption.Auto;
          // Removing the alias first means the Add below never meets an existing key. The alias
          // then appears exactly once, with the value true.
          if (LANVARIO.Map.Entities.MapState.AutoLabelLayerList.ContainsKey(labelSource.Alias))
            {
            LANVARIO.Map.Entities.MapState.AutoLabelLayerList.Remove(labelSource.Alias);
            }
          LANVARIO.Map.Entities.MapState.AutoLabelLayerList.Add(labelSource.Alias, true);
          }
        else
          {
          _labelOption = LANVARIO.Map.Entities.LabelOption.None;
          }
        }

      //Set current label option in combo box
      SetLabelOptionList(_labelOption);

      }

    /// <summary>
    /// Turns the selected item's ID back into the enum with Enum.Parse. This works because each ID
    /// was built from LabelOption.ToString(). With no selection (index -1) it returns None.
    /// </summary>
    private LANVARIO.Map.Entities.LabelOption GetLabelOptionList()
      {
      if (cboCurrentSetting.SelectedIndex >= 0)
        {
        LANVARIO.Map.Entities.ListItem selectedItem = (LANVARIO.Map.Entities.ListItem)cboCurrentSetting.SelectedItem;
        return (LANVARIO.Map.Entities.LabelOption)Enum.Parse(typeof(LANVARIO.Map.Entities.LabelOption), selectedItem.ID);
        }
      else
        {
        return LANVARIO.Map.Entities.LabelOption.None;
        }
      }

    /// <summary>
    /// Does a linear search by ID. An empty list, or an option with no item, leaves the current
    /// selection unchanged.
    /// </summary>
    private void SetLabelOptionList(LANVARIO.Map.Entities.LabelOption labelOption)
      {
      if (cboCurrentSetting.Items.Count > 0)
        {
        foreach (LANVARIO.Map.Entities.ListItem item in cboCurrentSetting.Items)
          {
          if (item.ID == labelOption.ToString())
            {
            cboCurrentSetting.SelectedItem = item;
            break;
            }
          }
        }
      }

    /// <summary>
    /// Fires for user picks and for SelectedItem assignments that change the index, so programmatic
    /// selection also reaches the label source.
    /// </summary>
    private void cboCurrentSetting_SelectedIndexChanged(object sender, EventArgs e)
      {
      LANVARIO.Map.Entities.ListItem selectedItem = (LANVARIO.Map.Entities.ListItem)((sender as ComboBox).SelectedItem);
      SetLabelSourceOption((LANVARIO.Map.Entities.LabelOption)Enum.Parse(typeof(LANVARIO.Map.Entities.LabelOption), selectedItem.ID));
      }

    /// <summary>
    /// Applies a label mode to LabelSource. None disables the source and removes its alias from the
    /// auto-label list. Auto enables the source and its default visibility and registers the alias.
    /// Manual enables the source, turns default visibility off and leaves the list alone. It does
    /// nothing without a source, and any other value changes nothing.
    /// </summary>
    public void SetLabelSourceOption(LANVARIO.Map.Entities.LabelOption labelOption)
      {
      if (this.LabelSource == null)
        {
        return;
        }

      switch (labelOption)
        {
        case LANVARIO.Map.Entities.LabelOption.None:
          LabelSource.Enabled = false;
          if (LANVARIO.Map.Entities.MapState.AutoLabelLayerList.ContainsKey(this.LabelSource.Alias))
            {
            LANVARIO.Map.Entities.MapState.AutoLabelLayerList.Remove(this.LabelSource.Alias);
            }
          break;
        case LANVARIO.Map.Entities.LabelOption.Auto:
          LabelSource.Enabled = true;
          this.LabelSource.DefaultLabelProperties.Visibility.Enabled = true;
          if (LANVARIO.Map.Entities.MapState.AutoLabelLayerList.ContainsKey(this.LabelSource.Alias))
            {
            LANVARIO.Map.Entities.MapState.AutoLabelLayerList.Remove(this.LabelSource.Alias);
            }
          LANVARIO.Map.Entities.MapState.AutoLabelLayerList.Add(this.LabelSource.Alias, true);
          break;
        case LANVARIO.Map.Entities.LabelOption.Manual:
          LabelSource.Enabled = true;
          this.LabelSource.DefaultLabelProperties.Visibility.Enabled = false;
          break;
        }
      }


    /// <summary>
    /// Opens the label preferences dialog for the current source. After OK, the result is
    /// reassigned through the LabelSource setter, so the combo box and the auto-label list are
    /// resynchronized.
    /// </summary>
    private void btnChangeLabels_Click(object sender, EventArgs e)
      {
      if (this.LabelSource == null)
        {
        MessageBox.Show("The layer does not have a label source defined");
        return;
        }
      // The dialog is created once, with the Map current at that moment, and then reused.
      if (_labelPreferencesDlg == null)
        {
        _labelPreferencesDlg = new LabelPreferencesDialog(this.Map);
        }
      _labelPreferencesDlg.LabelSource = this.LabelSource;
      _labelPreferencesDlg.ShowDialog();
      //Assuming the Label Preferences were changed and the OK button was pressed 
      if (_labelPreferencesDlg.DialogResult == DialogResult.OK)
        {
        this.LabelSource = _labelPreferencesDlg.LabelSource;
        }
      }

    /// <summary>
    /// Only SetStyleButtons changes this. It starts as Area.
    /// </summary>
    [Browsable(false)]
    public LANVARIO.Map.Entities.LayerStyleType LayerStyleType
      {
      get
        {
        return _layerStyleType;
        }
      }

    /// <summary>
    /// Returns the current style of the kind named by LayerStyleType. The other two current styles
    /// may hold older values but are not returned.
    /// </summary>
    [Browsable(false)]
    public Style LayerStyle
      {
      get
        {
        if (_layerStyleType == LANVARIO.Map.Entities.LayerStyleType.Area)
          {
          return _currentAreaStyle;
          }
        else if (_layerStyleType == LANVARIO.Map.Entities.LayerStyleType.Line)
          {
          return _currentLineStyle;
          }
        else if (_layerStyleType == LANVARIO.Map.Entities.LayerStyleType.Symbol)
          {
          return _currentSymbolStyle;
          }
        else
          {
          return null;
          }
        }
      set
        {
        // An unrecognized style, including a CompositeStyle, first goes through the fallback
        // branch, which resets all buttons to the defaults. The retry below then sets them again
        // from one part of the composite.
        if (!this.SetStyleButtons(value))
          {
          // Only the first non-null part is used, in the order area, line, symbol. For example, a
          // composite with both area and symbol parts becomes an Area layer. A composite with no
          // parts keeps the fallback result, which is type Area.
          if (value is CompositeStyle)
            {
            CompositeStyle cs = (value as CompositeStyle);
            if (cs.AreaStyle != null)
              {
              SetStyleButtons(cs.AreaStyle);
              }
            else if (cs.LineStyle != null)
              {
              SetStyleButtons(cs.LineStyle);
              }
            else if (cs.SymbolStyle != null)
              {
              SetStyleButtons(cs.SymbolStyle);
              }
            }
          }
        }
      }

    /// <summary>
    /// Shows one style kind. It stores the style, puts it on its button and the sample, resets the
    /// other two buttons to defaults and enables only the matching button. It returns false only
    /// when the style is none of the handled kinds.
    /// </summary>
    private bool SetStyleButtons(Style style)
      {
      bool styleSuccess = true;

      if (style is AreaStyle)
        {
        // The casts keep the same object, so SetApplyAll changes the caller's style too.
        _currentAreaStyle = (AreaStyle)style;
        this._currentAreaStyle.Interior.SetApplyAll();
        this._currentAreaStyle.Border.SetApplyAll();

        this.styleSampleBitmapButtonArea.AreaStyle = (AreaStyle)style;
        this.styleSampleBitmapButtonLine.LineStyle = _defaultLineStyle;
        this.styleSampleBitmapButtonSymbol.SymbolStyle = _defaultSymbolStyle;

        this.styleSample1.ApplyAreaStyle((AreaStyle)style);
        // Runs after the sample is applied, so only the button's copy has its border capped.
        LimitSampleAreaSize();
        this.styleSampleBitmapButtonArea.Enabled = true;
        this.styleSampleBitmapButtonLine.Enabled = false;
        this.styleSampleBitmapButtonSymbol.Enabled = false;
        _layerStyleType = LANVARIO.Map.Entities.LayerStyleType.Area;
        }
      else if (style is SimpleLineStyle)
        {
        this.styleSampleBitmapButtonArea.AreaStyle = _defaultAreaStyle;

        _currentLineStyle = (SimpleLineStyle)style;
        this._currentLineStyle.SetApplyAll();

        this.styleSampleBitmapButtonLine.LineStyle = (SimpleLineStyle)style;
        this.styleSampleBitmapButtonSymbol.SymbolStyle = _defaultSymbolStyle;

        this.styleSample1.ApplyLineStyle((SimpleLineStyle)style);
        LimitSampleLineSize();
        this.styleSampleBitmapButtonArea.Enabled = false;
        this.styleSampleBitmapButtonLine.Enabled = true;
        this.styleSampleBitmapButtonSymbol.Enabled = false;
        _layerStyleType = LANVARIO.Map.Entities.LayerStyleType.Line;
        }
      else if (style is SimpleVectorPointStyle || style is FontPointStyle || style is BitmapPointStyle)
        {
        this.styleSampleBitmapButtonArea.AreaStyle = _defaultAreaStyle;
        this.styleSampleBitmapButtonLine.LineStyle = _defaultLineStyle;

        if (style is SimpleVectorPointStyle)
          {
          _currentSymbolStyle = (SimpleVectorPointStyle)style;
          this._currentSymbolStyle.SetApplyAll();

          this.styleSampleBitmapButtonSymbol.SymbolStyle = (SimpleVectorPointStyle)style;
          this.styleSample1.ApplySymbol((SimpleVectorPointStyle)style);
          }
        else if (style is FontPointStyle)
          {
          _currentSymbolStyle = (FontPointStyle)style;
          this._currentSymbolStyle.SetApplyAll();
          this.styleSampleBitmapButtonSymbol.SymbolStyle = (FontPointStyle)style;
          this.styleSample1.ApplySymbol((FontPointStyle)style);
          }
        else if (style is BitmapPointStyle)
          {
          _currentSymbolStyle = (BitmapPointStyle)style;
          this._currentSymbolStyle.SetApplyAll();
          this.styleSampleBitmapButtonSymbol.SymbolStyle = (BitmapPointStyle)style;
          this.styleSample1.ApplySymbol((BitmapPointStyle)style);
          }

        // Runs after the sample and button get the full style, then shrinks either one where the
        // size exceeds its cap.
        LimitSampleSymbolSize();
        this.styleSampleBitmapButtonArea.Enabled = false;
        this.styleSampleBitmapButtonLine.Enabled = false;
        this.styleSampleBitmapButtonSymbol.Enabled = true;
        _layerStyleType = LANVARIO.Map.Entities.LayerStyleType.Symbol;
        }
      else
        {
        // Fallback case. The current styles are left as they were, so after this LayerStyle
        // returns the last stored area style.
        this.styleSampleBitmapButtonArea.AreaStyle = _defaultAreaStyle;
        this.styleSampleBitmapButtonLine.LineStyle = _defaultLineStyle;
        this.styleSampleBitmapButtonSymbol.SymbolStyle = _defaultSymbolStyle;

        this.styleSample1.ApplySymbol(_defaultSymbolStyle);
        this.styleSampleBitmapButtonArea.Enabled = false;
        this.styleSampleBitmapButtonLine.Enabled = false;
        this.styleSampleBitmapButtonSymbol.Enabled = false;
        _layerStyleType = LANVARIO.Map.Entities.LayerStyleType.Area; ;
        styleSuccess = false;
        }

      return styleSuccess;
      }

    /// <summary>
    /// Reachable only while LayerStyleType is Area, because this is the only time the area button
    /// is enabled. Cancel leaves every value unchanged.
    /// </summary>
    private void styleSampleBitmapButtonArea_Click(object sender, EventArgs e)
      {
      if (_currentAreaStyle == null)
        {
        _currentAreaStyle = this._defaultAreaStyle;
        this.styleSampleBitmapButtonArea.AreaStyle = this._defaultAreaStyle;
        }
      // The dialog is created once and reused, so it opens on each call with _currentAreaStyle.
      if (_areaStyleDlg == null)
        {
        _areaStyleDlg = new AreaStyleDlg();
        }
      _areaStyleDlg.ShowIcon = false;
      _areaStyleDlg.AreaStyle = _currentAreaStyle;
      if (_areaStyleDlg.ShowDialog() == DialogResult.OK)
        {
        _currentAreaStyle = _areaStyleDlg.AreaStyle;
        this.styleSampleBitmapButtonArea.AreaStyle = _areaStyleDlg.AreaStyle;
        this.styleSample1.ApplyAreaStyle(_areaStyleDlg.AreaStyle);
        // The sample shows the full style. Only the button's border is capped.
        LimitSampleAreaSize();
        }
      }

    /// <summary>
    /// Works like the area handler, using the line dialog and the line width cap.
    /// </summary>
    private void styleSampleBitmapButtonLine_Click(object sender, EventArgs e)
      {
      if (_currentLineStyle == null)
        {
        _currentLineStyle = this._defaultLineStyle;
        this.styleSampleBitmapButtonLine.LineStyle = this._defaultLineStyle;
        }
      if (_lineStyleDlg == null)
        {
        _lineStyleDlg = new LineStyleDlg();
        _lineStyleDlg.ShowIcon = false;
        }
      _lineStyleDlg.LineStyle = _currentLineStyle;
      if (_lineStyleDlg.ShowDialog() == DialogResult.OK)
        {
        _currentLineStyle = _lineStyleDlg.LineStyle;
        this.styleSampleBitmapButtonLine.LineStyle = _lineStyleDlg.LineStyle;
        this.styleSample1.ApplyLineStyle(_lineStyleDlg.LineStyle);
        LimitSampleLineSize();
        }
      }

    /// <summary>
    /// Works like the area handler, but on first creation it also trims the symbol dialog. It drops
    /// two tab pages and caps the size box. Because the dialog is cached, this setup runs once.
    /// </summary>
    private void styleSampleBitmapButtonSymbol_Click(object sender, EventArgs e)
      {
      if (_currentSymbolStyle == null)
        {
        _currentSymbolStyle = this._defaultSymbolStyle;
        this.styleSampleBitmapButtonSymbol.SymbolStyle = this._defaultSymbolStyle;
        }
      if (_symbolStyleDlg == null)
        {
        _symbolStyleDlg = new SymbolStyleDlg();
        _symbolStyleDlg.ShowIcon = false;
          
        //Locate the embedded tabControl
        var tabControlFound = _symbolStyleDlg.Controls.Find("tabControl", true);
        // Controls.Find with true searches nested child controls. The type check below picks the
        // MapInfo tab control among any matches.
        if (tabControlFound.Count() > 0)
          {
          //Search for the found "tabControl" by class properties (not available via name search)
          foreach (Control c in tabControlFound)
            {
            if (c is MapInfo.Windows.Controls.TabControl)
              {
              MapInfo.Windows.Controls.TabControl tc = (c as MapInfo.Windows.Controls.TabControl);
              //Delete the remaining two tabPages
              tc.TabPages.RemoveByKey("tabPage2"); //Character Font Dialog
              tc.TabPages.RemoveByKey("tabPage3"); //Bitmap Dialog
              break;
              }
            }
          }

        //Locate the embedded numericComboBox
        var numericComboBoxFound = _symbolStyleDlg.Controls.Find("numericComboBox_PointSize", true);
        // The size box is located the same way: by name first, then confirmed by type.
        if (numericComboBoxFound.Count() > 0)
          {
          //Search for the found "numericComboBox_PointSize" by class properties (not available via name search)
          foreach (Control c in numericComboBoxFound)
            {
            if (c is MapInfo.Windows.Controls.NumericComboBox)
              {
              MapInfo.Windows.Controls.NumericComboBox nc = (c as MapInfo.Windows.Controls.NumericComboBox);
              nc.MaximumValue = _symbolSizeLimit;
              //Remove remaining sizes greater than the maximum size
              for (int i = nc.Items.Count - 1; i >= 0; i--)
                {
                // The loop walks backward so that RemoveAt does not shift entries not yet checked.
                // For example, presets 36, 48, 72 keep 36 and 48. Double.Parse throws on any item
                // whose text is not a number.
                if (Double.Parse(nc.Items[i].ToString()) > _symbolSizeLimit)
                  {
                  nc.Items.RemoveAt(i);
                  }
                }
              break;
              }
            }
          }
        }

      _symbolStyleDlg.SymbolStyle = _currentSymbolStyle;
      if (_symbolStyleDlg.ShowDialog() == DialogResult.OK)
        {
        _currentSymbolStyle = _symbolStyleDlg.SymbolStyle;
        this.styleSampleBitmapButtonSymbol.SymbolStyle = _symbolStyleDlg.SymbolStyle;
        this.styleSample1.ApplySymbol(_symbolStyleDlg.SymbolStyle);
        LimitSampleSymbolSize();
        }
      }

    /// <summary>
    /// Caps only the area button's border width. It works on a clone of the button's style and puts
    /// the capped clone on the button. For example, a 3-pixel border is drawn at 1 pixel, and a 0.5
    /// border is left as is. Only SimpleLineStyle borders are checked, and Width.Value is compared
    /// without regard to its unit.
    /// </summary>
    private void LimitSampleAreaSize()
      {
      if (this.styleSampleBitmapButtonArea.AreaStyle != null)
        {
        AreaStyle aStyle = (AreaStyle)this.styleSampleBitmapButtonArea.AreaStyle.Clone();
        if (aStyle.Border is SimpleLineStyle)
          {
          SimpleLineStyle sls = (SimpleLineStyle)aStyle.Border;
          if (sls.Width.Value > _areaButtonStyleSizeLimit)
            {
            sls.Width = new LineWidth(_areaButtonStyleSizeLimit, LineWidthUnit.Pixel);
            aStyle.Border = sls;
            this.styleSampleBitmapButtonArea.AreaStyle = aStyle;
            }
          }
        }
      return;
      }

    /// <summary>
    /// Caps only the line button. For example, a 4-pixel line is shown at 1 pixel, while
    /// _currentLineStyle keeps width 4.
    /// </summary>
    private void LimitSampleLineSize()
      {
      if (this.styleSampleBitmapButtonLine.LineStyle is SimpleLineStyle)
        {
        SimpleLineStyle sls = (SimpleLineStyle)this.styleSampleBitmapButtonLine.LineStyle.Clone();
        if (sls.Width.Value > _lineButtonStyleSizeLimit)
          {
          sls.Width = new LineWidth(_lineButtonStyleSizeLimit, LineWidthUnit.Pixel);
          this.styleSampleBitmapButtonLine.LineStyle = sls;
          }
        }
      return;
      }

    /// <summary>
    /// Applies two caps to clones of the button's symbol. Sizes above 96 are capped in the sample,
    /// and sizes above 36 on the button. The sample check runs first, while the button still holds
    /// the full size. For example, size 120 shows 96 in the sample and 36 on the button. Size 48
    /// shows 48 in the sample and 36 on the button. Size 20 is left alone.
    /// </summary>
    private void LimitSampleSymbolSize()
      {
      if (this.styleSampleBitmapButtonSymbol.SymbolStyle.PointSize > _symbolSampleStyleSizeLimit)
        {
        if (this.styleSampleBitmapButtonSymbol.SymbolStyle is SimpleVectorPointStyle)
          {
          SimpleVectorPointStyle sls = (SimpleVectorPointStyle)this.styleSampleBitmapButtonSymbol.SymbolStyle.Clone();
          sls.PointSize = _symbolSampleStyleSizeLimit;
          this.styleSample1.ApplySymbol(sls);
          }
        else if (this.styleSampleBitmapButtonSymbol.SymbolStyle is FontPointStyle)
          {
          FontPointStyle sls = (FontPointStyle)this.styleSampleBitmapButtonSymbol.SymbolStyle.Clone();
          sls.PointSize = _symbolSampleStyleSizeLimit;
          this.styleSample1.ApplySymbol(sls);
          }
        else if (this.styleSampleBitmapButtonSymbol.SymbolStyle is BitmapPointStyle)
          {
          BitmapPointStyle sls = (BitmapPointStyle)this.styleSampleBitmapButtonSymbol.SymbolStyle.Clone();
          sls.PointSize = _symbolSampleStyleSizeLimit;
          this.styleSample1.ApplySymbol(sls);
          }
        }

      if (this.styleSampleBitmapButtonSymbol.SymbolStyle.PointSize > _symbolButtonStyleSizeLimit)
        {
        if (this.styleSampleBitmapButtonSymbol.SymbolStyle is SimpleVectorPointStyle)
          {
          SimpleVectorPointStyle sls = (SimpleVectorPointStyle)this.styleSampleBitmapButtonSymbol.SymbolStyle.Clone();
          sls.PointSize = _symbolButtonStyleSizeLimit;
          this.styleSampleBitmapButtonSymbol.SymbolStyle = sls;
          }
        else if (this.styleSampleBitmapButtonSymbol.SymbolStyle is FontPointStyle)
          {
          FontPointStyle sls = (FontPointStyle)this.styleSampleBitmapButtonSymbol.SymbolStyle.Clone();
          sls.PointSize = _symbolButtonStyleSizeLimit;
          this.styleSampleBitmapButtonSymbol.SymbolStyle = sls;
          }
        else if (this.styleSampleBitmapButtonSymbol.SymbolStyle is BitmapPointStyle)
          {
          BitmapPointStyle sls = (BitmapPointStyle)this.styleSampleBitmapButtonSymbol.SymbolStyle.Clone();
          sls.PointSize = _symbolButtonStyleSizeLimit;
          this.styleSampleBitmapButtonSymbol.SymbolStyle = sls;
          }
        }
      return;
      }

    /// <summary>
    /// Captures the selection after the host has had a chance to set the label source and option
    /// before loading.
    /// </summary>
    private void LayerVisibilityControl_Load(object sender, EventArgs e)
      {
      this.oldcboCurrentSetting = (LANVARIO.Map.Entities.ListItem)this.cboCurrentSetting.SelectedItem;
      }
    }
  }
