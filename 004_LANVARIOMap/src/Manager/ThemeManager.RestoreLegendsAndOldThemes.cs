/*
 * Restores a map's thematic settings into ThemeManager's fields: legend frames, legend items,
 * custom ranges, range bin styles, pie chart settings, pie columns and pie fill styles. Each kind
 * has two sources. One is a saved-map record fetched through SQLDBManager by map ID and
 * MapsThemeKeys entry, then deserialised from XML text. The other is a LegacyTheme object whose
 * settings are mapped field by field. Public Restore methods store what the Get helpers build.
 * RestoreDefaultRangeThemeStyles and RestoreDefaultPieChartSettings then copy the restored styles
 * and sizes into the Default*ChangeSettings objects. Indexed entries are read from key "0" upward
 * until a lookup comes back empty.
 */
#pragma warning disable 612,618

namespace LANVARIO.Map.Manager
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Drawing;
    using System.IO;
    using System.Reflection;
    using System.Xml.Serialization;

    using MapInfo.Mapping.Legends;
    using MapInfo.Data;
    using MapInfo.Geometry;
    using MapInfo.Styles;
    using MapInfo.Engine;
    using MapInfo.Mapping;
    using MapInfo.Mapping.Thematics;

    using LANVARIO.Map.Controls;
    using LANVARIO.Map.Entities;

    using Microsoft.Practices.EnterpriseLibrary.Logging;
    using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;

    public partial class ThemeManager : IDisposable
    {
        #region Old Themes

        /// <summary>
        /// Builds live frame settings from the serialised record for this map and key, or returns
        /// null when no record exists. Each text style is taken from the record, and then its fore
        /// and back colors are set from the record's separate color fields, so those fields decide
        /// the colors in the result.
        /// </summary>
        private LegendsFrameThemeSettings GetLegendsFrameThemeSettings(int savedMapID, MapsThemeKeys themeKey)
        {
            LegendsFrameThemeSettings themeFrameSettings = null;

            LegendsFrameThemeSettingsSerializable themeFrameSettingsSerializable = GetLegendsFrameThemeSettingsSerializable(savedMapID, themeKey);
            if (themeFrameSettingsSerializable != null)
            {
                themeFrameSettings = new LegendsFrameThemeSettings();

                themeFrameSettings.Title = themeFrameSettingsSerializable.Title;
                themeFrameSettings.TitleStyle = themeFrameSettingsSerializable.TitleStyle;
                themeFrameSettings.TitleStyle.ForeColor = themeFrameSettingsSerializable.TitleStyleForeColor;
                themeFrameSettings.TitleStyle.BackColor = themeFrameSettingsSerializable.TitleStyleBackColor;
                themeFrameSettings.SubTitle = themeFrameSettingsSerializable.SubTitle;
                themeFrameSettings.SubTitleStyle = themeFrameSettingsSerializable.SubTitleStyle;
                themeFrameSettings.SubTitleStyle.ForeColor = themeFrameSettingsSerializable.SubTitleStyleForeColor;
                themeFrameSettings.SubTitleStyle.BackColor = themeFrameSettingsSerializable.SubTitleStyleBackColor;
                themeFrameSettings.RowTextStyle = themeFrameSettingsSerializable.RowTextStyle;
                themeFrameSettings.RowTextStyle.ForeColor = themeFrameSettingsSerializable.RowTextStyleForeColor;
                themeFrameSettings.RowTextStyle.BackColor = themeFrameSettingsSerializable.RowTextStyleBackColor;
                themeFrameSettings.Assending = themeFrameSettingsSerializable.Assending;
                themeFrameSettings.RangeLabel = themeFrameSettingsSerializable.RangeLabel;
                themeFrameSettings.ShowRangeLabel = themeFrameSettingsSerializable.ShowRangeLabel;
                themeFrameSettings.ShowLegendLabelString = themeFrameSettingsSerializable.ShowLegendLabelString;
                themeFrameSettings.ShowRangeCount = themeFrameSettingsSerializable.ShowRangeCount;
                themeFrameSettings.ShowEmptyRanges = themeFrameSettingsSerializable.ShowEmptyRanges;
                themeFrameSettings.Border = themeFrameSettingsSerializable.Border;

                // A border style is only created when both width and pattern are positive. For
                // example, width 0 with pattern 2 leaves BorderStyle unassigned here, whatever
                // BorderStyleColor holds.
                if (themeFrameSettingsSerializable.BorderStyleWidth > 0 && themeFrameSettingsSerializable.BorderStylePattern > 0)
                {
                    themeFrameSettings.BorderStyle = new SimpleLineStyle(new LineWidth(themeFrameSettingsSerializable.BorderStyleWidth, LineWidthUnit.Pixel), themeFrameSettingsSerializable.BorderStylePattern, themeFrameSettingsSerializable.BorderStyleColor);
                }
            }

            return themeFrameSettings;
        }

        /// <summary>
        /// Fetches the stored XML for the map ID and key, passing an empty third argument, and
        /// deserialises it. Null or empty text gives null. No exception is caught here, so
        /// malformed XML surfaces to the caller.
        /// </summary>
        private LegendsFrameThemeSettingsSerializable GetLegendsFrameThemeSettingsSerializable(int savedMapID, MapsThemeKeys themeKey)
        {
            LegendsFrameThemeSettingsSerializable themeFrameSettingsSerializable = null;

            String fromDB = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, themeKey, "");
            if (!string.IsNullOrEmpty(fromDB))
            {
                // The text "&#x1" is stripped before deserialising, so the XmlSerializer never
                // sees it. The same step is repeated in every loader below.
                fromDB = fromDB.Replace("&#x1", "");
                // The text is turned into bytes by MapState.StringToUTF8ByteArray and read through
                // a MemoryStream, because XmlSerializer.Deserialize takes a stream.
                using (MemoryStream stream = new MemoryStream(MapState.StringToUTF8ByteArray(fromDB)))
                {
                    XmlSerializer serializer = new XmlSerializer(typeof(LegendsFrameThemeSettingsSerializable));
                    themeFrameSettingsSerializable = (LegendsFrameThemeSettingsSerializable)serializer.Deserialize(stream);
                    stream.Flush();
                    stream.Close();
                }
            }

            return themeFrameSettingsSerializable;
        }

        /// <summary>
        /// Replaces RangeThemeFrame with settings mapped from the legacy theme. When the theme has
        /// no legend settings, the field becomes null and the template flag is not set. The
        /// Overlay, Pie and DotDensity variants below follow the same pattern with their own
        /// fields.
        /// </summary>
        public void RestoreRangeLegendsFrameThemeSettings(LegacyTheme theme, bool useAsTemplate)
        {
            // Every public method in this file starts by logging its declaring type and method
            // name through the logging block.
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            this.RangeThemeFrame = GetLegendsFrameThemeSettings(theme);
            if (this.RangeThemeFrame != null)
            {
                this.RangeThemeFrame.UseAsTemplate = useAsTemplate;
            }
        }

        public void RestoreOverlayLegendsFrameThemeSettings(LegacyTheme theme, bool useAsTemplate)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            this.OverlayThemeFrame = GetLegendsFrameThemeSettings(theme);
            if (this.OverlayThemeFrame != null)
            {
                this.OverlayThemeFrame.UseAsTemplate = useAsTemplate;
            }
        }

        public void RestorePieLegendsFrameThemeSettings(LegacyTheme theme, bool useAsTemplate)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            this.PieThemeFrame = GetLegendsFrameThemeSettings(theme);
            if (this.PieThemeFrame != null)
            {
                this.PieThemeFrame.UseAsTemplate = useAsTemplate;
            }
        }

        public void RestoreDotDensityLegendsFrameThemeSettings(LegacyTheme theme, bool useAsTemplate)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            this.DotDensityFrameThemeSettings = GetLegendsFrameThemeSettings(theme);
            if (this.DotDensityFrameThemeSettings != null)
            {
                this.DotDensityFrameThemeSettings.UseAsTemplate = useAsTemplate;
            }
        }

        /// <summary>
        /// Maps a legacy theme's legend settings onto a new frame, or returns null when the theme
        /// or its LegendSettings is null. Each of the three text styles is copied as the Font of
        /// the legacy text style, and only when its on-flag is set and its settings object exists.
        /// Otherwise that style keeps whatever the new LegendsFrameThemeSettings starts with.
        /// </summary>
        public LegendsFrameThemeSettings GetLegendsFrameThemeSettings(LegacyTheme theme)
        {
            LegendsFrameThemeSettings themeFrameSettings = null;
            if (theme != null && theme.LegendSettings != null)
            {
                themeFrameSettings = new LegendsFrameThemeSettings();
                themeFrameSettings.Title = theme.LegendSettings.Title;
                if (theme.LegendSettings.TitleStyle && theme.LegendSettings.TitleStyleSettings != null)
                {
                    themeFrameSettings.TitleStyle = theme.LegendSettings.TitleStyleSettings.GetTextStyle().Font;
                }

                themeFrameSettings.SubTitle = theme.LegendSettings.SubTitle;
                if (theme.LegendSettings.SubTitleStyle && theme.LegendSettings.SubTitleStyleSettings != null)
                {
                    themeFrameSettings.SubTitleStyle = theme.LegendSettings.SubTitleStyleSettings.GetTextStyle().Font;
                }

                if (theme.LegendSettings.BodyTextStyle && theme.LegendSettings.BodyStyleSettings != null)
                {
                    themeFrameSettings.RowTextStyle = theme.LegendSettings.BodyStyleSettings.GetTextStyle().Font;
                }

                // These values do not come from the theme. Sort order is fixed to not ascending,
                // the label string is shown, and label editing is off.
                themeFrameSettings.Assending = false;

                // The legacy "other" text and its show flag become the range label and its
                // visibility.
                themeFrameSettings.RangeLabel = theme.LegendSettings.OtherText;
                themeFrameSettings.ShowRangeLabel = theme.LegendSettings.ShowAllOther;

                themeFrameSettings.ShowLegendLabelString = true;
                themeFrameSettings.LabelEdit = false;
                themeFrameSettings.ShowRangeCount = theme.LegendSettings.ShowRangeCount;
                themeFrameSettings.ShowEmptyRanges = theme.LegendSettings.ShowEmptyRanges;

                // The border is switched off, yet a border style is still assigned below: a
                // 1-pixel black line with pattern 2.
                themeFrameSettings.ShowDisplayBorder = false;
                themeFrameSettings.Border = LegendFrameBorder.NoBorder;

                themeFrameSettings.BorderStyle = new SimpleLineStyle(new LineWidth(1.0, LineWidthUnit.Pixel), 2, System.Drawing.Color.Black);
            }

            return themeFrameSettings;
        }

        /// <summary>
        /// The field is set to the theme's own Items list, not a new list. Changes made through
        /// either reference appear in both, and a theme without legend settings leaves the field
        /// null.
        /// </summary>
        public void RestoreRangeThemeLegendItemSettings(LegacyTheme theme)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            _RangeThemeLegendItems = GetLegendItemSettings(theme);
        }

        public void RestorePieLegendItemSettings(LegacyTheme theme)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            _PieLegendItems = GetLegendItemSettings(theme);
        }

        public void RestoreDotDensityLegendItemSettings(LegacyTheme theme)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            _DotDensityLegendItems = GetLegendItemSettings(theme);
        }

        public void RestoreThematicOverlayLegendItemSettings(LegacyTheme theme)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            _ThematicOverlayLegendItems = GetLegendItemSettings(theme);
        }

        /// <summary>
        /// Returns null when the theme or its LegendSettings is null. Otherwise it returns the
        /// legacy Items list itself.
        /// </summary>
        public List<LegacyThemeLegendItem> GetLegendItemSettings(LegacyTheme theme)
        {
            if (theme != null && theme.LegendSettings != null)
            {
                return theme.LegendSettings.Items;
            }

            return null;
        }

        /// <summary>
        /// Loads the item list stored under the range-theme legend item key. A map with no such
        /// record sets the field to null.
        /// </summary>
        public void RestoreRangeThemeLegendItemSettings(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            _RangeThemeLegendItems = GetLegendItemSettings(savedMapID, MapsThemeKeys.RangeThemeLegendItemSettings);
        }

        public void RestoreThematicOverlayLegendItemSettings(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            _ThematicOverlayLegendItems = GetLegendItemSettings(savedMapID, MapsThemeKeys.ThematicOverlayLegendItemSettings);
        }

        public void RestorePieLegendItemSettings(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            _PieLegendItems = GetLegendItemSettings(savedMapID, MapsThemeKeys.PieLegendItemSettings);
        }

        /// <summary>
        /// Deserialises the stored XML as a list of legacy legend items and returns null when
        /// nothing is stored. The same strip, encode and deserialise steps as the frame loader
        /// apply.
        /// </summary>
        public List<LegacyThemeLegendItem> GetLegendItemSettings(int savedMapID, MapsThemeKeys themeKey)
        {
            List<LegacyThemeLegendItem> legendItems = null;

            String fromDB = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, themeKey, "");
            if (!string.IsNullOrEmpty(fromDB))
            {
                fromDB = fromDB.Replace("&#x1", "");
                using (MemoryStream stream = new MemoryStream(MapState.StringToUTF8ByteArray(fromDB)))
                {
                    XmlSerializer serializer = new XmlSerializer(typeof(List<LegacyThemeLegendItem>));
                    legendItems = (List<LegacyThemeLegendItem>)serializer.Deserialize(stream);
                    stream.Flush();
                    stream.Close();
                }
            }

            return legendItems;
        }

        #region range custom range

        /// <summary>
        /// Replaces the range theme's custom ranges with the list stored for this map. When no
        /// record exists, the field becomes null.
        /// </summary>
        public void RestoreRangeThemeCustomRangeSettings(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            _RangeThemeCustomItems = GetCustomRangeSettings(savedMapID, MapsThemeKeys.RangeThemeCustomRanges);
        }

        public void RestoreThematicOverlayCustomRangeSettings(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            _ThematicOverlayCustomItems = GetCustomRangeSettings(savedMapID, MapsThemeKeys.ThematicOverlayCustomRanges);
        }

        /// <summary>
        /// Same loader shape as the legend items, but it yields List&lt;LegacyCustomRange&gt;. Null
        /// is returned for a missing or empty record.
        /// </summary>
        public List<LegacyCustomRange> GetCustomRangeSettings(int savedMapID, MapsThemeKeys themeKey)
        {
            List<LegacyCustomRange> customRangeItems = null;

            String fromDB = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, themeKey, "");
            if (!string.IsNullOrEmpty(fromDB))
            {
                fromDB = fromDB.Replace("&#x1", "");
                using (MemoryStream stream = new MemoryStream(MapState.StringToUTF8ByteArray(fromDB)))
                {
                    XmlSerializer serializer = new XmlSerializer(typeof(List<LegacyCustomRange>));
                    customRangeItems = (List<LegacyCustomRange>)serializer.Deserialize(stream);
                    stream.Flush();
                    stream.Close();
                }
            }

            return customRangeItems;
        }

        /// <summary>
        /// Takes the custom ranges from the legacy theme's ranged settings. The field becomes null
        /// when any link in that chain is missing.
        /// </summary>
        public void RestoreRangeThemeCustomRangeSettings(LegacyTheme theme)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            _RangeThemeCustomItems = GetCustomRangeSettings(theme);
        }

        public void RestoreThematicOverlayCustomRangeSettings(LegacyTheme theme)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            _ThematicOverlayCustomItems = GetCustomRangeSettings(theme);
        }

        /// <summary>
        /// All three levels are checked so that a theme with no ranged settings gives null instead
        /// of throwing.
        /// </summary>
        public List<LegacyCustomRange> GetCustomRangeSettings(LegacyTheme theme)
        {
            if (theme != null && theme.ThemeSettings != null && theme.ThemeSettings.RangedSettings != null)
            {
                return theme.ThemeSettings.RangedSettings.CustomRangeItems;
            }

            return null;
        }
        #endregion

        #region style

        /// <summary>
        /// Rebuilds the range bin styles from entries keyed "0", "1", and so on. It stops at the
        /// first index where RestoreAreaStyle returns null, so stored entries 0, 1 and 3 restore
        /// only two bins. It then loads the "AllOthers" style and the inflection info, and finally
        /// pushes the colors into the defaults.
        /// </summary>
        public void RestoreRangeThemeStyles(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            // The existing list is cleared rather than replaced, so any other holder of the same
            // list instance sees the new contents.
            if (this.RangeThemeBinStyles != null)
            {
                this.RangeThemeBinStyles.Clear();
            }
            else
            {
                this.RangeThemeBinStyles = new List<AreaStyle>();
            }

            int i = 0;
            while (true)
            {
                AreaStyle areaStyle = RestoreAreaStyle(savedMapID, MapsThemeKeys.RangeThemeStyle, i.ToString());
                if (areaStyle == null)
                {
                    break;
                }

                this.RangeThemeBinStyles.Add(areaStyle);
                ++i;
            }

            this.RangeThemeOthersBinStyle = RestoreAreaStyle(savedMapID, MapsThemeKeys.RangeThemeStyle, "AllOthers");

            this.RangeThemeInflectionInfo = this.RestoreInflectionInfo(savedMapID, MapsThemeKeys.RangeThemeInflection);
            RestoreDefaultRangeThemeStyles();
        }

        /// <summary>
        /// Rebuilds the range bin styles from a legacy theme, but only for RangeSolid themes with
        /// ranged settings. For any other case the list is left empty, and the others-style and
        /// defaults are not touched.
        /// </summary>
        public void RestoreRangeThemeStyles(LegacyTheme theme)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            if (this.RangeThemeBinStyles != null)
            {
                this.RangeThemeBinStyles.Clear();
            }
            else
            {
                this.RangeThemeBinStyles = new List<AreaStyle>();
            }

            if (theme != null && theme.ThemeSettings != null)
            {
                if (theme.ThemeType == LegacyThemeType.RangeSolid)
                {
                    if (theme.ThemeSettings.RangedSettings != null)
                    {
                        LegacyThemeSettingRanged themeSettingRanged = theme.ThemeSettings.RangedSettings;
                        // A high-ramp spread with more than one range is turned into TotalRanges
                        // slots. The first slot is replaced by the low color and the last by the
                        // high color, and every middle slot holds the same blank AreaStyle
                        // instance. TotalRanges 4 gives [low, blank, blank, high]. With a single
                        // range, the else branch is used.
                        if (themeSettingRanged.GetSpreadByPart() == SpreadByPart.HighRamp && themeSettingRanged.TotalRanges > 1)
                        {
                            AreaStyle areaStyle = new AreaStyle();
                            for (int i = 0; i < themeSettingRanged.TotalRanges; i++)
                            {
                                this.RangeThemeBinStyles.Add(areaStyle);
                            }

                            areaStyle = themeSettingRanged.GetLowColorStyle();
                            this.RangeThemeBinStyles[0] = areaStyle;

                            areaStyle = themeSettingRanged.GetHighColorStyle();
                            this.RangeThemeBinStyles[this.RangeThemeBinStyles.Count - 1] = areaStyle;
                        }
                        else
                        {
                            // Without a high ramp, one area style is added per legacy item style
                            // in order. An empty or null item list leaves zero bins.
                            if (theme.ThemeSettings.ThemeItemStyles != null && theme.ThemeSettings.ThemeItemStyles.Count > 0)
                            {
                                foreach (LegacyStyleRegion themeItemStyle in theme.ThemeSettings.ThemeItemStyles)
                                {
                                    this.RangeThemeBinStyles.Add(themeItemStyle.GetAreaStyle());
                                }
                            }
                        }

                        // The others style is only replaced when the legacy theme overrides it.
                        // Otherwise RangeThemeOthersBinStyle keeps its previous value.
                        if (themeSettingRanged.OtherStyleOverride)
                        {
                            this.RangeThemeOthersBinStyle = themeSettingRanged.OtherStyleSettings.GetAreaStyle();
                        }

                        RestoreDefaultRangeThemeStyles();
                    }
                }
            }
        }

        /// <summary>
        /// Copies the current bin colors into the default-change settings, writing the arrays in
        /// place from index 0. Nothing happens when DefaultRangeThemeChangeSettings is null. A
        /// color array shorter than the bin count is left untouched. Example: 3 bins and a
        /// DefaultColor array of length 5 overwrite entries 0 to 2 and keep entries 3 and 4.
        /// </summary>
        public void RestoreDefaultRangeThemeStyles()
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            if (DefaultRangeThemeChangeSettings != null)
            {
                // With few bins the default colors are the color ramps, with more bins the default green colors are used.
                if (this.RangeThemeBinStyles.Count < 5)
                {
                    if (DefaultRangeThemeChangeSettings.DefaultColor != null && DefaultRangeThemeChangeSettings.DefaultColor.Length >= this.RangeThemeBinStyles.Count)
                    {
                        int j = 0;
                        foreach (AreaStyle areaStyle in this.RangeThemeBinStyles)
                        {
                            // Each color is the ForeColor of the bin's interior taken as a
                            // SimpleInterior, in bin order.
                            DefaultRangeThemeChangeSettings.DefaultColor[j] = (areaStyle.Interior as SimpleInterior).ForeColor;
                            ++j;
                        }
                    }
                }
                else
                {
                    if (DefaultRangeThemeChangeSettings.DefaultGreenColor != null && DefaultRangeThemeChangeSettings.DefaultGreenColor.Length >= this.RangeThemeBinStyles.Count)
                    {
                        int j = 0;
                        foreach (AreaStyle areaStyle in this.RangeThemeBinStyles)
                        {
                            DefaultRangeThemeChangeSettings.DefaultGreenColor[j] = (areaStyle.Interior as SimpleInterior).ForeColor;
                            ++j;
                        }
                    }
                }

                // The others color is only updated when an others style was restored.
                if (this.RangeThemeOthersBinStyle != null)
                {
                    DefaultRangeThemeChangeSettings.OtherColor = (this.RangeThemeOthersBinStyle.Interior as SimpleInterior).ForeColor;
                }
            }
        }

        #endregion

        #region pie

        /// <summary>
        /// Loads pie chart settings for the map and returns true only when a stored record was
        /// deserialised. _PieChartSettings is reset first, so a missing record leaves it null.
        /// RestoreDefaultPieChartSettings is still called, and it then clears
        /// DefaultPieChartChangeSettings.
        /// </summary>
        public bool RestorePieChartSettings(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            bool hasSettings = false;
            this._PieChartSettings = null;

            String fromDB = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.PieChartSettings, "");
            if (!string.IsNullOrEmpty(fromDB))
            {
                fromDB = fromDB.Replace("&#x1", "");
                using (MemoryStream stream = new MemoryStream(MapState.StringToUTF8ByteArray(fromDB)))
                {
                    XmlSerializer serializer = new XmlSerializer(typeof(PieChartSettings));
                    this._PieChartSettings = (PieChartSettings)serializer.Deserialize(stream);
                    stream.Flush();
                    stream.Close();
                }
            }

            if (this._PieChartSettings != null)
            {
                // As with the legend frame, a border line style is built only when both the stored
                // width and pattern are positive.
                if (this._PieChartSettings.BorderStyleWidth > 0 && this._PieChartSettings.BorderStylePattern > 0)
                {
                    this._PieChartSettings.BorderStyle = new SimpleLineStyle(new LineWidth(this._PieChartSettings.BorderStyleWidth, LineWidthUnit.Pixel), this._PieChartSettings.BorderStylePattern, this._PieChartSettings.BorderStyleColor);
                }

                // Let's assume if there is a theme then it started from chart
                ApplyPieTheme = true;
                hasSettings = true;
            }

            RestoreDefaultPieChartSettings();

            return hasSettings;
        }

        /// <summary>
        /// Builds pie chart settings from the legacy pie settings. For any non-null theme it sets
        /// ApplyPieTheme and returns true, even when PieSettings is absent and _PieChartSettings
        /// therefore stays null. Start angle 180, clockwise, horizontal orientation, sizing by data
        /// value and no border are fixed values, not read from the theme.
        /// </summary>
        public bool RestorePieChartSettings(LegacyTheme theme)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            bool hasSettings = false;
            this._PieChartSettings = null;

            if (theme != null)
            {
                if (theme.ThemeSettings != null && theme.ThemeSettings.PieSettings != null)
                {
                    LegacyThemeSettingPie themeSettingPie = theme.ThemeSettings.PieSettings;
                    this._PieChartSettings = new PieChartSettings();
                    this._PieChartSettings.Graduated = themeSettingPie.PieGraduated;
                    this._PieChartSettings.Half = themeSettingPie.HalfPie;
                    // The legacy pie size is taken as a size in pixels.
                    this._PieChartSettings.PaperSize = new PaperSize(themeSettingPie.PieSize, PaperUnit.Pixel);
                    this._PieChartSettings.DataValueAtSize = themeSettingPie.ValuePerPieSize;
                    this._PieChartSettings.GraduateSizeBy = GraduateSizeBy.ByDataValue;

                    this._PieChartSettings.StartAngle = 180;
                    this._PieChartSettings.Clockwise = true;
                    this._PieChartSettings.Orientation = Orientation.Horizontal;

                    this._PieChartSettings.BorderStyle = null;
                }

                // Let's assume if there is a theme then it started from chart
                ApplyPieTheme = true;
                hasSettings = true;
            }

            RestoreDefaultPieChartSettings();

            return hasSettings;
        }
        /// <summary>
        /// Mirrors the restored pie settings into DefaultPieChartChangeSettings. If no settings
        /// were restored, the defaults object is set to null. If the defaults object is already
        /// null, it is not created, so only an existing one receives Graduated, Half and a diameter
        /// equal to the paper size width.
        /// </summary>
        public void RestoreDefaultPieChartSettings()
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            if (this._PieChartSettings == null)
            {
                DefaultPieChartChangeSettings = null;
                return;
            }

            if (DefaultPieChartChangeSettings != null)
            {
                DefaultPieChartChangeSettings.Graduated = this._PieChartSettings.Graduated;
                DefaultPieChartChangeSettings.Half = this._PieChartSettings.Half;
                DefaultPieChartChangeSettings.Diameter = this._PieChartSettings.PaperSize.Width;
            }
        }

        /// <summary>
        /// True only when the stored text is present and parses as a boolean true, such as "True"
        /// or "true". Text that bool.Parse does not accept, such as "1", throws a FormatException
        /// to the caller.
        /// </summary>
        public bool IsRestoredPieChartCustomDisplay(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            String fromDB = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.PieThemeIsCustomDisplay, "");
            return (!string.IsNullOrEmpty(fromDB)) && (bool.Parse(fromDB));
        }

        /// <summary>
        /// Rebuilds the pie column map from the reader's Name and Value rows, deserialising each
        /// non-empty Value as DemogVars stored under its Name. Any exception, including a duplicate
        /// Name rejected by Dictionary.Add, goes to the "ExceptionPolicy" handler. Rows read before
        /// the failure stay in the map, and the remaining rows are skipped.
        /// </summary>
        public void RestorePieColumnInformation(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            IDataReader reader = null;
            try
            {
                if (this.PieColumnsInformation != null)
                {
                    this.PieColumnsInformation.Clear();
                }
                else
                {
                    this.PieColumnsInformation = new Dictionary<string, DemogVars>();
                }

                // This overload returns an IDataReader over all rows for the key, not a single
                // string. The finally block closes and disposes it.
                reader = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.PieColumnInformation);
                string key = string.Empty;
                string fromDB = string.Empty;
                DemogVars demogVars = null;
                while (reader.Read())
                {
                    key = Convert.ToString(reader["Name"]);
                    fromDB = Convert.ToString(reader["Value"]);
                    if (!string.IsNullOrEmpty(fromDB))
                    {
                        fromDB = fromDB.Replace("&#x1", "");
                        demogVars = null;
                        using (MemoryStream stream = new MemoryStream(MapState.StringToUTF8ByteArray(fromDB)))
                        {
                            XmlSerializer serializer = new XmlSerializer(typeof(DemogVars));
                            demogVars = (DemogVars)serializer.Deserialize(stream);
                            stream.Flush();
                            stream.Close();
                        }

                        if (demogVars != null)
                        {
                            this.PieColumnsInformation.Add(key, demogVars);

                            // The first deserialised column also becomes
                            // rangeThemeDemogvarFromPie, but only while that field is still null
                            // and rangeThemeShadingOnMap is false. Later rows never replace it.
                            if (rangeThemeDemogvarFromPie == null && !rangeThemeShadingOnMap)
                            {
                                rangeThemeDemogvarFromPie = demogVars;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                if (reader != null)
                {
                    reader.Close();
                    reader.Dispose();
                }
            }
        }

        /// <summary>
        /// Builds one DemogVars per legacy map variable, keyed by VarName, after clearing or
        /// creating the dictionary. There is no catch here, so a duplicate VarName makes
        /// Dictionary.Add throw to the caller. Unlike the saved-map overload, this one does not set
        /// rangeThemeDemogvarFromPie.
        /// </summary>
        public void RestorePieColumnInformation(LegacyTheme theme)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            if (this.PieColumnsInformation != null)
            {
                this.PieColumnsInformation.Clear();
            }
            else
            {
                this.PieColumnsInformation = new Dictionary<string, DemogVars>();
            }

            if (theme != null)
            {
                if (theme.MapVars != null && theme.MapVars.Count > 0)
                {
                    DemogVars demogVar = null;

                    foreach (LegacyMapVar mapVar in theme.MapVars)
                    {
                        demogVar = new DemogVars();
                        demogVar.VarName = mapVar.VarName;
                        demogVar.AggregateExpr = mapVar.VarValue;
                        demogVar.Tables = mapVar.VarSource;

                        // The source name is compared case-insensitively, so "LarData" gives "1"
                        // and any other source gives "0". A VarType whose integer value is 0 maps
                        // to "COUNT", and every other value maps to "AMOUNT".
                        demogVar.IsFromCurrentFile = (String.Compare(mapVar.VarSource, "lardata", true) == 0) ? "1" : "0";
                        demogVar.FieldName = ((int)mapVar.VarType == 0) ? "COUNT" : "AMOUNT";

                        // ParentID is taken from the first row of the lookup when any row exists.
                        // The table's rows are then cleared.
                        DataTable dtResult = SQLDBManager.Instance.GetDemogVarInfo(demogVar.VarName, demogVar.Tables);
                        if (dtResult != null && dtResult.Rows.Count > 0)
                        {
                            demogVar.ParentID = dtResult.Rows[0]["ParentID"].ToString();
                        }
                        if (dtResult != null)
                        {
                            dtResult.Clear();
                        }

                        this.PieColumnsInformation.Add(demogVar.VarName, demogVar);
                    }
                }
            }
        }

        /// <summary>
        /// Restores two independent lists from counted keys. Interiors are read from "0" upward
        /// until RestoreSimpleInterior returns null, and expressions until the stored text is null
        /// or empty. The two lists can end up with different lengths, and a gap at any index ends
        /// that list early.
        /// </summary>
        public void RestoreThemePieFillStyle(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            if (this.ThemePieFillStyle != null)
            {
                this.ThemePieFillStyle.Clear();
            }
            else
            {
                this.ThemePieFillStyle = new List<BaseInterior>();
            }

            int i = 0;
            while (true)
            {
                SimpleInterior simpleInterior = RestoreSimpleInterior(savedMapID, MapsThemeKeys.ThemePieFillStyle, i.ToString());
                if (simpleInterior == null)
                {
                    break;
                }

                this.ThemePieFillStyle.Add(simpleInterior);
                ++i;
            }

            if (this.ThemePieExpression != null)
            {
                this.ThemePieExpression.Clear();
            }
            else
            {
                this.ThemePieExpression = new List<String>();
            }

            // The counter restarts at 0 because the expressions use their own index sequence under
            // a different key.
            i = 0;
            while (true)
            {
                String expression = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.ThemePieExpression, i.ToString());
                if (string.IsNullOrEmpty(expression))
                {
                    break;
                }

                this.ThemePieExpression.Add(expression);
                ++i;
            }

            RestoreDefaultPieChartStyles();
        }

        /// <summary>
        /// Rebuilds pie fill styles from the legacy item styles. Each one becomes a SimpleInterior
        /// with pattern 2, the region color in front and white behind. RestoreDefaultPieChartStyles
        /// runs only when at least one item style exists. With none, the list is left empty and the
        /// defaults are not refreshed.
        /// </summary>
        public void RestoreThemePieFillStyle(LegacyTheme theme)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            if (this.ThemePieFillStyle != null)
            {
                this.ThemePieFillStyle.Clear();
            }
            else
            {
                this.ThemePieFillStyle = new List<BaseInterior>();
            }

            if (theme.ThemeSettings.ThemeItemStyles != null && theme.ThemeSettings.ThemeItemStyles.Count > 0)
            {
                SimpleInterior simpleInterior = null;
                foreach (LegacyStyleRegion themeItemStyle in theme.ThemeSettings.ThemeItemStyles)
                {
                    simpleInterior = new SimpleInterior(2, themeItemStyle.GetRegionColor(), Color.White, false);
                    this.ThemePieFillStyle.Add(simpleInterior);
                }

                RestoreDefaultPieChartStyles();
            }
        }
        #endregion
        #endregion

    }
}

#pragma warning restore 612,618
