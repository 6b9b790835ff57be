/*
 * Restores the saved theme state of a map into the manager's working fields and default-settings
 * objects. It covers ranged thematic overlays, dot density, the demographic layer chosen for each,
 * area styles, fonts and inflection data. Input comes either from XML strings stored in the
 * database under a saved map ID and a MapsThemeKeys key, or from a LegacyTheme object. Each
 * Restore…Settings or Restore…Styles method first rebuilds its working field and then calls the
 * matching RestoreDefault… method, which copies those values into the Default…ChangeSettings
 * objects, so the working data must be in place before that copy runs. The file also provides two
 * ways to get a MapInfo table by alias, either emptying and reusing it or closing and recreating
 * it.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using Microsoft.VisualBasic;
using System.Windows.Forms;
using System.Data;
using System.Xml.Serialization;
using System.IO;
using MapInfo.Engine;
using MapInfo.Data;
using MapInfo.Geometry;
using MapInfo.Mapping.Thematics;
using MapInfo.Styles;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using Leadtools;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;

namespace LANVARIO.Map.Manager
{
    public partial class ThemeManager : IDisposable
    {
        public void RestoreDefaultPieChartStyles()
        {
            // Every method in this file begins by logging its declaring type and its own method
            // name.
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            if (DefaultPieChartChangeSettings != null)
            {
                // The copy only happens when DefaultColor has at least one slot per pie fill
                // style; otherwise the defaults are left unchanged. Each style is cast to
                // SimpleInterior, so a fill of any other interior type throws.
                if (DefaultPieChartChangeSettings.DefaultColor != null && DefaultPieChartChangeSettings.DefaultColor.Length >= ThemePieFillStyle.Count)
                {
                    int index = 0;
                    foreach (BaseInterior style in ThemePieFillStyle)
                    {
                        DefaultPieChartChangeSettings.DefaultColor[index] = ((SimpleInterior)style).ForeColor;
                        index++;
                    }
                }
            }
        }
        #region Restore Thematic Overlay Settings
        #region Settings
        /// <summary>
        /// Returns true only when a stored settings document was found and parsed. Any other
        /// outcome clears _ThematicOverlaySettings, and the default settings sync below then nulls
        /// DefaultOverlayThemeChangeSettings.
        /// </summary>
        public bool RestoreThematicOverlaySettings(int savedMapID)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            bool result = false;
            // The field is cleared first so a missing record, or a parse that throws, never leaves
            // the previous map's settings in place.
            _ThematicOverlaySettings = null;
            string savedData = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.ThematicOverlaySettings, "");
            if (!string.IsNullOrEmpty(savedData))
            {
                // Every literal "&#x1" sequence is removed from the stored text before it is
                // converted to UTF-8 bytes and handed to the XmlSerializer.
                savedData = savedData.Replace("&#x1", "");
                using (MemoryStream ms = new MemoryStream(MapState.StringToUTF8ByteArray(savedData)))
                {
                    XmlSerializer mySerializer = new XmlSerializer(typeof(RangeThemeChangeSettings));
                    _ThematicOverlaySettings = (RangeThemeChangeSettings)mySerializer.Deserialize(ms);
                    ms.Flush();
                    ms.Close();
                }
            }
            if (_ThematicOverlaySettings != null)
            {
                // The flag is forced on because RestoreDefaultOverlayThemeSettings copies nothing
                // unless CreateRangedTheme is true.
                _ThematicOverlaySettings.CreateRangedTheme = true;
                this.ApplyThematicOverlay = true;
                result = true;
            }
            else
            {
                result = false;
            }
            // This must run after _ThematicOverlaySettings is assigned, because it reads that
            // field to decide between copying and clearing.
            RestoreDefaultOverlayThemeSettings();
            return result;
        }

        /// <summary>
        /// Returns true for any non-null theme, even one without ranged settings. In that case
        /// _ThematicOverlaySettings stays null, ApplyThematicOverlay is still turned on, and the
        /// defaults end up cleared.
        /// </summary>
        public bool RestoreThematicOverlaySettings(LegacyTheme theme)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            bool result = false;
            _ThematicOverlaySettings = null;
            if (theme != null)
            {
                if (theme.ThemeSettings != null && theme.ThemeSettings.RangedSettings != null)
                {
                    LegacyThemeSettingRanged rangedSettings = theme.ThemeSettings.RangedSettings;
                    _ThematicOverlaySettings = new RangeThemeChangeSettings();
                    _ThematicOverlaySettings.DistributionMethod = rangedSettings.GetDistributionMethod().ToString();
                    // Custom min and max are left as empty strings because the legacy ranged
                    // settings supply no values for them.
                    _ThematicOverlaySettings.CustomMinValue = "";
                    _ThematicOverlaySettings.CustomMaxValue = "";
                    _ThematicOverlaySettings.NumRanges = rangedSettings.TotalRanges;
                    _ThematicOverlaySettings.AllowEmptyRanges = rangedSettings.AllowEmptyRange;
                    // Rounding is on exactly when RoundBy is non-zero. For example, RoundBy 10
                    // gives Rounding true with RoundBy 10m, and RoundBy 0 gives Rounding false
                    // with RoundBy 0m.
                    _ThematicOverlaySettings.Rounding = (rangedSettings.RoundBy == 0d) ? false : true;
                    _ThematicOverlaySettings.RoundBy = (decimal)rangedSettings.RoundBy;
                    _ThematicOverlaySettings.SpreadBy = rangedSettings.GetSpreadByPart().ToString();
                    _ThematicOverlaySettings.CreateRangedTheme = true;
                }
                this.ApplyThematicOverlay = true;
                result = true;
            }
            RestoreDefaultOverlayThemeSettings();
            return result;
        }

        /// <summary>
        /// Copies the working overlay settings into DefaultOverlayThemeChangeSettings. When no
        /// working settings exist, or CreateRangedTheme is false, it sets that object to null
        /// instead. If the default object is already null, nothing is copied.
        /// </summary>
        public void RestoreDefaultOverlayThemeSettings()
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            if (_ThematicOverlaySettings == null || !_ThematicOverlaySettings.CreateRangedTheme)
            {
                DefaultOverlayThemeChangeSettings = null;
                return;
            }
            if (DefaultOverlayThemeChangeSettings != null)
            {
                // The stored method text is turned back into a value by ParseDistributionMethod,
                // and then into the default's own form by DistributionMethodSelection.
                DefaultOverlayThemeChangeSettings.DistributionMethod = DistributionMethodSelection(ParseDistributionMethod(this._ThematicOverlaySettings.DistributionMethod));
                DefaultOverlayThemeChangeSettings.CustomMinValue = _ThematicOverlaySettings.CustomMinValue;
                DefaultOverlayThemeChangeSettings.CustomMaxValue = _ThematicOverlaySettings.CustomMaxValue;
                DefaultOverlayThemeChangeSettings.NumRanges = (int)_ThematicOverlaySettings.NumRanges;
                DefaultOverlayThemeChangeSettings.AllowEmptyRanges = _ThematicOverlaySettings.AllowEmptyRanges;
                DefaultOverlayThemeChangeSettings.Rounding = _ThematicOverlaySettings.Rounding;
                // RoundBy goes through ToString and Decimal.Parse, so the default always receives
                // a decimal. Both steps use the current culture, so the text they exchange
                // matches.
                DefaultOverlayThemeChangeSettings.RoundBy = Decimal.Parse(_ThematicOverlaySettings.RoundBy.ToString());
                DefaultOverlayThemeChangeSettings.SpreadBy = _ThematicOverlaySettings.SpreadBy;
            }
        }

        /// <summary>
        /// An empty or missing record means false. Otherwise Boolean.Parse accepts only "True" or
        /// "False" in any letter case, and throws a FormatException for any other text.
        /// </summary>
        public bool IsRestoredThematicOverlayCustomDisplay(int savedMapID)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            string savedData = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.ThematicOverlayIsCustomDisplay, "");
            return string.IsNullOrEmpty(savedData) ? false : Boolean.Parse(savedData);
        }
        #endregion

        #region Selected layer

        public void RestoreThematicOverlaySelectedLayer(int savedMapID)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            // The layer is reset before the read, so a failed or empty lookup leaves it null
            // rather than holding the previous map's layer.
            ThematicOverlaySelectedLayer = null;

            DemogVars result = null;

            string savedData = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.ThematicOverlaySelectedLayer, "");

            if (!string.IsNullOrEmpty(savedData))
            {
                savedData = savedData.Replace("&#x1", "");
                using (MemoryStream ms = new MemoryStream(MapState.StringToUTF8ByteArray(savedData)))
                {
                    XmlSerializer mySerializer = new XmlSerializer(typeof(DemogVars));
                    result = (DemogVars)mySerializer.Deserialize(ms);
                    ms.Flush();
                    ms.Close();
                }
            }
            ThematicOverlaySelectedLayer = result;
        }

        /// <summary>
        /// Builds the overlay's DemogVars from the first MapVars entry only; any further entries
        /// are ignored. A null theme, or one with no variables, leaves the layer null.
        /// </summary>
        public void RestoreThematicOverlaySelectedLayer(LegacyTheme theme)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            ThematicOverlaySelectedLayer = null;

            DemogVars result = null;
            if (theme != null && theme.MapVars != null && theme.MapVars.Count > 0)
            {
                result = new DemogVars();
                result.VarName = theme.MapVars[0].VarName;
                result.AggregateExpr = theme.MapVars[0].VarValue;
                result.Tables = theme.MapVars[0].VarSource;
                // A source equal to "lardata" in any letter case is marked as coming from the
                // current file ("1"); every other source is marked "0".
                result.IsFromCurrentFile = (string.Compare(theme.MapVars[0].VarSource, "lardata", true) == 0) ? "1" : "0";
                // VarType 0 maps to the "COUNT" field, and every other type maps to "AMOUNT".
                result.FieldName = (theme.MapVars[0].VarType == 0) ? "COUNT" : "AMOUNT";
                // ParentID is taken from the first row of the variable lookup. When the lookup
                // returns no rows, ParentID keeps the default it was constructed with.
                DataTable dtDemoVars = SQLDBManager.Instance.GetDemogVarInfo(result.VarName, result.Tables);
                if (dtDemoVars != null && dtDemoVars.Rows.Count > 0)
                {
                    result.ParentID = dtDemoVars.Rows[0]["ParentID"].ToString();
                }
                // The rows are cleared and the reference dropped once ParentID has been read,
                // because only that single value is needed.
                if (dtDemoVars != null) dtDemoVars.Clear();
                dtDemoVars = null;
            }
            ThematicOverlaySelectedLayer = result;
        }
        #endregion
        #region Styles

        /// <summary>
        /// Bin styles are read from the keys "Area0", "Area1" and so on, until the first index that
        /// has no stored style. A gap therefore ends the list: if index 2 is missing, index 3 is
        /// never read. The "AllOthers" style and the inflection info are read after the loop.
        /// </summary>
        public void RestoreThematicOverlayStyles(int savedMapID)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            if (ThematicOverlayBinStyles != null)
            {
                ThematicOverlayBinStyles.Clear();
            }
            else
            {
                ThematicOverlayBinStyles = new List<AreaStyle>();
            }
            int index = 0;
            AreaStyle style;
            while (true)
            {
                style = RestoreAreaStyle(savedMapID, MapsThemeKeys.ThematicOverlayStyle, index.ToString());
                if (style == null)
                {
                    break;
                }
                ThematicOverlayBinStyles.Add(style);
                index++;
            }
            ThematicOverlayOthersBinStyle = RestoreAreaStyle(savedMapID, MapsThemeKeys.ThematicOverlayStyle, "AllOthers");
            ThematicOverlayInflectionInfo = RestoreInflectionInfo(savedMapID, MapsThemeKeys.ThematicOverlayInflection);
            // The default style arrays are filled only after the bin and others styles are loaded,
            // because the copy reads both.
            RestoreDefaultOverlayThemeStyles();
        }
        /// <summary>
        /// If the theme is not a RangeTransparent theme with ranged settings, the bin list stays
        /// empty. In that case neither the others style nor the defaults are touched, and the
        /// others style keeps its previous value.
        /// </summary>
        public void RestoreThematicOverlayStyles(LegacyTheme theme)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            if (ThematicOverlayBinStyles != null)
            {
                ThematicOverlayBinStyles.Clear();
            }
            else
            {
                ThematicOverlayBinStyles = new List<AreaStyle>();
            }
            if (theme != null && theme.ThemeSettings != null && theme.ThemeType == LegacyThemeType.RangeTransparent && theme.ThemeSettings.RangedSettings != null)
            {
                LegacyThemeSettingRanged rangedSettings = theme.ThemeSettings.RangedSettings;
                // For a color spread with more than one range, only the end colors are known. The
                // list is padded with TotalRanges references to one blank style, and then the
                // first and last entries are replaced. For TotalRanges 4 this gives [low, blank,
                // blank, high], where both middle entries are the same object.
                if (rangedSettings.GetSpreadByPart() == SpreadByPart.Color && rangedSettings.TotalRanges > 1)
                {
                    AreaStyle style = new AreaStyle();
                    for (int index = 0; index < rangedSettings.TotalRanges; index++)
                    {
                        ThematicOverlayBinStyles.Add(style);
                    }
                    style = rangedSettings.GetLowColorStyle();
                    ThematicOverlayBinStyles[0] = style;
                    style = rangedSettings.GetHighColorStyle();
                    ThematicOverlayBinStyles[ThematicOverlayBinStyles.Count - 1] = style;
                }
                else if (theme.ThemeSettings.ThemeItemStyles != null && theme.ThemeSettings.ThemeItemStyles.Count > 0)
                {
                    foreach (LegacyStyleRegion styleInfo in theme.ThemeSettings.ThemeItemStyles)
                    {
                        ThematicOverlayBinStyles.Add(styleInfo.GetAreaStyle());
                    }
                }
                // The others style is replaced only when the legacy settings override it;
                // otherwise it keeps whatever it held before this call.
                if (rangedSettings.OtherStyleOverride)
                {
                    ThematicOverlayOthersBinStyle = rangedSettings.OtherStyleSettings.GetAreaStyle();
                }
                RestoreDefaultOverlayThemeStyles();
            }
        }

        /// <summary>
        /// Copies the bin interiors into DefaultOverlayThemeChangeSettings, using a target array
        /// chosen by the number of bins. Fewer than 5 bins fill both DefaultColor and
        /// DefaultOverlayInterior; 5 or more fill DefaultSixteenOverlayInterior. Each array is
        /// written only when it has at least one slot per bin. ThematicOverlayBinStyles must be
        /// non-null, which both style-restore paths guarantee before calling here.
        /// </summary>
        public void RestoreDefaultOverlayThemeStyles()
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            if (DefaultOverlayThemeChangeSettings != null)
            {
                if (ThematicOverlayBinStyles.Count < 5)
                {
                    if (DefaultOverlayThemeChangeSettings.DefaultColor != null && DefaultOverlayThemeChangeSettings.DefaultColor.Length >= ThematicOverlayBinStyles.Count)
                    {

                        int index = 0;
                        foreach (MapInfo.Styles.AreaStyle style in ThematicOverlayBinStyles)
                        {
                            // The hard cast throws when a bin interior is not a SimpleInterior,
                            // while the "as" casts below store null in that case.
                            DefaultOverlayThemeChangeSettings.DefaultColor[index] = ((SimpleInterior)style.Interior).ForeColor;
                            index++;
                        }
                    }
                    if (DefaultOverlayThemeChangeSettings.DefaultOverlayInterior != null && DefaultOverlayThemeChangeSettings.DefaultOverlayInterior.Length >= ThematicOverlayBinStyles.Count)
                    {
                        int index = 0;
                        foreach (MapInfo.Styles.AreaStyle style in ThematicOverlayBinStyles)
                        {
                            DefaultOverlayThemeChangeSettings.DefaultOverlayInterior[index] = style.Interior as SimpleInterior;
                            index++;
                        }
                    }
                }
                else
                {
                    if (DefaultOverlayThemeChangeSettings.DefaultSixteenOverlayInterior != null && DefaultOverlayThemeChangeSettings.DefaultSixteenOverlayInterior.Length >= ThematicOverlayBinStyles.Count)
                    {
                        int index = 0;
                        foreach (MapInfo.Styles.AreaStyle style in ThematicOverlayBinStyles)
                        {
                            DefaultOverlayThemeChangeSettings.DefaultSixteenOverlayInterior[index] = style.Interior as SimpleInterior;
                            index++;
                        }
                    }
                }
                // The others style supplies OtherColor and OtherFillStyle. Because of the hard
                // cast, its interior must also be a SimpleInterior.
                if (ThematicOverlayOthersBinStyle != null)
                {
                    DefaultOverlayThemeChangeSettings.OtherColor = ((SimpleInterior)ThematicOverlayOthersBinStyle.Interior).ForeColor;
                    DefaultOverlayThemeChangeSettings.OtherFillStyle = ((SimpleInterior)ThematicOverlayOthersBinStyle.Interior).Pattern;

                    if (ThematicOverlayBinStyles.Count >= 5)
                    {
                        if (DefaultOverlayThemeChangeSettings.DefaultSixteenOverlayInterior != null && DefaultOverlayThemeChangeSettings.DefaultSixteenOverlayInterior.Length >= ThematicOverlayBinStyles.Count)
                        {
                            // With 5 or more bins, the others interior goes into the slot just
                            // after the last bin; for example, 10 bins put it at index 10. With 16
                            // or more bins it goes into the last bin's own slot instead; for
                            // example, 16 bins put it at index 15, overwriting the interior
                            // written there by the loop above.
                            if (ThematicOverlayBinStyles.Count > 15)
                            {
                                DefaultOverlayThemeChangeSettings.DefaultSixteenOverlayInterior[ThematicOverlayBinStyles.Count - 1] = ThematicOverlayOthersBinStyle.Interior as SimpleInterior;
                            }
                            else
                            {
                                DefaultOverlayThemeChangeSettings.DefaultSixteenOverlayInterior[ThematicOverlayBinStyles.Count] = ThematicOverlayOthersBinStyle.Interior as SimpleInterior;
                            }
                        }
                    }
                }
            }
        }

        #endregion
        #endregion

        #region Restore Dot Density Settings
        #region Settings

        /// <summary>
        /// Returns true only when a stored dot-density document was parsed. The default sync then
        /// either copies the values or clears the defaults.
        /// </summary>
        public bool RestoreDotDensitySettings(int savedMapID)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            bool result = false;
            _DotDensitySettings = null;
            string savedData = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.DotDensitySettings, "");
            if (!string.IsNullOrEmpty(savedData))
            {
                savedData = savedData.Replace("&#x1", "");
                using (MemoryStream ms = new MemoryStream(MapState.StringToUTF8ByteArray(savedData)))
                {
                    XmlSerializer mySerializer = new XmlSerializer(typeof(DotDensitySettings));
                    _DotDensitySettings = (DotDensitySettings)mySerializer.Deserialize(ms);
                    ms.Flush();
                    ms.Close();
                }
            }
            // Unlike the overlay path, no extra flag has to be set here for the defaults to be
            // copied.
            if (_DotDensitySettings != null)
            {
                this.ApplyDotDensity = true;
                result = true;
            }
            RestoreDefaultDotDensitySettings();
            return result;
        }

        /// <summary>
        /// Returns true and turns on ApplyDotDensity for any non-null theme, even one without
        /// dot-density settings; in that case the working settings stay null and the defaults are
        /// cleared.
        /// </summary>
        public bool RestoreDotDensitySettings(LegacyTheme theme)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            bool result = false;
            _DotDensitySettings = null;
            if (theme != null)
            {
                if (theme.ThemeSettings != null && theme.ThemeSettings.DotDensitySettings != null)
                {
                    LegacyThemeSettingDotDensity dotDensitySettings = theme.ThemeSettings.DotDensitySettings;
                    _DotDensitySettings = new DotDensitySettings();
                    _DotDensitySettings.DotSize = dotDensitySettings.DotSize;
                    _DotDensitySettings.ValuePerDot = dotDensitySettings.ValuePerDot;
                    _DotDensitySettings.MaxDots = dotDensitySettings.MaxDots;
                    // The legacy color is converted from its Win32 form into an opaque ARGB value
                    // before it is stored.
                    _DotDensitySettings.DotColor = Extensions.ConvertWin32ToARGBOpaque(dotDensitySettings.DotColor);
                }
                this.ApplyDotDensity = true;
                result = true;
            }
            RestoreDefaultDotDensitySettings();
            return result;
        }

        /// <summary>
        /// Copies the working dot-density settings into DefaultDotDensityChangeSetting, or nulls
        /// that object when no working settings exist. If the default object itself is null,
        /// nothing is copied.
        /// </summary>
        public void RestoreDefaultDotDensitySettings()
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            if (_DotDensitySettings == null)
            {
                DefaultDotDensityChangeSetting = null;
                return;
            }
            if (DefaultDotDensityChangeSetting != null)
            {
                DefaultDotDensityChangeSetting.DotSize = _DotDensitySettings.DotSize;
                // ValuePerDot takes the saved MaxDots when it is above 1. Otherwise it takes the
                // map control's default MaxDots when that is above 1, and otherwise 50. For
                // example, saved 200 gives 200; saved 1 with a control default of 300 gives 300;
                // and both at 1 or less gives 50.
                if (_DotDensitySettings.MaxDots > 1)
                {
                    DefaultDotDensityChangeSetting.ValuePerDot = (double)_DotDensitySettings.MaxDots;
                }
                else
                {
                    DefaultDotDensityChangeSetting.ValuePerDot = 50.0;
                    if (MapControl.DefaultDotDensitySettings != null && MapControl.DefaultDotDensitySettings.MaxDots > 1)
                    {
                        DefaultDotDensityChangeSetting.ValuePerDot = MapControl.DefaultDotDensitySettings.MaxDots;
                    }
                }
                DefaultDotDensityChangeSetting.DotColor = _DotDensitySettings.DotColor;
            }
        }
        /// <summary>
        /// Missing data means false; otherwise Boolean.Parse throws on any text other than "True"
        /// or "False".
        /// </summary>
        public bool IsRestoredDotDensityCustomDisplay(int savedMapID)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            string savedData = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.DotDensityIsCustomDisplay, "");
            return string.IsNullOrEmpty(savedData) ? false : Boolean.Parse(savedData);
        }
        #endregion
        #region Selected layer
        public void RestoreDotDensitySelectedLayer(int savedMapID)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            // The layer is cleared first so that a missing record leaves no stale layer behind.
            DotDensitySelectedLayer = null;

            DemogVars result = null;

            string savedData = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.DotDensitySelectedLayer, "");

            if (!string.IsNullOrEmpty(savedData))
            {
                savedData = savedData.Replace("&#x1", "");
                using (MemoryStream ms = new MemoryStream(MapState.StringToUTF8ByteArray(savedData)))
                {
                    XmlSerializer mySerializer = new XmlSerializer(typeof(DemogVars));
                    result = (DemogVars)mySerializer.Deserialize(ms);
                    ms.Flush();
                    ms.Close();
                }
            }
            DotDensitySelectedLayer = result;
        }

        /// <summary>
        /// Mirrors the overlay layer mapping: only MapVars[0] is used, with the same "lardata",
        /// COUNT/AMOUNT and ParentID rules.
        /// </summary>
        public void RestoreDotDensitySelectedLayer(LegacyTheme theme)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            DotDensitySelectedLayer = null;

            DemogVars result = null;
            if (theme != null && theme.MapVars != null && theme.MapVars.Count > 0)
            {
                result = new DemogVars();
                result.VarName = theme.MapVars[0].VarName;
                result.AggregateExpr = theme.MapVars[0].VarValue;
                result.Tables = theme.MapVars[0].VarSource;
                result.IsFromCurrentFile = (string.Compare(theme.MapVars[0].VarSource, "lardata", true) == 0) ? "1" : "0";
                result.FieldName = (theme.MapVars[0].VarType == 0) ? "COUNT" : "AMOUNT";
                DataTable dtDemoVars = SQLDBManager.Instance.GetDemogVarInfo(result.VarName, result.Tables);
                if (dtDemoVars != null && dtDemoVars.Rows.Count > 0)
                {
                    result.ParentID = dtDemoVars.Rows[0]["ParentID"].ToString();
                }
                if (dtDemoVars != null) dtDemoVars.Clear();
                dtDemoVars = null;
            }
            DotDensitySelectedLayer = result;
        }
        #endregion
        #region Styles

        /// <summary>
        /// Each of the three fonts becomes null when its key has no stored data, so restoring a map
        /// without saved fonts clears them.
        /// </summary>
        public void RestoreDotDensityStyles(int savedMapID)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            TitleStyle = RestoreDotDensityStyle(savedMapID, MapsThemeKeys.DotDensityTitleStyle);
            SubTitleStyle = RestoreDotDensityStyle(savedMapID, MapsThemeKeys.DotDensitySubTitleStyle);
            RowTextStyle = RestoreDotDensityStyle(savedMapID, MapsThemeKeys.DotDensityRowTextStyle);
        }
        /// <summary>
        /// Returns null when nothing is stored. Otherwise it returns the deserialized font, with
        /// its colors replaced by the separately serialized ForeColor and BackColor values.
        /// </summary>
        MapInfo.Styles.Font RestoreDotDensityStyle(int savedMapID, MapsThemeKeys themeKey)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());

            MapInfo.Styles.Font result = null;
            FontSerializable fontStyle = null;
            string savedData = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, themeKey, "");
            if (!string.IsNullOrEmpty(savedData))
            {
                savedData = savedData.Replace("&#x1", "");
                using (MemoryStream ms = new MemoryStream(MapState.StringToUTF8ByteArray(savedData)))
                {
                    XmlSerializer mySerializer = new XmlSerializer(typeof(FontSerializable));
                    fontStyle = (FontSerializable)mySerializer.Deserialize(ms);
                    ms.Close();
                }
            }
            if (fontStyle != null)
            {
                // The font object is returned as deserialized after these assignments, so its
                // colors are changed in place rather than on a copy.
                result = fontStyle.FontStyle;
                result.ForeColor = fontStyle.ForeColor;
                result.BackColor = fontStyle.BackColor;
            }
            return result;
        }
        #endregion
        #endregion

        #region Common Settings (DotDensity and ThematicOverlay)

        /// <summary>
        /// Does nothing while the modify dialog does not exist. Missing data leaves BaseDotValues
        /// unchanged, and text that is not a decimal in the current culture makes decimal.Parse
        /// throw.
        /// </summary>
        public void RestoreDotDensityBaseDotValue(int savedMapID)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            if (modifyDotDensityThemeDlg != null)
            {
                string savedData = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.DotDensityBaseDotValue, "");
                if (!string.IsNullOrEmpty(savedData))
                {
                    modifyDotDensityThemeDlg.BaseDotValues = decimal.Parse(savedData);
                }
            }
        }
        #endregion
        #region Common Styles (DotDensity and ThematicOverlay)

        /// <summary>
        /// Returns null when the key holds no data; otherwise it returns the deserialized
        /// inflection object unchanged.
        /// </summary>
        public LANVARIO.Map.Controls.InflectionSerializable RestoreInflectionInfo(int savedMapID, MapsThemeKeys themeKey)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
            InflectionSerializable result = null;

            string savedData = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, themeKey, "");
            if (!string.IsNullOrEmpty(savedData))
            {
                savedData = savedData.Replace("&#x1", "");
                using (MemoryStream ms = new MemoryStream(MapState.StringToUTF8ByteArray(savedData)))
                {
                    XmlSerializer mySerializer = new XmlSerializer(typeof(InflectionSerializable));
                    result = (InflectionSerializable)mySerializer.Deserialize(ms);
                    ms.Close();
                }
            }
            return result;
        }
        /// <summary>
        /// The stored key is "Area" followed by the name, so the name "3" reads "Area3" and
        /// "AllOthers" reads "AreaAllOthers". Returns null when nothing is stored, which is what
        /// ends the loop in the overlay style restore.
        /// </summary>
        public AreaStyle RestoreAreaStyle(int savedMapID, MapsThemeKeys themeKey, string name)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());

            AreaStyle result = null;
            AreaStyleSerializable areaStyle = null;
            // The "Area" prefix is added here; callers pass only the index or "AllOthers".
            string savedData = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, themeKey, "Area" + name);
            if (!string.IsNullOrEmpty(savedData))
            {
                savedData = savedData.Replace("&#x1", "");
                using (MemoryStream ms = new MemoryStream(MapState.StringToUTF8ByteArray(savedData)))
                {
                    XmlSerializer mySerializer = new XmlSerializer(typeof(AreaStyleSerializable));
                    areaStyle = (AreaStyleSerializable)mySerializer.Deserialize(ms);
                    ms.Close();
                }
            }
            if (areaStyle != null)
            {
                result = StyleInfo.GetAreaStyle(areaStyle);
            }
            return result;
        }

        /// <summary>
        /// Unlike RestoreAreaStyle, the name is passed through without a prefix. Returns null when
        /// nothing is stored.
        /// </summary>
        public SimpleInterior RestoreSimpleInterior(int savedMapID, MapsThemeKeys themeKey, string name)
        {
            Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());

            SimpleInterior result = null;
            SimpleInteriorSerializable simpleInterior = null;
            string savedData = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, themeKey, name);
            if (!string.IsNullOrEmpty(savedData))
            {
                savedData = savedData.Replace("&#x1", "");
                using (MemoryStream ms = new MemoryStream(MapState.StringToUTF8ByteArray(savedData)))
                {
                    XmlSerializer mySerializer = new XmlSerializer(typeof(SimpleInteriorSerializable));
                    simpleInterior = (SimpleInteriorSerializable)mySerializer.Deserialize(ms);
                    ms.Close();
                }
            }
            if (simpleInterior != null)
            {
                result = new SimpleInterior(simpleInterior.Pattern, simpleInterior.ForeColor, simpleInterior.BackColor, false);
            }
            return result;
        }

        #endregion

        /// <summary>
        /// closeTable reports whether this call created the table. It stays false when an existing
        /// table was emptied and reused.
        /// </summary>
        public Table CreateMemoryTable(string tableAlias, string[] columns, out bool closeTable)
        {
            Table result = Session.Current.Catalog.GetTable(tableAlias);
            bool createTable = false;
            try
            {
                Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
                #region Create Table
                // An existing table is emptied and reused, except for "LANVARIOTempPieLayer",
                // which is always closed and recreated. Reuse keeps the current table's columns,
                // whatever columns are passed in.
                if (result != null && (!tableAlias.Equals("LANVARIOTempPieLayer")))
                {
                    try
                    {
                        ((IFeatureCollection)result).Clear();
                    }
                    catch (Exception exp)
                    {
                        // A failed Clear is handed to the exception policy, and the existing table
                        // is still returned with whatever rows it has left.
                        ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
                    }
                }
                else
                {
                    if (result != null)
                    {
                        result.Close();
                    }
                    // The flag is set before the table is built, so closeTable is true even when
                    // creation throws and the outer handler swallows the exception.
                    createTable = true;
                    // The alias is passed as both of the first two arguments, together with the
                    // requested columns.
                    TableInfoMemTable tableInfo = CreateInfoNativeTable(tableAlias, tableAlias, columns);
                    result = Session.Current.Catalog.CreateTable(tableInfo);
                }
                #endregion
            }
            catch (Exception exp)
            {
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }
            closeTable = createTable;
            return result;
        }

        /// <summary>
        /// Unlike the overload with columns before the out parameter, this one never reuses an
        /// existing table. Any table with the same alias is closed, and a native table is created
        /// in its place.
        /// </summary>
        public Table CreateMemoryTable(string tableAlias, out bool closeTable, string[] columns)
        {
            Table result = Session.Current.Catalog.GetTable(tableAlias);

            bool createTable = false;
            try
            {
                Logger.Write(this.GetType() + "." + System.Reflection.MethodBase.GetCurrentMethod());
                if (result != null)
                {
                    result.Close();
                }
                // closeTable is true whenever execution reaches this point, including when
                // building or creating the native table then throws.
                createTable = true;
                TableInfoNative tableInfo = CreateInfoNativeTable(tableAlias, columns, tableAlias);
                result = Session.Current.Catalog.CreateTable(tableInfo);
            }
            catch (Exception exp)
            {
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }
            closeTable = createTable;
            return result;
        }
    }
}
