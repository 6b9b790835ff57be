/*
 * Lets the user edit the grid border line style, shows it in a sample box and writes the choices
 * back into the shared DefaultGridBorderStyle and IsGridPanelNumbersVisibile on
 * ThemeManager.Instance.MapControl. The constructor loads the settings into that shared state,
 * builds a MapInfo LineStyleControl and seeds it through SetLineStyle, then finds the translucency
 * trackbar and unit combo box nested in that editor by control name and sets them from the same
 * state. Edits in the editor refresh the sample through lineStyleControl_LineStyleChanged.
 * SaveGridAtlasSettings reads the editor, trackbar, combo box and checkbox back into the shared
 * state.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using MapInfo.Styles;
using System.Xml;
using System.IO;
using System.Globalization;
using LANVARIO.Map.Manager;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using System.Reflection;

namespace LANVARIO.Map.Controls
{
    public partial class GridAtlasStyle : UserControl
	{
        /// <summary>
        /// The order matters: settings must be loaded before SetLineStyle and the trackbar and unit
        /// seeding read DefaultGridBorderStyle, and _lineStyleControl must exist before
        /// SetLineStyle assigns to it.
        /// </summary>
        public GridAtlasStyle()
        {
            InitializeComponent();
            this.AutoScaleMode = AutoScaleMode.Font;
            Size defaultSize = this.Size;
            // Pins the minimum size to the designer size (437 by 464) so the control cannot shrink
            // below its laid-out controls.
            this.MinimumSize = new Size(defaultSize.Width, defaultSize.Height);
            LoadDefaltSetting();
            _lineStyleControl = new MapInfo.Windows.Controls.LineStyleControl();
            // Keeps the sample box in step with every edit the user makes in the editor.
            _lineStyleControl.LineStyleChanged += new EventHandler(lineStyleControl_LineStyleChanged);
            SetLineStyle();
            // Find with true searches all nested children by Name and returns an empty array when
            // nothing matches, so the Length checks decide whether each control is used.
            Control[] ctlLineWidth = _lineStyleControl.Controls.Find("lineWidthControl1", true);
            Control[] ctlColor = _lineStyleControl.Controls.Find("colorListBox1", true);
            if (ctlColor != null && ctlColor.Length > 0)
            {
                trackBarValuePickerTranslucency = ctlColor[0].Controls.Find("trackBarValuePickerTranslucency", true);
                if (trackBarValuePickerTranslucency != null && trackBarValuePickerTranslucency.Length > 0)
                {
                    Control[] ctrlTrackbar = trackBarValuePickerTranslucency[0].Controls.Find("trackBar", true);
                    if (ctrlTrackbar != null && ctrlTrackbar.Length > 0)
                    {
                        // The as cast leaves the field null if the found control is not a
                        // TrackBar, and the save step then skips transparency.
                        _trackbarTranslucency = ctrlTrackbar[0] as TrackBar;
                        if (_trackbarTranslucency != null)
                        {
                            // Convert.ToInt32 rounds the double to the nearest integer, with
                            // halves going to the even one, so 2.5 becomes 2; the value must also
                            // lie within the trackbar's Minimum and Maximum or the setter throws.
                            _trackbarTranslucency.Value = Convert.ToInt32(ThemeManager.Instance.MapControl.DefaultGridBorderStyle.Transparency);
                        }
                    }

                }
            }
            if (ctlLineWidth != null && ctlLineWidth.Length > 0)
            {

                Control[] unitCombobox1 = ctlLineWidth[0].Controls.Find("comboBoxUnit", true);
                if (unitCombobox1 != null && unitCombobox1.Length > 0)
                {
                    unitCombobox = unitCombobox1[0] as MapInfo.Windows.Controls.ComboBox;
                    // The index is stored as LineWidthUnitType, which SetLineStyle maps as 0 to
                    // Point and anything else to Pixel.
                    unitCombobox.SelectedIndex = ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineWidthUnitType;
                }

            }
            Control[] ctlCntl = this.Controls.Find("tabPage2", true);
            if (ctlCntl != null && ctlCntl.Length > 0)
            {
                // The editor is hosted on the Border tab page defined in the designer.
                ctlCntl[0].Controls.Add(_lineStyleControl);
            }
        }
        /// <summary>
        /// Writes the method name to the Enterprise Library log, then parses with the current
        /// culture, so "1,5" under a culture with a decimal comma parses as 1.5; it returns false
        /// if an exception is handled.
        /// </summary>
        private bool isNumeric(string val, System.Globalization.NumberStyles NumberStyle)
        {
            try
            {
                Microsoft.Practices.EnterpriseLibrary.Logging.Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
                Double result;
                return Double.TryParse(val, NumberStyle,
                    System.Globalization.CultureInfo.CurrentCulture, out result);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            return false;
        }
        /// <summary>
        /// The cast requires the editor to hold a SimpleLineStyle; the transparent interior makes
        /// the sample show only the border line.
        /// </summary>
        void lineStyleControl_LineStyleChanged(object sender, EventArgs e)
        {
            SimpleLineStyle dLineStyle = (SimpleLineStyle)_lineStyleControl.LineStyle;
            MapInfo.Styles.SimpleInterior Interior = new MapInfo.Styles.SimpleInterior();
            Interior.Transparent = true;
            _areaStyle = new AreaStyle(dLineStyle, Interior);
            styleSample1.ApplyAreaStyle(_areaStyle);
        }
        /// <summary>
        /// Settings from the database win; mapconfig.xml under MapAppPath is the fallback. The file
        /// is loaded first, so if it throws, the database read, the style update and the checkbox
        /// line are all skipped and the exception goes to the ExceptionPolicy handler.
        /// </summary>
        public void LoadDefaltSetting()
        {
            XmlElement rootLocalPath = null;
            try
            {
                {
                    _defaultdoc = new XmlDocument();
                    _defaultdoc.Load(Path.Combine(ThemeManager.Instance.MapControl.MapAppPath,"mapconfig.xml"));
                    _doc = ThemeManager.Instance.MapControl.GetmapConfigSettingFromDB();
                    if (_doc == null)
                    {
                        _doc = _defaultdoc;
                    } if (_doc != null)
                    {
                        rootLocalPath = _doc.DocumentElement;
                        LoadDefaultGridBorderStyle(rootLocalPath);
                    }

                    // Runs after LoadDefaultGridBorderStyle so the checkbox shows any value it
                    // just loaded.
                    checkBox1.Checked = ThemeManager.Instance.MapControl.IsGridPanelNumbersVisibile;
                }
            }
            catch (Exception e)
            {
                ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Reads the first DefaultGridBorderStyle element anywhere in the document; returns null on
        /// success or the name of the section that was rejected. A missing child element makes
        /// SelectSingleNode return null and InnerText throw, which reaches the caller's catch.
        /// </summary>
        private string LoadDefaultGridBorderStyle(XmlElement root)
        {
            string error = null;
            System.Xml.XmlNode parentNode = root.SelectSingleNode("//DefaultGridBorderStyle");
            string lineWidth = parentNode.SelectSingleNode("LineWidth").InnerText;
            string lineColor = parentNode.SelectSingleNode("LineColor").InnerText;
            string lineStyle = parentNode.SelectSingleNode("LineStyle").InnerText;
            string fillColor = parentNode.SelectSingleNode("FillColor").InnerText;
            string fillStyle = parentNode.SelectSingleNode("FillStyle").InnerText;
            string transparency = parentNode.SelectSingleNode("Transparency").InnerText;
            string lineWidthUnitType = parentNode.SelectSingleNode("LineWidthUnitType").InnerText;
            if (lineWidth == null || lineColor == null || lineStyle == null || fillStyle == null || transparency == null)
            {
                error = "DefaultGridBorderStyle";
            }
            else if (isNumeric(lineWidth, NumberStyles.Float) || isNumeric(lineStyle, NumberStyles.Integer) || isNumeric(fillStyle, NumberStyles.Integer) || isNumeric(transparency, NumberStyles.Float))
            {
                string CurrentGridpanel = root.SelectSingleNode("//IsGridPanelNumbersVisibile").InnerText;
                if (CurrentGridpanel == null)
                {
                    error = "IsGridPanelNumbersVisibile";
                }
                else if (CurrentGridpanel.Length == 0)
                {
                    error = "IsGridPanelNumbersVisibile";
                }
                else if (!Convert.ToBoolean(CurrentGridpanel) && Convert.ToBoolean(CurrentGridpanel))
                {
                    error = "IsGridPanelNumbersVisibile";
                }
                else if (ThemeManager.Instance.MapControl.DefaultGridBorderStyle != null)
                {
                    // The conversions use the current culture and throw FormatException on bad
                    // text; assignments already made before the failing one stay in place.
                    ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineWidth = Convert.ToDouble(lineWidth);
                    ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineColor = lineColor;
                    ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineStyle = Convert.ToInt32(lineStyle);
                    ThemeManager.Instance.MapControl.DefaultGridBorderStyle.FillColor = fillColor;
                    ThemeManager.Instance.MapControl.DefaultGridBorderStyle.FillStyle = Convert.ToInt32(fillStyle);
                    ThemeManager.Instance.MapControl.DefaultGridBorderStyle.Transparency = Convert.ToDouble(transparency);
                    ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineWidthUnitType = Convert.ToInt32(lineWidthUnitType);
                    // Convert.ToBoolean accepts "True" or "false" in any letter case; other text
                    // throws.
                    ThemeManager.Instance.MapControl.IsGridPanelNumbersVisibile = Convert.ToBoolean(CurrentGridpanel);
                }


            }
            else
            {
                error = "DefaultGridBorderStyle";
            }
            return error;
        }
        /// <summary>
        /// Builds a SimpleLineStyle from the shared DefaultGridBorderStyle and pushes it into both
        /// the editor and the sample box.
        /// </summary>
        public void SetLineStyle()
        {
            System.Drawing.Color color;
            color = new System.Drawing.Color();
            string[] mapbackgroundcolor = ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineColor.Split(',');
            // LineColor is expected as "R,G,B": "255, 0, 0" trims to 255, 0, 0 and gives opaque
            // red. Any other count of parts keeps the default Color value, and a part outside 0 to
            // 255 makes FromArgb throw.
            if (mapbackgroundcolor != null && mapbackgroundcolor.Length == 3)
            {
                color = System.Drawing.Color.FromArgb(Convert.ToInt32(mapbackgroundcolor[0].Trim()), Convert.ToInt32(mapbackgroundcolor[1].Trim()), Convert.ToInt32(mapbackgroundcolor[2].Trim()));
            }
            LineWidthUnit lineWidthUnitType = 0;
            // Only 0 selects points; every other stored value selects pixels.
            if (ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineWidthUnitType == 0)
            {
                lineWidthUnitType = LineWidthUnit.Point;
            }
            else
            {
                lineWidthUnitType = LineWidthUnit.Pixel;
            }
            // The stored LineStyle integer is passed as the line pattern.
            MapInfo.Styles.SimpleLineStyle dLineStyle = new MapInfo.Styles.SimpleLineStyle(new MapInfo.Styles.LineWidth(ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineWidth, lineWidthUnitType), ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineStyle, color);
            MapInfo.Styles.BaseLineStyle lineStyle = dLineStyle;
            _lineStyleControl.LineStyle = lineStyle;
            _lineStyleControl.Update();
            MapInfo.Styles.SimpleInterior Interior = new MapInfo.Styles.SimpleInterior();
            Interior.Transparent = true;
            MapInfo.Styles.AreaStyle askAreaStyle = new MapInfo.Styles.AreaStyle(dLineStyle, Interior);
            styleSample1.ApplyAreaStyle(askAreaStyle);
        }
        /// <summary>
        /// Copies the editor state into the shared objects on ThemeManager.Instance.MapControl; it
        /// does not write to _doc or to any XML file.
        /// </summary>
        public void SaveGridAtlasSettings()
        {
            try
            {
                string[] color = new string[3];
                // The checkbox value is stored even when DefaultGridBorderStyle is null.
                ThemeManager.Instance.MapControl.IsGridPanelNumbersVisibile = checkBox1.Checked;
                MapInfo.Styles.SimpleLineStyle dLineStyle = (MapInfo.Styles.SimpleLineStyle)_lineStyleControl.LineStyle;
                color[0] = dLineStyle.Color.R.ToString();
                color[1] = dLineStyle.Color.G.ToString();
                color[2] = dLineStyle.Color.B.ToString();
                // Colour (0, 128, 255) becomes "0,128,255", the same format SetLineStyle parses,
                // so a save followed by a load gives back the same colour; alpha is not kept.
                string colorString = string.Format("{0},{1},{2}", color[0], color[1], color[2]);

                if (ThemeManager.Instance.MapControl.DefaultGridBorderStyle != null)
                {
                    ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineWidth = dLineStyle.Width.Value;
                    ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineColor = colorString;
                    ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineStyle = dLineStyle.Pattern;
                    // Fill colour and fill style are set to fixed values regardless of what the
                    // user chose.
                    ThemeManager.Instance.MapControl.DefaultGridBorderStyle.FillColor = " ";
                    ThemeManager.Instance.MapControl.DefaultGridBorderStyle.FillStyle = 1;
                    if (_trackbarTranslucency != null)
                    {
                        // The trackbar's integer position is stored as the transparency, which the
                        // constructor later converts back to an int.
                        ThemeManager.Instance.MapControl.DefaultGridBorderStyle.Transparency = Convert.ToDouble(_trackbarTranslucency.Value);
                    }
                    if (unitCombobox != null)
                    {
                        // Stores the combo box index, which SetLineStyle reads as 0 for points and
                        // any other value for pixels.
                        ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineWidthUnitType = unitCombobox.SelectedIndex;
                    }
                }

            }
            catch (Exception e)
            {
                ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }
    }
}
