/*
 * Lets the user edit the default pie-chart settings kept on
 * ThemeManager.Instance.DefaultPieChartChangeSettings: diameter, graduated, half pie and six fill
 * colours. The constructor first fills those settings from an XML config if none are held in
 * memory yet, then copies them into the controls and into a working copy of the colour array.
 * Choosing a column in the combo shows a swatch for that colour slot, and clicking the swatch
 * opens a colour panel whose pick goes into the working array. OK writes the controls and colours
 * back to the shared settings. ApplyPieChanges separately pushes the current control values onto
 * the live pie theme.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using LANVARIO.Map.Manager;
using MapInfo.Styles;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using MapInfo.Windows.Controls;
using MapInfo.Mapping.Thematics;
using MapInfo.Engine;
using System.Xml;
using System.IO;


namespace LANVARIO.Map.Controls
{
    public partial class PIEChartChangeSetting : Form
    {
        #region Private Members

        /// <summary>
        /// _pieTheme and _originalTheme are set to the same ThemeManager theme object in
        /// ApplyPieChanges, and _pieThemeClone is the edited copy whose values are applied onto it.
        /// </summary>
        PieTheme _pieTheme = null;
        PieTheme _originalTheme = null;
        PieTheme _pieThemeClone = null;
        /// <summary>
        /// Config document read by LoadDefaultSetting, either returned from the database or loaded
        /// from mapconfig.xml.
        /// </summary>
        private XmlDocument _defaultDoc = null;
        /// <summary>
        /// Working copy of the six slot colours, indexed 0 to 5 by combo position; SavePieSettings
        /// stores this array itself as the new defaults.
        /// </summary>
        private System.Drawing.Color[] _defaultPieThemeColor = null;

        #endregion

        public PIEChartChangeSetting()
        {
            InitializeComponent();
            ShowIcon = false;
            // LoadDefaultSetting must run first, because LoadPieChartSettings reads
            // DefaultPieChartChangeSettings, which it may create.
            LoadDefaultSetting();
            LoadPieChartSettings();
        }

        #region Public methods
        /// <summary>
        /// If DefaultPieChartChangeSettings is still null because loading the defaults failed, the
        /// first property read throws and the catch handles it, leaving the controls at their
        /// designer values.
        /// </summary>
        public void LoadPieChartSettings()
        {
             
            try
            {
                chkGraduated.Checked = ThemeManager.Instance.DefaultPieChartChangeSettings.Graduated;
                chkHalfPie.Checked = ThemeManager.Instance.DefaultPieChartChangeSettings.Half;
                numericTextBoxDiameter.Text = ThemeManager.Instance.DefaultPieChartChangeSettings.Diameter.ToString();
                // Setting Checked raises CheckedChanged only when the value changes, so when
                // Graduated is false the call here is what hides the max-value controls.
                EnableMaxValue();
                _defaultPieThemeColor = new Color[6];
                // The array created above is replaced by a copy of the settings' own array, so
                // colour picks reach DefaultPieChartChangeSettings.DefaultColor only when OK is pressed.
                _defaultPieThemeColor = ThemeManager.Instance.DefaultPieChartChangeSettings.DefaultColor;
                if (_defaultPieThemeColor != null)
                {
                    _defaultPieThemeColor = (Color[])_defaultPieThemeColor.Clone();
                }
                // With no pie columns the combo stays empty and disabled, and
                // PIEChartChangeSetting_Load shows a white placeholder swatch instead.
                if (ThemeManager.Instance.PieColumnsInformation.Count > 0)
                {
                    string[] dataDef = ThemeManager.Instance.GetPieCoulmn(true);
                    this.cmbPieColumn.Items.AddRange(dataDef);
                    // The handler is attached only after the items are added; it first runs when
                    // the Load event selects index 0.
                    this.cmbPieColumn.SelectedIndexChanged += new EventHandler(CmbPieColumn_SelectedIndexChanged);
                }
                else
                {
                    this.cmbPieColumn.Enabled = false;
                }
            }
            catch (Exception e)
            {
                ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }
        private void CmbPieColumn_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Combo positions map directly to colour slots, e.g. the third entry (index 2)
                // shows _defaultPieThemeColor[2].
                int indexnumber = this.cmbPieColumn.SelectedIndex;
                StyleSampleBitmapButton item = null;
                AreaStyle areaStyle = new AreaStyle();
                SimpleInterior siAreaStyle = new SimpleInterior();
                SimpleLineStyle slStyle = new SimpleLineStyle();
                item = new StyleSampleBitmapButton();
                // Only the first six positions have a colour. For index 6 or higher the button
                // keeps no area style and gets no Click handler, but it still replaces the old
                // swatch.
                if (indexnumber < 6)
                {
                    siAreaStyle.Pattern = 2;
                    siAreaStyle.ForeColor = _defaultPieThemeColor[indexnumber];
                    areaStyle = new AreaStyle(slStyle, siAreaStyle);
                    item.Name = indexnumber.ToString();
                    item.Height = 30;
                    item.Width = 30;

                    item.AreaStyle = areaStyle;
                }
                if (item != null)
                {
                    // Clears any Click handlers on the button, so at most the one added below is
                    // present.
                    RemoveClickEvent(item);
                    if (indexnumber < 6)
                    {
                        item.Click +=new EventHandler(Item_Click);
                    }
                    // The single table cell holds one swatch at a time, so the previous button is
                    // removed before the new one is placed at column 0, row 0.
                    this.tableLayoutPanel1.Controls.Clear();
                    this.tableLayoutPanel1.Controls.Add(item, 0, 0);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        private void Item_Click(object sender, System.EventArgs e)
        {

            // The slot index was stored as text in the button's Name by
            // CmbPieColumn_SelectedIndexChanged and is parsed back here; the "None" placeholder
            // never gets this handler.
            StyleSampleBitmapButton itemStyle = (StyleSampleBitmapButton)sender;
            OpenPieStyleDialog(itemStyle,System.Convert.ToInt32(itemStyle.Name));
        }
        private void OpenPieStyleDialog(StyleSampleBitmapButton item, int index)
        {
            LANVARIOColorPanel colorDialog = new LANVARIOColorPanel();
            try
            {
                SimpleInterior siAreaStyle = new SimpleInterior();
                // The cast holds because every swatch built in this class uses a SimpleInterior
                // for its interior.
                siAreaStyle = (SimpleInterior)item.AreaStyle.Interior;


                SimpleInterior siChangedStyle = null;
                // The panel opens with the swatch's current colour selected. Any result other than
                // OK leaves both the swatch and the colour array unchanged.
                colorDialog.colorListBox1.SelectedColor = siAreaStyle.ForeColor;

                if (colorDialog.ShowDialog() == DialogResult.OK)
                {
                    siChangedStyle = new SimpleInterior();
                    siChangedStyle.ForeColor = colorDialog.colorListBox1.SelectedColor;
                    colorDialog.FillStyle = siChangedStyle;
                    colorDialog.Dispose();
                    // Passes the slot index through so that the swatch and the matching array
                    // entry are updated together.
                    UpdateBinStyleSampleButton(index, item, siChangedStyle);
                }

            }
            catch (Exception e)
            {
                ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
            finally
            {
                // The panel is disposed here on every path, including the OK path, where it was
                // already disposed above.
                if (colorDialog != null)
                {
                    colorDialog.Dispose();
                }
            }
        }
        private void UpdateBinStyleSampleButton(int index, StyleSampleBitmapButton button, SimpleInterior siStyle)
        {
            try
            {
                // Builds a new AreaStyle with the same pattern value, 2, that
                // CmbPieColumn_SelectedIndexChanged uses, so the recoloured swatch matches a
                // freshly built one.
                AreaStyle areaStyle = new AreaStyle();
                SimpleInterior siAreaStyle = new SimpleInterior();
                SimpleLineStyle slStyle = new SimpleLineStyle();
                siAreaStyle.ForeColor = siStyle.ForeColor;
                siAreaStyle.Pattern = 2;
                // This writes into the dialog's copy of the colours, which SavePieSettings stores
                // as the defaults.
                _defaultPieThemeColor[index] = siStyle.ForeColor;
                areaStyle = new AreaStyle(slStyle, siAreaStyle);
                // Assigning a new AreaStyle to the button, rather than changing the old interior,
                // is what changes the swatch it shows.
                button.AreaStyle = areaStyle;
            }
            catch (Exception e)
            {
                ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Removes every Click handler stored under Control's private static "EventClick" key ("ClickEvent" under Mono) in
        /// the button's private Events list, so the handler added next is the only one. This relies
        /// on non-public WinForms members. If GetField or GetProperty finds nothing, it returns
        /// null and this method throws.
        /// </summary>
        private void RemoveClickEvent(StyleSampleBitmapButton b)
        {
            // The Click event key is read from Control's static field; the button passed to
            // GetValue plays no part for a static field.
            object key = (typeof(Control).GetField("EventClick",
                System.Reflection.BindingFlags.NonPublic |
                System.Reflection.BindingFlags.Static) ?? typeof(Control).GetField("ClickEvent",
                System.Reflection.BindingFlags.NonPublic |
                System.Reflection.BindingFlags.Static)).GetValue(b);
            System.Reflection.PropertyInfo eventHandlerListProperty =
            b.GetType().GetProperty("Events",
                System.Reflection.BindingFlags.NonPublic |
                System.Reflection.BindingFlags.Instance);
            System.ComponentModel.EventHandlerList eventHandlerList =
                (System.ComponentModel.EventHandlerList)
                eventHandlerListProperty.GetValue(b, null);
            // Removes the whole delegate stored under the key, which may combine several handlers,
            // in one call.
            eventHandlerList.RemoveHandler(key, eventHandlerList[key]);
        }
        /// <summary>
        /// There is no try/catch here, so a bad diameter string or a missing theme propagates to
        /// the caller. With ApplyPieTheme off or no pie columns, the pie chart is removed instead.
        /// </summary>
        public void ApplyPieChanges()
        {


            if (ThemeManager.Instance.ApplyPieTheme && ThemeManager.Instance.PieColumnsInformation.Count > 0)
            {
                if (ThemeManager.Instance.IsLastPieThemeDlgOpen)
                {
                    ThemeManager.Instance.IsLastPieThemeDlgOpen = false;
                }
                _pieTheme = ThemeManager.Instance.GetPieTheme;
                _originalTheme = _pieTheme;
                // The edits go onto a clone and are then copied back with Apply, so the live theme
                // is changed in one step.
                _pieThemeClone = (PieTheme)_pieTheme.Clone();
                _pieThemeClone.Graduated = chkGraduated.Checked;
                _pieThemeClone.Half = chkHalfPie.Checked;
                // Empty text gives diameter 0 here, while SavePieSettings uses 1.0 for the same
                // case. double.Parse follows the current culture and throws on text it cannot
                // parse.
                double diameter = numericTextBoxDiameter.Text.Length > 0 ? double.Parse(numericTextBoxDiameter.Text) : 0;
                // Only the number changes; the unit of the existing theme size is kept.
                PaperSize newSize = new PaperSize(diameter, ThemeManager.Instance.GetPieTheme.Size.Unit);
                _pieThemeClone.Size = newSize;
                // ThemePieFillStyle is rebuilt from scratch each time, so it holds exactly one
                // fill per category of the current theme, in category order.
                if (ThemeManager.Instance.ThemePieFillStyle == null)
                {
                    ThemeManager.Instance.ThemePieFillStyle = new List<BaseInterior>();
                }
                else
                {
                    ThemeManager.Instance.ThemePieFillStyle.Clear();
                }

                // The loop bound comes from the original theme while the fills are read from the
                // clone.
                for (int i = 0; i < _pieTheme.Categories.Count; i++)
                {
                    ThemeManager.Instance.ThemePieFillStyle.Add(_pieThemeClone.Categories[i].FillStyle);
                }
                _originalTheme.Apply(_pieThemeClone);
                ThemeManager.Instance.ApplyModifyPieTheme();
            }
            else
            {
                ThemeManager.Instance.ReomvePieChart();
            }
        }
        /// <summary>
        /// Digits and control keys are always allowed, and the culture's decimal separator only
        /// while the text has none. At most two digits may follow the separator: with "1.25", the
        /// substring ".25" has length 3, so
        /// another digit is refused. The checks look at the whole text, not at the caret position.
        /// </summary>
        private void NumericTextBoxDiameter_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Get the system NumberDecimalSeparator value
            string keyInput = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator;
            string inputValue = e.KeyChar.ToString();

            // Check whether the input key is digit or Control (such as Backspace key) or the decimal separator otherwise this event is handled
            // if control key is pressed on number of times the decimal separator is present only one time

            if (numericTextBoxDiameter.Text.Contains(keyInput))
            {
                // Once a separator is present, only digits and control keys pass, so a second
                // separator is refused.
                if (!char.IsControl(e.KeyChar)
               && !char.IsDigit(e.KeyChar)
                )
                {
                    e.Handled = true;
                }
            }
            else
            {
                // Without a separator, the separator itself is also allowed, e.g. typing "," after
                // "3" on a comma-decimal culture.
                if (!char.IsControl(e.KeyChar)
                && !char.IsDigit(e.KeyChar)
                && inputValue != keyInput
                )
                {
                    e.Handled = true;
                }
            }


            // The checks below can refuse keys that the first checks let through: any non-digit
            // key other than the separator, backspace (char 8) or '.' is refused, including other
            // control keys.
            if (char.IsDigit(e.KeyChar))
            {
                var data = numericTextBoxDiameter.Text.IndexOf(keyInput, StringComparison.Ordinal);
                if (data > -1)
                {
                    var d1 = numericTextBoxDiameter.Text.Substring(data);
                    // The substring starts at the separator, so a length of 3 means two decimals
                    // are already typed; e.g. in "2.5" the substring ".5" has length 2, so one
                    // more digit is accepted.
                    if (d1.Length >= 3)
                    {
                        e.Handled = true;
                    }
                }
            }
            else if (!inputValue.Equals(keyInput) && !(inputValue == "" + (char)8) && e.KeyChar != '.')
            {
                e.Handled = true;
                return;
            }

           
        }

        private void PIEChartChangeSetting_Load(object sender, EventArgs e)
        {
            try
            {
                if (this.cmbPieColumn != null)
                {
                    // Setting SelectedIndex to 0 raises SelectedIndexChanged, which builds the
                    // swatch for the first colour slot.
                    if (this.cmbPieColumn.Items.Count > 0)
                    {
                        this.cmbPieColumn.SelectedIndex = 0;
                    }
                    else
                    {

                        // With no columns, a white placeholder swatch named "None" is shown and no
                        // Click handler is attached, so no colour can be picked.
                        StyleSampleBitmapButton item = null;
                        AreaStyle areaStyle = new AreaStyle();
                        SimpleInterior siAreaStyle = new SimpleInterior();
                        SimpleLineStyle slStyle = new SimpleLineStyle();
                        item = new StyleSampleBitmapButton();
                        siAreaStyle.Pattern = 2;
                        siAreaStyle.ForeColor = System.Drawing.Color.White;
                        areaStyle = new AreaStyle(slStyle, siAreaStyle);
                        item.Name = "None";
                        item.Height = 30;
                        item.Width = 30;

                        item.AreaStyle = areaStyle;
                        if (item != null)
                        {
                            RemoveClickEvent(item);
                            this.tableLayoutPanel1.Controls.Clear();
                            this.tableLayoutPanel1.Controls.Add(item, 0, 0);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

        }

        private void ChkGraduated_CheckedChanged(object sender, EventArgs e)
        {
            EnableMaxValue();
        }
        /// <summary>
        /// Only Visible is toggled; the designer creates txtMaxValue and lblforvalue with Enabled
        /// false, so they show but cannot be edited.
        /// </summary>
        private void EnableMaxValue()
        {
            if (chkGraduated.Checked)
            {
                txtMaxValue.Visible = true;
                lblforvalue.Visible = true;
                
            }
            else
            {
                 txtMaxValue.Visible = false;
                lblforvalue.Visible = false; 
            }
        }
        #endregion
        
        #region Private Button Event 
        private void ButtonOK_Click(object sender, EventArgs e)
        {
            try
            {
                // Leaving the diameter box for the button runs its Validating handler first, which
                // clears an out-of-range value, so such input ends up here as empty text and gets
                // the message.
                if (!string.IsNullOrEmpty(numericTextBoxDiameter.Text))
                {

                    // DialogResult is set before saving, so a caller of ShowDialog sees OK even if
                    // SavePieSettings catches an error.
                    DialogResult = DialogResult.OK;
                    SavePieSettings();
                    this.Close();
                }
                else
                {
                    MessageBox.Show("Please Enter the value between 0.1 to 10");
                    numericTextBoxDiameter.Focus();
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                // The form is closed on error as well, so a failure does not leave the dialog
                // open.
                this.Close();
            }
        }
        // This call back function is called when the we click cancel button on the dialog
        private void ButtonCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// A fresh settings object is stored before any parsing. If a node is missing
        /// (SelectSingleNode returns null) or a value fails to convert, the catch leaves that
        /// object partly filled, and LoadDefaultSetting will not parse again because it is no
        /// longer null.
        /// </summary>
        private void LoadDefaultPieChartSettings(XmlElement root)
        {
            try
            {
                // load all
                ThemeManager.Instance.DefaultPieChartChangeSettings = new PieThemeChartChangeSettings();
                XmlNode node = root.SelectSingleNode("//DefaultPieChartSettings");
                string temptextheightVal = node.SelectSingleNode("Diameter").InnerText;
                string tempGraduated = node.SelectSingleNode("Graduated").InnerText;
                string tempHalfPie = node.SelectSingleNode("HalfPie").InnerText;
                if (temptextheightVal != null && tempGraduated != null&& tempHalfPie !=null &&
                    temptextheightVal.Length != 0 && tempGraduated.Length != 0 && tempHalfPie.Length != 0)
                {
                       // This condition is true for any text Convert.ToBoolean accepts ("True" or
                       // "False", any case); other text throws and jumps to the catch, so
                       // Diameter, Graduated and Half are all left unset.
                       if ((Convert.ToBoolean(tempGraduated) == true || Convert.ToBoolean(tempGraduated) == false) && 
                          (Convert.ToBoolean(tempHalfPie) == true || Convert.ToBoolean(tempHalfPie) == false))
                       {
                    ThemeManager.Instance.DefaultPieChartChangeSettings.Diameter = Convert.ToDouble(temptextheightVal);
                    ThemeManager.Instance.DefaultPieChartChangeSettings.Graduated = Convert.ToBoolean(tempGraduated);
                    ThemeManager.Instance.DefaultPieChartChangeSettings.Half = Convert.ToBoolean(tempHalfPie);
                       }
                }
                XmlNode node1 = root.SelectSingleNode("//DefaultPieChartColourList");
                string fill1 = node1.SelectSingleNode("FillColor1").InnerText;
                string fill2 = node1.SelectSingleNode("FillColor2").InnerText;
                string fill3 = node1.SelectSingleNode("FillColor3").InnerText;
                string fill4 = node1.SelectSingleNode("FillColor4").InnerText;
                string fill5 = node1.SelectSingleNode("FillColor5").InnerText;
                string fill6 = node1.SelectSingleNode("FillColor6").InnerText;

                if (fill1 != null && fill2 != null && fill3 != null && fill4 != null
                    && fill5 != null && fill5 != null &&
                    fill1.Length != 0 && fill2.Length != 0 && fill3.Length != 0 && fill4.Length != 0
                    && fill5.Length != 0 && fill6.Length != 0)
                {
                    ThemeManager.Instance.DefaultPieChartChangeSettings.DefaultColor = new System.Drawing.Color[6];

                    // Each fill colour is read as "R,G,B"; e.g. "255,128,0" gives
                    // Color.FromArgb(255,128,0). A missing part throws IndexOutOfRangeException,
                    // and a part outside 0 to 255 makes FromArgb throw.
                    string[] strcol = fill1.Split(',');
                    ThemeManager.Instance.DefaultPieChartChangeSettings.DefaultColor[0] = Color.FromArgb(Convert.ToInt32(strcol[0]), Convert.ToInt32(strcol[1]), Convert.ToInt32(strcol[2]));

                    string[] strcol1 = fill2.Split(',');
                    ThemeManager.Instance.DefaultPieChartChangeSettings.DefaultColor[1] = Color.FromArgb(Convert.ToInt32(strcol1[0]), Convert.ToInt32(strcol1[1]), Convert.ToInt32(strcol1[2]));

                    string[] strcol2 = fill3.Split(',');
                    ThemeManager.Instance.DefaultPieChartChangeSettings.DefaultColor[2] = Color.FromArgb(Convert.ToInt32(strcol2[0]), Convert.ToInt32(strcol2[1]), Convert.ToInt32(strcol2[2]));

                    string[] strcol3 = fill4.Split(',');
                    ThemeManager.Instance.DefaultPieChartChangeSettings.DefaultColor[3] = Color.FromArgb(Convert.ToInt32(strcol3[0]), Convert.ToInt32(strcol3[1]), Convert.ToInt32(strcol3[2]));

                    string[] strcol4 = fill5.Split(',');
                    ThemeManager.Instance.DefaultPieChartChangeSettings.DefaultColor[4] = Color.FromArgb(Convert.ToInt32(strcol4[0]), Convert.ToInt32(strcol4[1]), Convert.ToInt32(strcol4[2]));

                    string[] strcol5 = fill6.Split(',');
                    ThemeManager.Instance.DefaultPieChartChangeSettings.DefaultColor[5] = Color.FromArgb(Convert.ToInt32(strcol5[0]), Convert.ToInt32(strcol5[1]), Convert.ToInt32(strcol5[2]));


                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        private void LoadDefaultSetting()
        {
            XmlElement rootElement = null;
            try
            {
                // The database copy of the config takes priority; the mapconfig.xml file in the
                // map application folder is read only when that returns null.
                _defaultDoc = ThemeManager.Instance.MapControl.GetmapConfigSettingFromDB();
                if (_defaultDoc == null)
                {
                    _defaultDoc = new XmlDocument();
                    // With a null XmlResolver, Load does not fetch external resources such as DTDs
                    // or external entities.
                    _defaultDoc.XmlResolver = null;
                    _defaultDoc.Load(Path.Combine(ThemeManager.Instance.MapControl.MapAppPath, "mapconfig.xml"));
                }
                rootElement = _defaultDoc.DocumentElement;
                // Defaults are parsed only once per process. Later dialogs start from the
                // in-memory settings, including values saved by an earlier OK.
                if (ThemeManager.Instance.DefaultPieChartChangeSettings == null)
                {
                    LoadDefaultPieChartSettings(rootElement);
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        public void SavePieSettings()
        {
            try
            {
                // Graduated and Half are written before the diameter is parsed, so a parse failure
                // leaves those two saved but Diameter and DefaultColor unchanged.
                ThemeManager.Instance.DefaultPieChartChangeSettings.Graduated = chkGraduated.Checked;
                ThemeManager.Instance.DefaultPieChartChangeSettings.Half = chkHalfPie.Checked;
                 // Empty text falls back to 1.0 here, unlike the 0 used in ApplyPieChanges.
                 double diameter = numericTextBoxDiameter.Text.Length> 0? double.Parse(numericTextBoxDiameter.Text): 1.0;
                ThemeManager.Instance.DefaultPieChartChangeSettings.Diameter = diameter;
                // The working array is stored itself, so the next dialog's clone in
                // LoadPieChartSettings starts from these picks.
                ThemeManager.Instance.DefaultPieChartChangeSettings.DefaultColor = _defaultPieThemeColor;

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        #endregion

        private void numericTextBoxDiameter_Validating(object sender, CancelEventArgs e)
        {
            double value = 0.0;
            // Text that does not parse, such as a lone separator, is left as it is with no
            // message.
            if (Double.TryParse(numericTextBoxDiameter.Text, out value))
            {
                if (value >= 0.1 && value <= 10)
                {
                    // Rewriting the text normalizes it in the current culture, e.g. "05" becomes
                    // "5" and "1.50" becomes "1.5".
                    numericTextBoxDiameter.Text = value.ToString();
                    numericTextBoxDiameter.Focus();
                }
                else
                {
                    // Out-of-range input, e.g. 12 or 0.05, is cleared, so ButtonOK_Click then sees
                    // empty text. e.Cancel is never set, so focus can still leave the box.
                    MessageBox.Show("Please Enter the value between 0.1 to 10");
                    numericTextBoxDiameter.Text = string.Empty;
                    numericTextBoxDiameter.Focus();
                }
            }
            
        }
    }
}
