/*
 * Lets the user rename a custom coordinate file and pick its point symbol, then stores the result.
 * The constructor parses the incoming style string into a default symbol, shows a size-capped copy
 * on the sample button and fills the name box. Clicking the sample opens a trimmed MapInfo symbol
 * dialog seeded with the caller's transparency; accepting it replaces the current symbol and
 * records the slider value. OK turns the current symbol into a custom style string and, depending
 * on ThemeManager's apply preference, writes it to the shared coordinate row or to the user's
 * serialized settings, then exposes the name and style through the two public properties.
 */
using System;
using System.Windows.Forms;
using MapInfo.Styles;

using System.Reflection;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using LANVARIO.Map.Manager;
using MapInfo.Windows.Dialogs;
using System.Xml.Serialization;
using System.IO;
using System.Linq;

namespace LANVARIO.Map.Controls
{
    public partial class ModifyCustomCoordinateFile : Form
    {
        /// <summary>
        /// The full-size symbol that OK saves; the sample button may show a shrunken clone of it
        /// instead.
        /// </summary>
        MapInfo.Styles.BasePointStyle _currentSymbolStyle;
        /// <summary>
        /// Symbol parsed from the style string passed in, used again whenever the current symbol is
        /// null.
        /// </summary>
        MapInfo.Styles.BasePointStyle _defaultSymbolStyle;
        /// <summary>
        /// Created on the first symbol click and reused, so its tab removal runs only once.
        /// </summary>
        private MapInfo.Windows.Dialogs.SymbolStyleDlg _symbolStyleDlg = null;
        private const double _symbolSampleStyleSizeLimit = 96.0d;
        private const double _symbolButtonStyleSizeLimit = 24.0d;
        /// <summary>
        /// Caller's transparency, pushed onto the dialog's slider each time it opens; a value
        /// picked in the dialog does not change this field.
        /// </summary>
        private double _transparency = 0;
        private LayerManager _layerManager;

        private string _seletedCoordinateFileName = string.Empty;
        private string _strCoordinateStyle = string.Empty;
        private string _custCoordID = string.Empty;
        /// <summary>
        /// Set only by a successful OK, together with _updatedCoordinateStyle, so both keep their
        /// defaults after Cancel or a failure.
        /// </summary>
        public string _updatedCoordinateFileName { get; set; }
        public string _updatedCoordinateStyle { get; set; }
        /// <summary>
        /// IsFileNameEdited only matters when SeletedFileName is non-empty; with an empty name the
        /// box stays enabled and blank.
        /// </summary>
        public ModifyCustomCoordinateFile(string SeletedFileName, string StyleString, string  CustCoordID , bool IsFileNameEdited,double Transparency)
        {
            InitializeComponent();
            ShowIcon = false;
            _seletedCoordinateFileName = SeletedFileName;
            _strCoordinateStyle = StyleString;
            _custCoordID = CustCoordID;
            _transparency = Transparency;
            _layerManager = new LayerManager(ThemeManager.Instance.MapControl.Map.Map);
            if (ThemeManager.Instance.custCoord == null)
                ThemeManager.Instance.custCoord = new CustomCoordinate(ThemeManager.Instance.MapControl);
            if (ThemeManager.Instance._customCoordinate != null)
                ThemeManager.Instance._customCoordinate = new OptionCustomCoordinate(ThemeManager.Instance.MapControl);

            // Only the symbol part of the parsed composite style is used by this form.
            CompositeStyle cstyle = ThemeManager.Instance.GetCustCordPointStyle(_strCoordinateStyle);
            _defaultSymbolStyle = cstyle.SymbolStyle;            
            styleSampleBitmapButtonSymbol.SymbolStyle = _defaultSymbolStyle;     
            // Runs after the button gets the style, because it resizes whatever the button
            // currently holds.
            LimitSampleSymbolSize();
            // Points at the original object, not the button's clone, so a symbol of 36 points is
            // still saved as 36.
            _currentSymbolStyle = _defaultSymbolStyle;
            if (!string.IsNullOrEmpty(_seletedCoordinateFileName))
            {
                txtFileName.Text = _seletedCoordinateFileName;
                txtFileName.Enabled =IsFileNameEdited;
            }
        }

        /// <summary>
        /// Restores the default symbol if the current one is null, so the dialog never opens empty.
        /// </summary>
        private void styleSampleBitmapButtonSymbol_Click(object sender, EventArgs e)
        {
            if (_currentSymbolStyle == null)
            {
                _currentSymbolStyle = _defaultSymbolStyle;
                styleSampleBitmapButtonSymbol.SymbolStyle = _defaultSymbolStyle;
            }            
            SetCustCoordinateSetting(_transparency);
        }
        private void btnOK_Click(object sender, EventArgs e)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType,
             MethodBase.GetCurrentMethod()));
            try
            {
                // Built before the name check, from the full-size current symbol rather than the
                // button preview.
                string StyleString = _currentSymbolStyle.ToString(StyleStringType.Custom);
                string strFileName = string.Empty;
                // Only an empty box is refused; the key filter keeps spaces out of typed input.
                if ((!string.IsNullOrEmpty(txtFileName.Text)))
                {
                    strFileName = txtFileName.Text;
                    // OptionMenu writes to the shared custom coordinate row keyed by _custCoordID.
                    // LayerPrefrence saves to the current user's settings. Any other preference saves
                    // nothing but still fills the two result properties.
                    if (ThemeManager.Instance.custCoordApplyPrefrence == CustomCoordinateApplyPrefrence.OptionMenu)
                    {
                        SQLDBManager.Instance.UpdateCoustomCoordinateFileInDB(null, strFileName, StyleString, _custCoordID);
                    }
                    else if (ThemeManager.Instance.custCoordApplyPrefrence == CustomCoordinateApplyPrefrence.LayerPrefrence)
                    {
                        UpdateCoordinateSettingsInDB(strFileName, StyleString);
                    }

                    // Set after the save, so an exception in either save branch leaves both
                    // properties unset.
                    _updatedCoordinateFileName = strFileName;
                    _updatedCoordinateStyle = StyleString;
                    Application.DoEvents(); // to avoid  collection was modified -- exception in the subsequent code.
                    this.DialogResult = DialogResult.OK;
                    this.Close();
                }
                else
                {
                    // The form stays open so the user can type a name and press OK again.
                    MessageBox.Show("Please Enter the File Name!");
                }
            }
            catch (Exception theEx)
            {
                // On any failure the form closes without setting DialogResult or the result
                // properties.
                ExceptionPolicy.HandleException(theEx, "ExceptionPolicy");
                this.Close();
            }
        }

        /// <summary>
        /// Close runs in both the try and the finally, and DialogResult is set to Cancel last.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            try
            {
                this.Close();
            }
            catch (Exception theEx)
            {
                ExceptionPolicy.HandleException(theEx, "ExceptionPolicy");
            }
            finally
            {
                this.Close();
                this.DialogResult = DialogResult.Cancel;
            }
        }

        

        private void ModifyCustomCoordinateFile_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        /// <summary>
        /// Typed input is limited to letters, digits, underscore, period and backspace: typing "a
        /// b-1" leaves "ab1".
        /// </summary>
        private void txtFileName_KeyPress(object sender, KeyPressEventArgs e)
        {

            // Character 8 is backspace, let through so the user can still delete.
            if (!char.IsLetterOrDigit(e.KeyChar) && (e.KeyChar != '_') && (e.KeyChar != 8) && (e.KeyChar != '.'))
            {
                // Both branches suppress the key, so space is treated like any other refused
                // character.
                if (e.KeyChar == ' ')
                {
                    e.Handled = true;
                }
                else
                {
                    e.Handled = true;
                }

               
            }

        }
        
        /// <summary>
        /// Opens the symbol dialog on the current symbol and, on OK, takes the chosen symbol and
        /// transparency; on Cancel nothing changes.
        /// </summary>
        private void SetCustCoordinateSetting(double Transparency)
        {
            if (this._symbolStyleDlg == null)
            {
                _symbolStyleDlg = new MapInfo.Windows.Dialogs.SymbolStyleDlg();
                _symbolStyleDlg.ShowIcon = false;
                // Removes tabPage2 and tabPage3 from the dialog's MapInfo tab control, leaving its
                // other pages.
                Control[] controlTabs = _symbolStyleDlg.Controls.Find("tabControl", true);
                if (controlTabs.Count() > 0)
                {
                    foreach (Control _ctrl in controlTabs)
                    {
                        if (_ctrl is MapInfo.Windows.Controls.TabControl)
                        {
                            TabControl _tb = (TabControl)(_ctrl as MapInfo.Windows.Controls.TabControl);
                            _tb.TabPages.RemoveByKey("tabPage2");
                            _tb.TabPages.RemoveByKey("tabPage3");
                            // Stops at the first matching tab control found.
                            break;
                        }
                    }
                }
            }
            _symbolStyleDlg.SymbolStyle = _currentSymbolStyle;
            TrackBar _trackBarTransparency = null;
            // The slider sits inside the translucency picker, so it is found in two nested
            // searches; if several match, the last one found is used.
            Control[] _controlsTrackBarTransparency = _symbolStyleDlg.Controls.Find("trackBarValuePickerTranslucency", true);                
            if (_controlsTrackBarTransparency != null && _controlsTrackBarTransparency.Length > 0)
            {
                foreach (Control _ctrl in _controlsTrackBarTransparency)
                {
                    Control[] _controls_tb = _ctrl.Controls.Find("trackBar", true);
                    if (_controls_tb != null && _controls_tb.Length > 0)
                    {
                        _trackBarTransparency = _controls_tb[0] as TrackBar;
                        if (_trackBarTransparency != null)
                        {
                            // Convert.ToInt32 rounds to the nearest integer, halves to even: 40.6
                            // gives 41, 2.5 gives 2. The result must lie in the slider's Minimum
                            // to Maximum range, as TrackBar.Value throws otherwise.
                            _trackBarTransparency.Value = Convert.ToInt32(Transparency);
                        }
                    }   
                }
            }
            // Modal; the same dialog instance keeps its trimmed tabs between openings.
            if (_symbolStyleDlg.ShowDialog() == DialogResult.OK)
            {
                _currentSymbolStyle = _symbolStyleDlg.SymbolStyle;
                // In LayerPrefrence mode the slider value goes into the per-user settings object,
                // created on first use. Otherwise it goes onto the map control's default custom
                // coordinate symbol style.
                if (_trackBarTransparency != null)
                {
                    // The settings object is created only if missing, so earlier fields in it are
                    // kept.
                    if (ThemeManager.Instance.custCoordApplyPrefrence == CustomCoordinateApplyPrefrence.LayerPrefrence)
                    {
                        if (ThemeManager.Instance.custcordSettings == null)
                        { 
                            ThemeManager.Instance.custcordSettings = new CustomCordSymbolSetting();
                        }
                        ThemeManager.Instance.custcordSettings.Transparency = _trackBarTransparency.Value;
                    }
                    else
                    {
                        ThemeManager.Instance.MapControl.DefaultCustCoordSymbolStyle.Transparency = _trackBarTransparency.Value;
                    }
                }

                // The button first gets the dialog's symbol, then LimitSampleSymbolSize may swap
                // in a shrunken clone; _currentSymbolStyle keeps the full size.
                styleSampleBitmapButtonSymbol.SymbolStyle = _symbolStyleDlg.SymbolStyle;
                LimitSampleSymbolSize();
               
            }
        }
        /// <summary>
        /// Keeps the preview inside the 40x35 button: a symbol above 24 points, say 36, is drawn at
        /// 24. The vector case assigns a resized clone. The font and bitmap cases do the same.
        /// </summary>
        private void LimitSampleSymbolSize()
        {
            // Styles at or below 24 points, and point style types other than these three, are
            // shown unchanged.
            if (styleSampleBitmapButtonSymbol.SymbolStyle.PointSize > _symbolButtonStyleSizeLimit)
            {
                if (styleSampleBitmapButtonSymbol.SymbolStyle is MapInfo.Styles.SimpleVectorPointStyle)
                {
                    MapInfo.Styles.SimpleVectorPointStyle sv = (MapInfo.Styles.SimpleVectorPointStyle)styleSampleBitmapButtonSymbol.SymbolStyle.Clone();
                    sv.PointSize = _symbolButtonStyleSizeLimit;
                    styleSampleBitmapButtonSymbol.SymbolStyle = sv;
                }
                else if (styleSampleBitmapButtonSymbol.SymbolStyle is MapInfo.Styles.FontPointStyle)
                {
                    MapInfo.Styles.FontPointStyle fp = (MapInfo.Styles.FontPointStyle)styleSampleBitmapButtonSymbol.SymbolStyle.Clone();
                    fp.PointSize = _symbolButtonStyleSizeLimit;
                    styleSampleBitmapButtonSymbol.SymbolStyle = fp;
                }
                else if (styleSampleBitmapButtonSymbol.SymbolStyle is MapInfo.Styles.BitmapPointStyle)
                {
                    MapInfo.Styles.BitmapPointStyle bp = (MapInfo.Styles.BitmapPointStyle)styleSampleBitmapButtonSymbol.SymbolStyle.Clone();
                    bp.PointSize = _symbolButtonStyleSizeLimit;
                    styleSampleBitmapButtonSymbol.SymbolStyle = bp;
                }
            }
        }
        /// <summary>
        /// Stores the chosen style inside ThemeManager's per-user settings object, serializes that
        /// whole object to XML and saves it under the current user's id with the file name.
        /// </summary>
        private void UpdateCoordinateSettingsInDB(string FileName, string PointStyle)
        {
            try
            {
                string serializedSettings = string.Empty;
                // The style goes into the shared settings object before serializing, so it also
                // stays in memory when the save fails.
                ThemeManager.Instance.custcordSettings.FontStyleString = PointStyle;
                serializedSettings = string.Empty;
                using (MemoryStream stream = new MemoryStream())
                {
                    XmlSerializer serializer = new XmlSerializer(typeof(CustomCordSymbolSetting));
                    serializer.Serialize(stream, ThemeManager.Instance.custcordSettings);
                    // The XML is built in memory and turned into text through MapState's UTF-8
                    // helper before being stored.
                    serializedSettings = Entities.MapState.UTF8ByteArrayToString(stream.ToArray());
                    stream.Flush();
                    stream.Close();
                } 
               // The empty string and 0 are passed as fixed values for the last two arguments.
               SQLDBManager.Instance.SaveUsersSettings(serializedSettings, ThemeManager.Instance.MapControl.CurrentUser.Id,FileName,string.Empty, 0);
            }
            catch (Exception theEx)
            {
                ExceptionPolicy.HandleException(theEx, "ExceptionPolicy");
                // After the policy handles it, the exception is rethrown so btnOK_Click's catch
                // also sees it and closes the form.
                throw;
            }
        }
}
}
