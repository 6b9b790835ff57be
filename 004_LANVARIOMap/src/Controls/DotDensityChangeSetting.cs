/*
 * Builds a modal dialog for editing the dot-density theme defaults held on the ThemeManager
 * singleton: value per dot, dot size and dot colour. The constructor fills the size list and, only
 * when the singleton has no settings object yet, creates one from the DefaultDotDensitySettings
 * node of the map configuration, read from the database or else from mapconfig.xml. The Load
 * handler copies that shared object into the controls, and OK writes the controls back into the
 * same object before closing, so later dialogs start from the last saved values. Errors are passed
 * to the Enterprise Library policy "ExceptionPolicy" instead of being rethrown.
 */
#region Using Directives

using System;
using System.Windows.Forms;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using MapInfo.Geometry;
using System.Drawing;
using System.Xml;
using System.Globalization;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using System.Reflection;

#endregion

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Class DotDensityChangeSetting
    /// Create Dot Density Theme Dialog
    /// </summary>
    public partial class DotDensityChangeSetting : Form
    {
        /// <summary>
        /// Configuration document that seeds the defaults; within this class it is only set and
        /// read inside LoadDefaltSetting.
        /// </summary>
        XmlDocument Defaultdoc = null;

        public DotDensityChangeSetting()
        {
            InitializeComponent();
            this.ShowIcon = false;
            // Runs before the Load event, so when DotDensityChangeSetting_Load reads the shared
            // settings object it has already been created, if the configuration could be read.
            LoadDefaltSetting();
        }

        /// <summary>
        /// LoadDefaltSetting
        /// Method to Load Default Settings on Dialog.
        /// </summary>
        private void LoadDefaltSetting()
        {

            this.cmbDotSize.Items.Clear();

            // Item order matters: index 0 is One and index 1 is Two, which the Load handler relies
            // on when it sets SelectedIndex and Save relies on when it casts SelectedItem back.
            this.cmbDotSize.Items.Add(MapInfo.Mapping.Thematics.DotDensitySize.One);
            this.cmbDotSize.Items.Add(MapInfo.Mapping.Thematics.DotDensitySize.Two);

            XmlElement DefaultDotDensityroot = null;
            try
            {
                // The database copy of the map configuration takes precedence; mapconfig.xml under
                // MapAppPath is loaded only when the database call returns null.
                Defaultdoc = LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.GetmapConfigSettingFromDB();
                if (Defaultdoc == null)
                {
                    Defaultdoc = new XmlDocument();
                    Defaultdoc.Load(System.IO.Path.Combine(LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.MapAppPath, "mapconfig.xml"));
                }

                DefaultDotDensityroot = Defaultdoc.DocumentElement;
                // The shared settings are built once per ThemeManager instance; later dialogs skip
                // the parse and reuse whatever the previous OK stored.
                if (LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting == null)
                {
                    LoadDefaultDotDensitySettings(DefaultDotDensityroot);
                }
            }
            catch (Exception e)
            {
                ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// LoadDefaultDotDensitySettings
        /// Method to Load Default Settings on Dialog.
        /// </summary>
        private void LoadDefaultDotDensitySettings(XmlElement root)
        {
            try
            {
                // The settings object is assigned before any parsing, so if a node is missing
                // (SelectSingleNode returns null and the next access throws) or a value fails to
                // convert, the singleton keeps a partly filled object and this method is not run
                // again for later dialogs.
                LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting = new DotDensityChangeSettingsDialog();

                XmlNode ChildDefaultDotDensityNode = root.SelectSingleNode("//DefaultDotDensitySettings");
                String maxdots = ChildDefaultDotDensityNode.SelectSingleNode("MaxDots").InnerText;
                String dotsize = ChildDefaultDotDensityNode.SelectSingleNode("DotSize").InnerText;

                String dotcolor = ChildDefaultDotDensityNode.SelectSingleNode("DotColor").InnerText;

                // All three values must be non-empty; otherwise the new object keeps its initial
                // property values.
                if (maxdots != null && dotsize != null && dotcolor != null && maxdots.Length > 0 && dotsize.Length > 0 && dotcolor.Length > 0)
                {
                    // The MaxDots text becomes ValuePerDot, e.g. "50" gives 50; text that is not a
                    // whole number, such as "2.5", makes Convert.ToInt32 throw into the handler
                    // below.
                    LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting.ValuePerDot = Convert.ToInt32(maxdots);
                    // Only the exact text of DotDensitySize.Two.ToString() selects size Two; any
                    // other text falls back to One.
                    if (dotsize == MapInfo.Mapping.Thematics.DotDensitySize.Two.ToString())
                    {
                        LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting.DotSize = MapInfo.Mapping.Thematics.DotDensitySize.Two;
                    }
                    else
                    {
                        LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting.DotSize = MapInfo.Mapping.Thematics.DotDensitySize.One;
                    }
                    // DotColor is read as comma-separated red, green and blue: "255,0,0" splits
                    // into three parts and gives Color.FromArgb(255, 0, 0); fewer than three parts
                    // throws on indexing, and a component outside 0-255 makes FromArgb throw.
                    string[] colors = dotcolor.Split(',');
                    System.Drawing.Color imageColor = Color.FromArgb(Convert.ToInt32(colors[0]),
                        Convert.ToInt32(colors[1]),
                        Convert.ToInt32(colors[2]));
                    LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting.DotColor = imageColor;
                }
            }
            catch (Exception e)
            {
                ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// isNumeric
        /// method check wrong number format.
        /// </summary>
        public bool isNumeric(string val, System.Globalization.NumberStyles NumberStyle)
        {
            try
            {
                double result;
                // TryParse reports bad text by returning false rather than throwing, so the catch
                // only sees failures such as an unsupported NumberStyles combination;
                // CurrentCulture means the decimal and group separators follow the user's locale.
                return double.TryParse(val, NumberStyle, System.Globalization.CultureInfo.CurrentCulture, out result);
            }
            catch (Exception e)
            {
                ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
            return false;
        }

        /// <summary>
        /// Copies the shared settings into the controls when the form loads; with no settings
        /// object the controls stay empty and the colour button gets no Click handler.
        /// </summary>
        private void DotDensityChangeSetting_Load(object sender, EventArgs e)
        {
            try
            {
                MapInfo.Styles.AreaStyle st = new MapInfo.Styles.AreaStyle();
                MapInfo.Styles.SimpleInterior si = new MapInfo.Styles.SimpleInterior();
                MapInfo.Styles.SimpleLineStyle sis = new MapInfo.Styles.SimpleLineStyle();
                si.Pattern = 2;
                if (LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting != null)
                {
                    Color imagecolor = LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting.DotColor;
                    // Both fore and back colour of the sample interior take the stored dot colour;
                    // the button's AreaStyle is where stylebitmapButton_Click and
                    // SaveDotDensitySettings later read the colour from.
                    si.ForeColor = imagecolor;
                    si.BackColor = imagecolor;

                    st = new MapInfo.Styles.AreaStyle(sis, si);
                    this.stylebitmapButton.AreaStyle = st;
                    // Wired here rather than in the designer, so the handler exists only when a
                    // settings object was found and the button already carries an AreaStyle with a
                    // SimpleInterior.
                    this.stylebitmapButton.Click += new EventHandler(this.stylebitmapButton_Click);

                    this.txtDotValue.Text = LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting.ValuePerDot.ToString();

                    // Any size other than One selects index 1, matching the item order set in
                    // LoadDefaltSetting.
                    if (LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting.DotSize == MapInfo.Mapping.Thematics.DotDensitySize.One)
                    {
                        this.cmbDotSize.SelectedIndex = 0;
                    }
                    else
                    {
                        this.cmbDotSize.SelectedIndex = 1;
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Event handler for the stylebitmapButton button press event.
        /// </summary>
        private void stylebitmapButton_Click(object sender, EventArgs e)
        {
            // Declared outside the try so the finally block can dispose the colour panel on every
            // path.
            LANVARIOColorPanel colorpanel = null;
            try
            {
                colorpanel = new LANVARIOColorPanel();

                MapInfo.Styles.SimpleInterior bitmapStyle1 = new MapInfo.Styles.SimpleInterior();
                // The current colour is read back from the button's own interior, which must be a
                // SimpleInterior as set by the Load handler or an earlier click; otherwise the
                // cast throws and is handled below.
                Color mycolor1 = ((MapInfo.Styles.SimpleInterior)this.stylebitmapButton.AreaStyle.Interior).ForeColor;
                MapInfo.Styles.SimpleInterior si = null;
                si = new MapInfo.Styles.SimpleInterior();
                si.Pattern = 2;
                colorpanel.colorListBox1.SelectedColor = mycolor1;
                si.ForeColor = mycolor1;
                MapInfo.Styles.AreaStyle st1 = new MapInfo.Styles.AreaStyle();
                MapInfo.Styles.SimpleLineStyle sis1 = new MapInfo.Styles.SimpleLineStyle();
                DialogResult result = colorpanel.ShowDialog(); 
                

                // On OK the chosen colour becomes the sample's foreground; on any other result the
                // sample is rebuilt with the previous foreground colour, so the visible colour
                // stays the same.
                if (result == DialogResult.OK)
                {
                    si.ForeColor = colorpanel.colorListBox1.SelectedColor;
                    colorpanel.FillStyle = si;
                    st1 = new MapInfo.Styles.AreaStyle(sis1, si);
                    this.stylebitmapButton.AreaStyle = st1;

                    if (colorpanel != null)
                    {
                        colorpanel.Dispose();
                    }
                }
                else
                {
                    st1 = new MapInfo.Styles.AreaStyle(sis1, si);
                    this.stylebitmapButton.AreaStyle = st1;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                if (colorpanel != null)
                {
                    colorpanel.Dispose();
                }
            }
        }

        /// <summary>
        /// SaveDotDensitySettings
        /// </summary>
        public void SaveDotDensitySettings()
        {
            // Logs the declaring type and method name through Enterprise Library logging on every
            // call.
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            try
            {
                // An empty box leaves the dialog open with focus on the text box and no settings
                // changed.
                if (this.txtDotValue.Text != null && this.txtDotValue.Text != string.Empty)
                {
                    try
                    {
                        MapInfo.Styles.SimpleInterior si = new MapInfo.Styles.SimpleInterior();
                        // The colour saved is the foreground of the button's sample interior, i.e.
                        // the last colour picked or the one loaded.
                        si = (MapInfo.Styles.SimpleInterior)this.stylebitmapButton.AreaStyle.Interior;
                        if (LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting != null)
                        {
                            LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting.DotColor = si.ForeColor;
                            // SelectedItem holds the boxed DotDensitySize added in
                            // LoadDefaltSetting; if nothing is selected the unboxing cast throws
                            // and the inner catch handles it.
                            if ((MapInfo.Mapping.Thematics.DotDensitySize)this.cmbDotSize.SelectedItem == MapInfo.Mapping.Thematics.DotDensitySize.One)
                            {
                                LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting.DotSize = MapInfo.Mapping.Thematics.DotDensitySize.One;
                            }
                            else
                            {
                                LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting.DotSize = MapInfo.Mapping.Thematics.DotDensitySize.Two;
                            }
                            LANVARIO.Map.Manager.ThemeManager.Instance.DefaultDotDensityChangeSetting.ValuePerDot = Convert.ToDouble(this.txtDotValue.Text);
                            // DialogResult becomes OK only when the settings object exists and
                            // every assignment above succeeded; otherwise the form closes with
                            // whatever DialogResult it already had.
                            this.DialogResult = System.Windows.Forms.DialogResult.OK;
                        }
                    }
                    catch (Exception e)
                    {
                        ExceptionPolicy.HandleException(e, "ExceptionPolicy");
                    }
                    finally
                    {
                        // The form closes whether or not saving succeeded.
                        this.Close();
                    }
                }
                else
                {
                    this.txtDotValue.Focus();
                }
            }
            catch (Exception e)
            {
                ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Method to Save Default Settings on OK button click.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnOK_Click(object sender, EventArgs e)
        {
            SaveDotDensitySettings();
        }

        /// <summary>
        /// Method to Cancel Button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            try
            {
                // Cancel leaves the shared settings untouched; a colour picked on the button is
                // discarded with the form.
                DialogResult = DialogResult.Cancel;
            }
            catch (Exception e1)
            {
                ExceptionPolicy.HandleException(e1, "ExceptionPolicy");
            }
            finally
            {
                this.Close();
            }
        }

        /// <summary>
        /// Accepts digits, backspace (char 8) and '.', and swallows any other typed character;
        /// pasted text does not pass through this handler.
        /// </summary>
        private void txtDotValue_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!Char.IsDigit(e.KeyChar) &&
                e.KeyChar != (char)8  && e.KeyChar != '.')
            {
                e.Handled = true;
            }
        }

        private void txtDotValue_TextChanged(object sender, EventArgs e)
        {
            // Clamps whole-number entries to 1..999: typing "1000" shows the message and resets
            // the text to "999", and "0" resets it to "1". Assigning Text raises TextChanged
            // again, but the new value is in range so no second message appears. Text that is not
            // a whole number, such as "" or "2.5", skips the check.
            int valueBack = 0;
            if (Int32.TryParse(txtDotValue.Text, out valueBack))
            {
                if (valueBack <= 0 || valueBack > 999)
                {
                    MessageBox.Show("Please enter a value between 1 and 999.");
                    if (valueBack <= 0)
                    {
                        txtDotValue.Text = "1";
                    }
                    else if (valueBack > 999)
                    {
                        txtDotValue.Text = "999";
                    }
                    txtDotValue.Focus();
                }
            }
        }
    }
}
