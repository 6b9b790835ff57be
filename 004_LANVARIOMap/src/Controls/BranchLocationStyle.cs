/*
 * Provides a settings panel where the user picks the point symbol for branch locations and the
 * color of the radius buffer drawn around them, using shared style objects on
 * ThemeManager.Instance.MapControl. On construction it loads a configuration document, either the
 * database copy or the mapconfig.xml file. It copies that document's buffer and bank style values
 * into ThemeManager and builds a FontPointStyle preview from them. Clicking the preview button
 * opens a symbol dialog, and clicking the color swatch opens a color panel. The color choice is
 * written to the shared buffer style at once, while the symbol choice is written only when the
 * owner calls SaveBranchLocationStyle.
 */
using MapInfo.Styles;
using MapInfo.Windows.Dialogs;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using LANVARIO.Map.Manager;
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;

namespace LANVARIO.Map.Controls
{
    public partial class BranchLocationStyle : UserControl
    {
        /// <summary>
        /// The style the user has chosen, which SaveBranchLocationStyle writes out; it keeps the
        /// full point size, while the preview button may hold a size-capped clone.
        /// </summary>
        MapInfo.Styles.BasePointStyle _currentSymbolStyle;
        /// <summary>
        /// Style built from the loaded configuration; it seeds _currentSymbolStyle when that is
        /// still null at click time.
        /// </summary>
        private MapInfo.Styles.BasePointStyle _defaultSymbolStyle;
		/// <summary>
		/// _defaultdoc always holds the mapconfig.xml file; _doc is the document actually read,
		/// which may be the database copy.
		/// </summary>
		private XmlDocument _defaultdoc;
		private XmlDocument _doc;
        /// <summary>
        /// Created on the first click and reused afterwards, so the removed tabs and the last
        /// selection persist between openings.
        /// </summary>
        SymbolStyleDlg _symbolStyleDlg;
        const double _symbolSampleStyleSizeLimit = 96;
        /// <summary>
        /// Largest point size shown on the 29x27 preview button; larger symbols are drawn at this
        /// size.
        /// </summary>
        const double _symbolButtonStyleSizeLimit = 24;
        private BranchLocationMapApplyPrefrence  branchlocationmapPrefrence;
        LANVARIOColorPanel _colorPanelDlg;
        public BranchLocationStyle(BranchLocationMapApplyPrefrence branchlocationmap)
        {
            InitializeComponent();
            // Must be stored before LoadDefaltSetting runs, because that method reads it to choose
            // between the database and file configuration.
            branchlocationmapPrefrence = branchlocationmap;
			
			LoadDefaltSetting();
		}
		
        private void styleSampleBitmapButtonSymbol_Click(object sender, EventArgs e)
        {
               // _currentSymbolStyle is still null here if LoadDefaltSetting hit an exception
               // before assigning it.
               if (_currentSymbolStyle == null)
                {
                    _currentSymbolStyle = _defaultSymbolStyle;
                    styleSampleBitmapButtonSymbol.SymbolStyle = _defaultSymbolStyle;
                }

                if (_symbolStyleDlg == null)
                {
                    _symbolStyleDlg = new SymbolStyleDlg();
                    _symbolStyleDlg.ShowIcon = false;
                }
                // Searches the dialog's control tree recursively for a control named "tabControl"
                // and removes the pages keyed tabPage2 and tabPage3; on later clicks those keys
                // are already gone and RemoveByKey leaves the collection unchanged.
                var selectedControls = _symbolStyleDlg.Controls.Find("tabControl", true);
                if (selectedControls.Count() > 0)
                {
                    foreach (var control in selectedControls)
                    {
                        if (control is MapInfo.Windows.Controls.TabControl)
                        {
                            var ctrl = control as MapInfo.Windows.Controls.TabControl;
                            var tab = (TabControl)ctrl;
                            tab.TabPages.RemoveByKey("tabPage2");
                            tab.TabPages.RemoveByKey("tabPage3");
                            break;
                        }

                    }
                }
               
               
                // On OK both the stored style and the preview take the dialog's style; a cancel
                // leaves both untouched.
                _symbolStyleDlg.SymbolStyle = _currentSymbolStyle;
                if (_symbolStyleDlg.ShowDialog() == DialogResult.OK)
                {
                    _currentSymbolStyle = _symbolStyleDlg.SymbolStyle;
                    styleSampleBitmapButtonSymbol.SymbolStyle = _symbolStyleDlg.SymbolStyle;
                    LimitSampleSymbolSize();
                }

        }
        /// <summary>
        /// Only the preview button changes: the style is cloned before PointSize is lowered, so
        /// _currentSymbolStyle keeps its real size. For example, a FontPointStyle of size 36 is
        /// shown at 24 but saved as 36, while one of size 18 is left as is. Only
        /// SimpleVectorPointStyle, FontPointStyle and BitmapPointStyle are capped; other point
        /// style types keep their size.
        /// </summary>
        private void LimitSampleSymbolSize()
        {
            try
            {
                if (styleSampleBitmapButtonSymbol.SymbolStyle.PointSize > _symbolButtonStyleSizeLimit)
                {
                    if (styleSampleBitmapButtonSymbol.SymbolStyle is MapInfo.Styles.SimpleVectorPointStyle)
                    {
                        MapInfo.Styles.SimpleVectorPointStyle tempStyle = (SimpleVectorPointStyle)((MapInfo.Styles.SimpleVectorPointStyle)styleSampleBitmapButtonSymbol.SymbolStyle).Clone();
                        tempStyle.PointSize = _symbolButtonStyleSizeLimit;
                        styleSampleBitmapButtonSymbol.SymbolStyle = tempStyle;
                    }
                    else if (styleSampleBitmapButtonSymbol.SymbolStyle is MapInfo.Styles.FontPointStyle)
                    {
                        MapInfo.Styles.FontPointStyle tempStyle = (MapInfo.Styles.FontPointStyle)((MapInfo.Styles.FontPointStyle)styleSampleBitmapButtonSymbol.SymbolStyle).Clone();
                        tempStyle.PointSize = _symbolButtonStyleSizeLimit;
                        styleSampleBitmapButtonSymbol.SymbolStyle = tempStyle;
                    }
                    else if (styleSampleBitmapButtonSymbol.SymbolStyle is MapInfo.Styles.BitmapPointStyle)
                    {
                        MapInfo.Styles.BitmapPointStyle tempStyle = (MapInfo.Styles.BitmapPointStyle)((MapInfo.Styles.BitmapPointStyle)styleSampleBitmapButtonSymbol.SymbolStyle).Clone();
                        tempStyle.PointSize = _symbolButtonStyleSizeLimit;
                        styleSampleBitmapButtonSymbol.SymbolStyle = tempStyle;
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        private void lblRadiusDisplayColor_Click(object sender, EventArgs e)
        {
            ShowBranchLocationStyleDialog();
        }
        /// <summary>
        /// Creates a new color panel on each call, preselected with the swatch's current color.
        /// </summary>
        private void ShowBranchLocationStyleDialog()
        {
            try
            {
                _colorPanelDlg = new LANVARIOColorPanel();
                SimpleInterior simpleInterior = null;
                _colorPanelDlg.colorListBox1.SelectedColor = lblRadiusDisplayColor.BackColor;
                if (_colorPanelDlg.ShowDialog() == DialogResult.OK)
                {
                    simpleInterior = new SimpleInterior();
                    simpleInterior.ForeColor = _colorPanelDlg.colorListBox1.SelectedColor;
                    _colorPanelDlg.FillStyle = simpleInterior;
                    lblRadiusDisplayColor.BackColor = _colorPanelDlg.colorListBox1.SelectedColor;
                    // The color is stored as "R,G,B" text, e.g. a color of 0,128,255 becomes
                    // "0,128,255", the same form LoadDefaltSetting splits back into three
                    // integers; alpha is not kept.
                    ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBufferStyle.LineColor = _colorPanelDlg.colorListBox1.SelectedColor.R + "," + _colorPanelDlg.colorListBox1.SelectedColor.G + "," + _colorPanelDlg.colorListBox1.SelectedColor.B;
                    _colorPanelDlg.Dispose();
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // Disposal runs whether the dialog was confirmed, cancelled or threw.
                if (_colorPanelDlg != null)
                {
                    _colorPanelDlg.Dispose();
                }
            }
        }
        /// <summary>
        /// Copies the chosen symbol into the shared bank style as strings: font name, character
        /// code, point size and "R,G,B" color. Expects _currentSymbolStyle to be a non-null
        /// FontPointStyle; any other style type makes the cast throw, and this method has no catch,
        /// so the exception reaches the caller.
        /// </summary>
        public void SaveBranchLocationStyle()
        {
            FontPointStyle fontStyle = new FontPointStyle();
            fontStyle = (FontPointStyle)_currentSymbolStyle;
            ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBankStyle.FontName = fontStyle.Font.Name;
            ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBankStyle.FontCode = fontStyle.Code.ToString();
            ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBankStyle.FontSize = fontStyle.PointSize.ToString();
            ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBankStyle.FontForeColor = fontStyle.Color.R + "," + fontStyle.Color.G + "," + fontStyle.Color.B;
        }

		private void LoadDefaltSetting()
		{
			XmlElement root = null;
			try
			{
				_defaultdoc = new XmlDocument();
                // The file in the map application folder is loaded first; a failure here aborts
                // the whole load through the catch below.
                _defaultdoc.Load(Path.Combine(ThemeManager.Instance.MapControl.MapAppPath, "mapconfig.xml"));
                _doc = ThemeManager.Instance.MapControl.GetmapConfigSettingFromDB();
                // The database copy is preferred when it exists; the Default preference replaces
                // it with the file.
                if (_doc == null)
                {
                    _doc = _defaultdoc;
                }
				
                if (branchlocationmapPrefrence == BranchLocationMapApplyPrefrence.Default)
                {
                    _doc = _defaultdoc;
                }
				
				if (_doc != null)
				{ 
					root = _doc.DocumentElement;
					LoadDefaultBranchLocationSetting(root);
				}
				FontPointStyle fontStyle = null;
                Color color;
				color = new Color();
				// Builds the preview from the MapControl's bank style strings, which
				// LoadDefaultBranchLocationSetting has just updated when the document held valid
				// values. For example, FontForeColor "255,0,0" gives red, and FontSize "12" sets
				// both the font and the symbol size to 12. Fewer than three color parts throw and
				// skip the rest of the method.
				string[] forcolors = ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBankStyle.FontForeColor.Split(new Char[] { ',' });
				color = Color.FromArgb(Convert.ToInt32(forcolors[0]), Convert.ToInt32(forcolors[1]), Convert.ToInt32(forcolors[2]));
				MapInfo.Styles.Font mapInfoFont = new MapInfo.Styles.Font(ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBankStyle.FontName, Convert.ToDouble(ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBankStyle.FontSize),
					color, color, MapInfo.Styles.FontFaceStyle.None, MapInfo.Styles.FontWeight.FONT_WEIGHT_EXTRALIGHT, MapInfo.Styles.TextEffect.None,
					MapInfo.Styles.TextDecoration.None, MapInfo.Styles.TextCase.None, false, false);
				fontStyle = new MapInfo.Styles.FontPointStyle(Convert.ToInt16(ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBankStyle.FontCode), mapInfoFont, 0, color, double.Parse(ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBankStyle.FontSize));
				_defaultSymbolStyle = fontStyle;
				styleSampleBitmapButtonSymbol.SymbolStyle = _defaultSymbolStyle;
				// The preview is capped before _currentSymbolStyle is set, so the current style
				// keeps the uncapped default size.
				LimitSampleSymbolSize();
				_currentSymbolStyle = _defaultSymbolStyle;

				string[] forcolor = ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBufferStyle.LineColor.Split(new Char[] { ',' });
				// The swatch changes only for exactly three parts; otherwise it keeps the blue set
				// in the designer.
				if (forcolor != null && forcolor.Length == 3)
				{
					lblRadiusDisplayColor.BackColor = Color.FromArgb(System.Convert.ToInt32(forcolor[0].Trim()), System.Convert.ToInt32(forcolor[1].Trim()), System.Convert.ToInt32(forcolor[2].Trim()));
				}
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
			}
		}
		
		/// <summary>
		/// Reads the first DefaultBranchLocationMappingBufferStyle and
		/// DefaultBranchLocationMappingBankStyle elements found anywhere in the document. A missing
		/// element or child makes SelectSingleNode return null, and the resulting exception goes to
		/// the policy with nothing written.
		/// </summary>
		private  void LoadDefaultBranchLocationSetting(XmlElement root)
		{
			try
			{
				XmlNode xmlRoot = null;
				xmlRoot = root.SelectSingleNode(@"//DefaultBranchLocationMappingBufferStyle");
				string strLineWidth = xmlRoot.SelectSingleNode("LineWidth").InnerText;
				string strLineColor = xmlRoot.SelectSingleNode("LineColor").InnerText;
				string strLineStyle = xmlRoot.SelectSingleNode("LineStyle").InnerText;
				string strFillColor = xmlRoot.SelectSingleNode("FillColor").InnerText;
				string strFillStyle = xmlRoot.SelectSingleNode("FillStyle").InnerText;
				string strTransparency = xmlRoot.SelectSingleNode("Transparency").InnerText;
				if (strLineWidth != null && strLineColor != null && strLineStyle != null && strFillStyle != null && strTransparency != null)
				{
					xmlRoot = root.SelectSingleNode(@"//DefaultBranchLocationMappingBankStyle");
					string strFontName = xmlRoot.SelectSingleNode("FontName").InnerText;
					string strFontCode = xmlRoot.SelectSingleNode("FontCode").InnerText;
					string strFontSize = xmlRoot.SelectSingleNode("FontSize").InnerText;
					string strFontForeColor = xmlRoot.SelectSingleNode("FontForeColor").InnerText;
					// All four font values must be non-empty before anything is stored, so a
					// document with blank font settings changes neither target.
					if (strFontName != null && strFontCode != null && strFontSize != null && strFontForeColor != null && strFontName.Length != 0 && strFontCode.Length != 0 && strFontSize.Length != 0 && strFontForeColor.Length != 0)
					{
						// The ThemeManager settings object is filled only when it does not exist
						// yet, so the first loaded values persist for later instances, while the
						// MapControl styles below are overwritten on every load.
						if (ThemeManager.Instance.DefaultBranchLocationMapSettings == null)
						{
							ThemeManager.Instance.DefaultBranchLocationMapSettings = new DefaultBranchLocationMapSetting();
							// A numeric string that does not parse throws here, after the new
							// settings object is already assigned, leaving it partly filled.
							ThemeManager.Instance.DefaultBranchLocationMapSettings.LineWidth = Convert.ToDouble(strLineWidth);
							ThemeManager.Instance.DefaultBranchLocationMapSettings.LineColor = strLineColor;
							ThemeManager.Instance.DefaultBranchLocationMapSettings.LineStyle = Convert.ToInt32(strLineStyle);
							ThemeManager.Instance.DefaultBranchLocationMapSettings.FillColor = strFillColor;
							ThemeManager.Instance.DefaultBranchLocationMapSettings.FillStyle = Convert.ToInt32(strFillStyle);
							ThemeManager.Instance.DefaultBranchLocationMapSettings.Transparency = Convert.ToDouble(strTransparency);
							ThemeManager.Instance.DefaultBranchLocationMapSettings.FontName = strFontName;
							ThemeManager.Instance.DefaultBranchLocationMapSettings.FontCode = strFontCode;
							ThemeManager.Instance.DefaultBranchLocationMapSettings.FontSize = strFontSize;
							ThemeManager.Instance.DefaultBranchLocationMapSettings.FontForeColor = strFontForeColor;
						}
						if (ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBufferStyle != null)
						{
							ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBufferStyle.LineWidth = Convert.ToDouble(strLineWidth);
							ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBufferStyle.LineColor = strLineColor;
							ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBufferStyle.LineStyle = Convert.ToInt32(strLineStyle);
							ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBufferStyle.FillColor = strFillColor;
							ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBufferStyle.FillStyle = Convert.ToInt32(strFillStyle);
							ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBufferStyle.Transparency = Convert.ToDouble(strTransparency);
							// The bank style is written inside the buffer-style null check, so it
							// is updated only when the buffer style exists.
							ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBankStyle.FontName = strFontName;
							ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBankStyle.FontCode = strFontCode;
							ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBankStyle.FontSize = strFontSize;
							ThemeManager.Instance.MapControl.DefaultBranchLocationMappingBankStyle.FontForeColor = strFontForeColor;
						}
					}
				}
			}
			catch (Exception ex)
			{
				ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
			}
		}
    }
}
