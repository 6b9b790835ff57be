/*
 * Lets the user pick the default symbol for time-scale mapping through an embedded MapInfo
 * SymbolStyleControl. On construction it trims the embedded control's tabs and reads the default
 * symbol settings, from the database copy or from mapconfig.xml. It stores those settings on
 * ThemeManager's map control and builds a SimpleVectorPointStyle or FontPointStyle to show.
 * SaveTimeScaleSettings writes the chosen style back onto that same ThemeManager object as
 * strings, with the color as "R,G,B" text and the font name "MapInfo 3.0 Compatible" marking a
 * vector symbol. Exceptions in loading or saving go to the "ExceptionPolicy" handler instead of
 * propagating.
 */
using System;
using System.IO;
using System.Xml;
using System.Drawing;
using System.Windows.Forms;
using LANVARIO.Map.Manager;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using MapInfo.Styles;

namespace LANVARIO.Map.Controls
{
    public partial class TimeIntervalStyle : UserControl
    {
        #region Private Variables
        /// <summary>
        /// Style last shown or saved; for a CompositeStyle only its SymbolStyle part is kept here.
        /// </summary>
        private BasePointStyle _currentSymbolStyle;
        /// <summary>
        /// Settings read from mapconfig.xml under the map application path.
        /// </summary>
        private XmlDocument _defaultdoc;
        /// <summary>
        /// Settings document actually parsed: the database copy, or _defaultdoc when that is null
        /// or the preference below says Default.
        /// </summary>
        private XmlDocument _doc;
        /// <summary>
        /// When this equals TimeScaleApplyPrefrence.Default, the file settings win even if the
        /// database returned a document.
        /// </summary>
        private TimeScaleApplyPrefrence _timeScaleApplyPrefrence;
        #endregion

        #region Contructor
        public TimeIntervalStyle()
        {
            // Must run first, because HideTabs and LoadDefaltSetting both use symbolStyleControl,
            // which is created here.
            InitializeComponent();
            HideTabs();
            LoadDefaltSetting();
        }
        #endregion

        /// <summary>
        /// Finds child controls by name anywhere under symbolStyleControl and hides the
        /// translucency slider inside tabPage1's foreground color panel. It then removes tabPage2
        /// and tabPage3 from the first control named "tabControl". If no such control is found,
        /// nothing is changed, and each step is skipped when its named control is absent.
        /// </summary>
        private void HideTabs()
        {
            Control[] controlColl = this.symbolStyleControl.Controls.Find("tabControl", true);

            if (controlColl != null && controlColl.Length > 0)
            {
                Control[] tabPageSequence = this.symbolStyleControl.Controls.Find("tabPage1", true);
                if (tabPageSequence != null && tabPageSequence.Length > 0)
                {
                    Control[] controlColorPanel_ForeColor = tabPageSequence[0].Controls.Find("colorPanel_ForeColor", true);
                    if (controlColorPanel_ForeColor != null && controlColorPanel_ForeColor.Length > 0)
                    {
                        HideControls(controlColorPanel_ForeColor[0], "trackBarValuePickerTranslucency");
                    }
                }

                Control[] tabPageCompositeStyle = this.symbolStyleControl.Controls.Find("tabPage2", true);
                if (tabPageCompositeStyle != null && tabPageCompositeStyle.Length > 0)
                {
                    controlColl[0].Controls.Remove(tabPageCompositeStyle[0]);
                }

                Control[] tabPageBitmap = this.symbolStyleControl.Controls.Find("tabPage3", true);
                if (tabPageBitmap != null && tabPageBitmap.Length > 0)
                {
                    controlColl[0].Controls.Remove(tabPageBitmap[0]);
                }
            }
        }

        /// <summary>
        /// Hides every control named key under container, searching nested children too, not only
        /// the first match; an empty result leaves everything as it was.
        /// </summary>
        private void HideControls(Control container, String key)
        {
            Control[] controlTranslucency = container.Controls.Find(key, true);

            foreach (Control c in controlTranslucency)
            {
                if (c != null)
                {
                    c.Visible = false;
                }
            }
        }

        #region Methods
        /// <summary>
        /// Fills ThemeManager's default time-scale symbol settings from XML and then shows the
        /// matching style in symbolStyleControl. Any failure, such as a missing file, a missing
        /// element or a bad number, is caught below, and SymbolStyle is then left unset.
        /// </summary>
        private void LoadDefaltSetting()
        {
            XmlElement root = null;
            try
            {
                _defaultdoc = new XmlDocument();
                _defaultdoc.Load(Path.Combine(ThemeManager.Instance.MapControl.MapAppPath, "mapconfig.xml"));
                _doc = ThemeManager.Instance.MapControl.GetmapConfigSettingFromDB();
                if (_doc == null || _timeScaleApplyPrefrence == TimeScaleApplyPrefrence.Default)
                {
                    _doc = _defaultdoc;
                }
                if (_doc != null)
                {
                    root = _doc.DocumentElement;
                    // The returned node name is ignored; the call matters only for filling
                    // ThemeManager.
                    LoadDefaultTimeScaleMappingSymbolStyle(root);
                }

                FontPointStyle fontPointStyle = null;
                Color fontColor;
                fontColor = new Color();
                // Reads whatever DefaultTimeScaleMappingSymbolStyle holds, so if the XML values
                // were empty this uses values set earlier. The text must be "R,G,B", e.g.
                // "255,0,0", which gives opaque red; fewer than three parts throws and is caught
                // below.
                string[] split = ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontForeColor.Split(',');
                fontColor = Color.FromArgb(Convert.ToInt32(split[0]), Convert.ToInt32(split[1]), Convert.ToInt32(split[2]));

                // This font name marks a MapInfo vector symbol, not a real font;
                // SaveTimeScaleSettings writes the same marker.
                if (ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontName == "MapInfo 3.0 Compatible")
                {
                    SimpleVectorPointStyle simpleVectorPointStyle = new SimpleVectorPointStyle();
                    simpleVectorPointStyle.Code = Convert.ToInt16(ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontCode);
                    simpleVectorPointStyle.Color = fontColor;
                    simpleVectorPointStyle.PointSize = double.Parse(ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontSize);
                    _currentSymbolStyle = simpleVectorPointStyle;
                }
                else
                {
                    // The configured color serves as both fore and back color, and FontSize is
                    // used as the font size.
                    MapInfo.Styles.Font _symFont = new MapInfo.Styles.Font(ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontName, Convert.ToDouble(ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontSize), fontColor, fontColor, FontFaceStyle.Normal, FontWeight.ExtraLight, MapInfo.Styles.TextEffect.None, TextDecoration.None, TextCase.Default, false, false);
                    fontPointStyle = new FontPointStyle(Convert.ToInt16(ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontCode), _symFont, 0, fontColor, double.Parse(ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontSize));
                    _currentSymbolStyle = fontPointStyle;
                }
                this.symbolStyleControl.SymbolStyle = _currentSymbolStyle;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Reads the four values under the first DefaultTimeScaleMappingSymbolStyle element found
        /// anywhere in the document, then copies them to ThemeManager. It returns that element's
        /// name when any value is empty, and null otherwise. A missing child element makes the
        /// InnerText access throw, which the caller's catch absorbs.
        /// </summary>
        private string LoadDefaultTimeScaleMappingSymbolStyle(XmlElement root)
        {
            string node = null;
            XmlNode DefaultTimeScaleMappingSymbolStyleel = root.SelectSingleNode("//DefaultTimeScaleMappingSymbolStyle");
            string fontName = DefaultTimeScaleMappingSymbolStyleel.SelectSingleNode("FontName").InnerText;
            string fontCode = DefaultTimeScaleMappingSymbolStyleel.SelectSingleNode("FontCode").InnerText;
            string fontSize = DefaultTimeScaleMappingSymbolStyleel.SelectSingleNode("FontSize").InnerText;
            string fontForeColor = DefaultTimeScaleMappingSymbolStyleel.SelectSingleNode("FontForeColor").InnerText;

            if (fontName == null || fontCode == null || fontSize == null || fontForeColor == null)
            {
                node = "DefaultTimeScaleMappingSymbolStyle";
            }
            else
            {
                // Empty values leave both ThemeManager copies untouched.
                if (fontName.Length <= 0 || fontCode.Length <= 0 || fontSize.Length <= 0 || fontForeColor.Length <= 0)
                {
                    node = "DefaultTimeScaleMappingSymbolStyle";
                }
                else
                {
                    // The ThemeManager settings object is only created once, when it is still
                    // null, so later loads do not overwrite it.
                    if (ThemeManager.Instance.DefaultTimeScaleMappingSymbolStyleSettings == null)
                    {
                        ThemeManager.Instance.DefaultTimeScaleMappingSymbolStyleSettings = new DefaultTimeScaleMappingSymbolStyleSettings
                        {
                            FontName = fontName,
                            FontCode = fontCode,
                            FontSize = fontSize,
                            FontForeColor = fontForeColor
                        };
                    }

                    // This copy, unlike the one above, is replaced on every load, and it is the
                    // copy that LoadDefaltSetting and SaveTimeScaleSettings use.
                    ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle = new MapControl.DefaultTimeScaleMappingSymbolStyleInfo
                    {
                        FontName = fontName,
                        FontCode = fontCode,
                        FontSize = fontSize,
                        FontForeColor = fontForeColor
                    };
                }
            }
            return node;
        }

        /// <summary>
        /// Copies the style chosen in symbolStyleControl into ThemeManager's default time-scale
        /// symbol settings. Only font and vector point styles are written there; for a bitmap or
        /// composite style only _currentSymbolStyle changes.
        /// </summary>
        public void SaveTimeScaleSettings()
        {
            try
            {
                // Both are created up front, so the null checks below always pass and the type
                // checks alone decide which branch runs.
                FontPointStyle fontPointStyle = new FontPointStyle();
                SimpleVectorPointStyle simpleVectorPointStyle = new SimpleVectorPointStyle();
                MapInfo.Styles.Style styles = this.symbolStyleControl.SymbolStyle;

                if (styles is SimpleVectorPointStyle || styles is FontPointStyle || styles is BitmapPointStyle || styles is CompositeStyle)
                {
                    if (styles is SimpleVectorPointStyle)
                    {
                        _currentSymbolStyle = (SimpleVectorPointStyle)styles;
                        simpleVectorPointStyle = (SimpleVectorPointStyle)_currentSymbolStyle;
                    }
                    else if (styles is FontPointStyle)
                    {
                        _currentSymbolStyle = (FontPointStyle)styles;
                        fontPointStyle = (FontPointStyle)_currentSymbolStyle;
                    }
                    else if (styles is BitmapPointStyle)
                    {
                        _currentSymbolStyle = (BitmapPointStyle)styles;
                    }
                    else if (styles is CompositeStyle)
                    {
                        CompositeStyle compositeStyle = (CompositeStyle)styles;
                        // For a composite style, only its symbol part is kept.
                        _currentSymbolStyle = compositeStyle.SymbolStyle;
                    }
                }

                if (styles is FontPointStyle && fontPointStyle != null)
                {
                    ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontName = fontPointStyle.Font.Name;
                    ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontCode = fontPointStyle.Code.ToString();
                    ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontSize = fontPointStyle.PointSize.ToString();
                    // Stores only red, green and blue, with alpha dropped, in the "R,G,B" form
                    // that LoadDefaltSetting splits; e.g. R=0, G=128, B=255 gives "0,128,255".
                    ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontForeColor = fontPointStyle.Color.R.ToString() + "," + fontPointStyle.Color.G.ToString() + "," + fontPointStyle.Color.B.ToString();
                }
                if (styles is SimpleVectorPointStyle && simpleVectorPointStyle != null)
                {
                    // Writes the marker name, so the next load rebuilds a SimpleVectorPointStyle
                    // rather than a FontPointStyle.
                    ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontName = "MapInfo 3.0 Compatible";
                    ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontCode = simpleVectorPointStyle.Code.ToString();
                    ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontSize = simpleVectorPointStyle.PointSize.ToString();
                    ThemeManager.Instance.MapControl.DefaultTimeScaleMappingSymbolStyle.FontForeColor = simpleVectorPointStyle.Color.R.ToString() + "," + simpleVectorPointStyle.Color.G.ToString() + "," + simpleVectorPointStyle.Color.B.ToString();
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        #endregion
    }
}
