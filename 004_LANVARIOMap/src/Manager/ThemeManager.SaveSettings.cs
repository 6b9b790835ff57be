/*
 * Saves a ThemeManager's current thematic map state as settings rows for one saved map ID, and
 * restores branch mapping from saved settings. Each Save method reads one piece of state (range,
 * overlay, pie and dot density themes, dialog values or selected layers) and copies it into a
 * serializable settings object. It then turns that object into XML with XmlSerializer, converts
 * the bytes through MapState.UTF8ByteArrayToString and writes one row through
 * SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB. Each row carries a MapsThemeKeys value plus
 * a sub-key string: empty for single values, a list index or dictionary key for repeated values,
 * or an "Area"-prefixed bin name. Most methods write nothing when their source is null or empty,
 * so a saved map only gets rows for the themes it has. RestoreBranchMapping clears the branch
 * layer, restores the saved settings and, only when that succeeds, prepares the branch mapping
 * wizard.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using MapInfo.Mapping.Thematics;
using MapInfo.Mapping;
using System.IO;
using System.Xml.Serialization;
using LANVARIO.Map.Entities;
using MapInfo.Styles;
using LANVARIO.Map.Controls;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using System;
using System.Reflection;

namespace LANVARIO.Map.Manager
{
    public partial class ThemeManager : IDisposable
    {
        #region Methods

        /// <summary>
        /// Saves the text and visibility of each range bin's legend row. GetTheme is checked first
        /// and themaeRange is used only when GetTheme has no bins, so at most one list is written,
        /// always under RangeThemeLegendItemSettings.
        /// </summary>
        private void SaveRangeLegendItemSettings(int savedMapID)
        {
            // Writes a trace entry of the form "DeclaringType.Method signature", built by
            // reflection on the running method; every method here opens with the same call.
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
           
            // All three conditions are needed: a theme with a null or empty Bins collection falls
            // through to the themaeRange branch instead of saving an empty list.
            if (GetTheme != null && GetTheme.Bins != null && GetTheme.Bins.Count > 0)
            {
                List<LegacyThemeLegendItem> legendItems = new List<LegacyThemeLegendItem>();

                // Legend items keep bin order, so list position i matches Bins[i] when the list is
                // read back.
                for (int i = 0; i < GetTheme.Bins.Count; i++)
                {
                    LegacyThemeLegendItem legendItem = new LegacyThemeLegendItem();
                    legendItem.ItemText = GetTheme.Bins[i].LegendRow.Text;
                    legendItem.Visible = GetTheme.Bins[i].LegendRow.Visible;
                    legendItems.Add(legendItem);
                }
                // The list is handed to SaveLegendItemSettings, which serializes it as a single
                // XML row with an empty sub-key.
                SaveLegendItemSettings(savedMapID, legendItems, LANVARIO.Map.Entities.MapsThemeKeys.RangeThemeLegendItemSettings);
            }
            else if (themaeRange != null && themaeRange.Bins != null && themaeRange.Bins.Count > 0)
            {
                // Same copy loop as above, reached only when GetTheme is null or has no bins.
                List<LegacyThemeLegendItem> legendItems = new List<LegacyThemeLegendItem>();

                for (int i = 0; i < themaeRange.Bins.Count; i++)
                {
                    LegacyThemeLegendItem legendItem = new LegacyThemeLegendItem();
                    legendItem.ItemText = themaeRange.Bins[i].LegendRow.Text;
                    legendItem.Visible = themaeRange.Bins[i].LegendRow.Visible;
                    legendItems.Add(legendItem);
                }
                SaveLegendItemSettings(savedMapID, legendItems, LANVARIO.Map.Entities.MapsThemeKeys.RangeThemeLegendItemSettings);
            }
        }

        /// <summary>
        /// Same pattern as SaveRangeLegendItemSettings, but for the thematic overlay:
        /// GetThemeOverlayTheme wins over themeOverlayRange, and the result is stored under
        /// ThematicOverlayLegendItemSettings.
        /// </summary>
        private void SaveOverlayLegendItemSettings(int savedMapID)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
          
            if (GetThemeOverlayTheme != null && GetThemeOverlayTheme.Bins != null && GetThemeOverlayTheme.Bins.Count > 0)
            {
                List<LegacyThemeLegendItem> legendItems = new List<LegacyThemeLegendItem>();

                for (int i = 0; i < GetThemeOverlayTheme.Bins.Count; i++)
                {
                    LegacyThemeLegendItem legendItem = new LegacyThemeLegendItem();
                    legendItem.ItemText = GetThemeOverlayTheme.Bins[i].LegendRow.Text;
                    legendItem.Visible = GetThemeOverlayTheme.Bins[i].LegendRow.Visible;
                    legendItems.Add(legendItem);
                }
                // Only one of the two overlay sources is ever written in one call, because the
                // second branch is an else.
                SaveLegendItemSettings(savedMapID, legendItems, LANVARIO.Map.Entities.MapsThemeKeys.ThematicOverlayLegendItemSettings);
            }
            else if (themeOverlayRange != null && themeOverlayRange.Bins != null && themeOverlayRange.Bins.Count > 0)
            {
                List<LegacyThemeLegendItem> legendItems = new List<LegacyThemeLegendItem>();

                for (int i = 0; i < themeOverlayRange.Bins.Count; i++)
                {
                    LegacyThemeLegendItem legendItem = new LegacyThemeLegendItem();
                    legendItem.ItemText = themeOverlayRange.Bins[i].LegendRow.Text;
                    legendItem.Visible = themeOverlayRange.Bins[i].LegendRow.Visible;
                    legendItems.Add(legendItem);
                }
                SaveLegendItemSettings(savedMapID, legendItems, LANVARIO.Map.Entities.MapsThemeKeys.ThematicOverlayLegendItemSettings);
            }
        }

        /// <summary>
        /// Pie legend rows come from themePie.Categories, not Bins; a missing or category-less pie
        /// theme writes no row.
        /// </summary>
        private void SavePieLegendItemSettings(int savedMapID)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
          
            if (themePie != null && themePie.Categories != null && themePie.Categories.Count > 0)
            {
                List<LegacyThemeLegendItem> legendItems = new List<LegacyThemeLegendItem>();

                for (int i = 0; i < themePie.Categories.Count; i++)
                {
                    LegacyThemeLegendItem legendItem = new LegacyThemeLegendItem();
                    legendItem.ItemText = themePie.Categories[i].LegendRow.Text;
                    legendItem.Visible = themePie.Categories[i].LegendRow.Visible;
                    legendItems.Add(legendItem);
                }
                SaveLegendItemSettings(savedMapID, legendItems, LANVARIO.Map.Entities.MapsThemeKeys.PieLegendItemSettings);
            }
        }

        /// <summary>
        /// Shared writer for every legend list. The whole list becomes one XML document stored
        /// under themeKey with an empty sub-key, so each key holds one row per map.
        /// </summary>
        private void SaveLegendItemSettings(int savedMapID, List<LegacyThemeLegendItem> legendItems, MapsThemeKeys themeKey)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
           
            // A null or empty list writes nothing, so a caller's empty list never overwrites
            // anything in the database.
            if (legendItems != null && legendItems.Count > 0)
            {
                string serializedString = string.Empty;
                using (MemoryStream stream = new MemoryStream())
                {
                    // The serializer is built for List<LegacyThemeLegendItem>, so the XML root is
                    // the list and each element is one legend item in order.
                    XmlSerializer xmlSerializer = new XmlSerializer(typeof(List<LegacyThemeLegendItem>));
                    xmlSerializer.Serialize(stream, legendItems);
                    // The string is taken from the stream's bytes before the stream is closed.
                    // MapState.UTF8ByteArrayToString turns the XML bytes into the text stored in
                    // the database.
                    serializedString = MapState.UTF8ByteArrayToString(stream.ToArray());
                    stream.Flush();
                    stream.Close();
                }
                // The empty last argument is the sub-key. Single-row settings use "", while
                // repeated settings elsewhere pass an index or name.
                SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(serializedString, savedMapID, themeKey, "");
            }
        }

        /// <summary>
        /// Copies the pie theme's layout options (graduation, half pie, size, angle, direction,
        /// orientation) into a PieChartSettings and stores them as one row under PieChartSettings.
        /// </summary>
        private void SavePieChartSettings(int savedMapID)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
           
            if (themePie != null)
            {
                PieChartSettings settings = new PieChartSettings();
                settings.Graduated = themePie.Graduated;
                settings.Half = themePie.Half;
                // The theme's Size is stored in the PaperSize field of the settings object.
                settings.PaperSize = themePie.Size;
                settings.DataValueAtSize = themePie.DataValueAtSize;
                settings.GraduateSizeBy = themePie.GraduateSizeBy;
                settings.StartAngle = themePie.StartAngle;
                settings.Clockwise = themePie.Clockwise;
                settings.Orientation = themePie.Orientation;
                // Border pattern, width and colour are copied only for a SimpleLineStyle. Any
                // other line style leaves those three fields at PieChartSettings' defaults.
                if (themePie.BorderLineStyle is SimpleLineStyle)
                {
                    settings.BorderStylePattern = (themePie.BorderLineStyle as SimpleLineStyle).Pattern;
                    settings.BorderStyleWidth = (themePie.BorderLineStyle as SimpleLineStyle).Width.Value;
                    settings.BorderStyleColor = (themePie.BorderLineStyle as SimpleLineStyle).Color;
                }

                string serializedString = string.Empty;
                using (MemoryStream stream = new MemoryStream())
                {
                    XmlSerializer xmlSerializer = new XmlSerializer(typeof(PieChartSettings));
                    xmlSerializer.Serialize(stream, settings);
                    serializedString = MapState.UTF8ByteArrayToString(stream.ToArray());
                    stream.Flush();
                    stream.Close();
                }
                // Written with an empty sub-key, so there is one pie chart settings row per map.
                SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(serializedString, savedMapID, LANVARIO.Map.Entities.MapsThemeKeys.PieChartSettings, "");
            }
        }

        /// <summary>
        /// Writes one row per entry in PieColumnsInformation, each a serialized DemogVars
        /// describing a pie column.
        /// </summary>
        private void SavePieColumnInformation(int savedMapID)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
          
            if (this.PieColumnsInformation != null && this.PieColumnsInformation.Count > 0)
            {
                // The collection key becomes the row's sub-key, so each column can be matched back
                // to its key on restore. A collection with three keys produces three rows under
                // PieColumnInformation.
                foreach (string key in this.PieColumnsInformation.Keys)
                {
                    DemogVars column = this.PieColumnsInformation[key];

                    string serializedString = string.Empty;
                    using (MemoryStream stream = new MemoryStream())
                    {
                        XmlSerializer xmlSerializer = new XmlSerializer(typeof(DemogVars));
                        xmlSerializer.Serialize(stream, column);
                        serializedString = MapState.UTF8ByteArrayToString(stream.ToArray());
                        stream.Flush();
                        stream.Close();
                    }
                    // Each iteration inserts right away; a failing insert partway through leaves
                    // the earlier columns already written.
                    SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(serializedString, savedMapID, LANVARIO.Map.Entities.MapsThemeKeys.PieColumnInformation, key);
                }
            }
        }

        /// <summary>
        /// Saves two independent lists, the pie fill interiors and the pie expressions, each
        /// indexed from zero. Either list can be saved without the other.
        /// </summary>
        private void SaveThemePieFillStyle(int savedMapID)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            // Only Pattern, ForeColor and BackColor of each SimpleInterior are kept, copied into
            // SimpleInteriorSerializable for XML.
            if (this.ThemePieFillStyle != null && this.ThemePieFillStyle.Count > 0)
            {
                int i = 0;
                SimpleInteriorSerializable simpleInterior = null;
                // The foreach casts each element to SimpleInterior, so any other interior type in
                // ThemePieFillStyle would fail the cast.
                foreach (SimpleInterior interior in ThemePieFillStyle)
                {
                    simpleInterior = new SimpleInteriorSerializable();
                    simpleInterior.Pattern = interior.Pattern;
                    simpleInterior.ForeColor = interior.ForeColor;
                    simpleInterior.BackColor = interior.BackColor;

                    string serializedString = string.Empty;
                    using (MemoryStream stream = new MemoryStream())
                    {
                        XmlSerializer xmlSerializer = new XmlSerializer(typeof(SimpleInteriorSerializable));
                        xmlSerializer.Serialize(stream, simpleInterior);
                        serializedString = MapState.UTF8ByteArrayToString(stream.ToArray());
                        stream.Flush();
                        stream.Close();
                    }
                    // The post-increment passes the current index and then advances it, so three
                    // fills get sub-keys "0", "1" and "2" in list order.
                    SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(serializedString, savedMapID, LANVARIO.Map.Entities.MapsThemeKeys.ThemePieFillStyle, (i++).ToString());
                }
            }
            // Expressions use their own counter, so their sub-keys also start at "0" and line up
            // by position with the fill styles.
            if (ThemePieExpression != null && ThemePieExpression.Count > 0)
            {
                int i = 0;
                foreach (string expression in ThemePieExpression)
                {
                    // Expressions are stored as plain strings, without XML serialization, under
                    // ThemePieExpression.
                    SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(expression, savedMapID, LANVARIO.Map.Entities.MapsThemeKeys.ThemePieExpression, (i++).ToString());
                }
            }
        }

        /// <summary>
        /// Records how the overlay ranged theme was built (distribution, number of ranges,
        /// empty-range option, rounding, spread) as one RangeThemeChangeSettings row.
        /// </summary>
        private void SaveThematicOverlaySettings(int savedMapID)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
          
            if (this.themeOverlayRange != null)
            {
                RangeThemeChangeSettings settings = new RangeThemeChangeSettings();
                // CreateRangedTheme is always stored as true, since this row is only written when
                // an overlay ranged theme exists.
                settings.CreateRangedTheme = true;
                // Distribution and SpreadBy (below) are stored as their enum member names via
                // ToString.
                settings.DistributionMethod = themeOverlayRange.Distribution.ToString();
                // The range count is taken from the actual bins, so it reflects the theme as
                // built, including any empty ranges it kept.
                settings.NumRanges = themeOverlayRange.Bins.Count;
                settings.AllowEmptyRanges = themeOverlayRange.AllowEmptyRanges;
                settings.Rounding = themeOverlayRange.Rounding;
                // RoundBy is converted to decimal to fit the settings field.
                settings.RoundBy = (decimal)themeOverlayRange.RoundBy;
                // When rounding is off and the modify dialog exists with a non-zero RoundBy, the
                // dialog's value replaces the theme's. With Rounding false, theme RoundBy 1 and
                // dialog RoundBy 10, the stored RoundBy is 10.
                if (!settings.Rounding && modifyThematicOverLayThemeDlg != null && modifyThematicOverLayThemeDlg.RoundBy != 0)
                {
                    settings.RoundBy = modifyThematicOverLayThemeDlg.RoundBy;
                }
                settings.SpreadBy = themeOverlayRange.SpreadBy.ToString();

                string serializedString = string.Empty;
                using (MemoryStream stream = new MemoryStream())
                {
                    XmlSerializer xmlSerializer = new XmlSerializer(typeof(RangeThemeChangeSettings));
                    xmlSerializer.Serialize(stream, settings);
                    serializedString = MapState.UTF8ByteArrayToString(stream.ToArray());
                    stream.Flush();
                    stream.Close();
                }
                // One row per map under ThematicOverlaySettings, with an empty sub-key.
                SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(serializedString, savedMapID, LANVARIO.Map.Entities.MapsThemeKeys.ThematicOverlaySettings, "");
            }
        }

        /// <summary>
        /// Stores the DemogVars chosen as the overlay's layer as a single XML row; nothing is
        /// written when none is selected.
        /// </summary>
        private void SaveThematicOverlaySelectedLayer(int savedMapID)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
          
            if (this.ThematicOverlaySelectedLayer != null)
            {
                string serializedString = string.Empty;
                using (MemoryStream stream = new MemoryStream())
                {
                    XmlSerializer xmlSerializer = new XmlSerializer(typeof(DemogVars));
                    xmlSerializer.Serialize(stream, this.ThematicOverlaySelectedLayer);
                    serializedString = MapState.UTF8ByteArrayToString(stream.ToArray());
                    stream.Flush();
                    stream.Close();
                }
                SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(serializedString, savedMapID, LANVARIO.Map.Entities.MapsThemeKeys.ThematicOverlaySelectedLayer, "");
            }
        }

        /// <summary>
        /// Saves each overlay bin's area style, then the All Others bin's style, then the
        /// inflection settings, all keyed to the thematic overlay.
        /// </summary>
        private void SaveThematicOverlayStyles(int savedMapID)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            
            if (this.themeOverlayRange != null && this.themeOverlayRange.Bins != null)
            {
                // SaveAreaStyle prefixes the name with "Area", so bins 0, 1 and 2 are stored with
                // sub-keys "Area0", "Area1" and "Area2".
                for (int i = 0; i < this.themeOverlayRange.Bins.Count; i++)
                {
                    // A bin whose AreaStyle is null is skipped inside SaveAreaStyle, leaving a gap
                    // in the index sequence.
                    this.SaveAreaStyle(savedMapID, this.themeOverlayRange.Bins[i].Style.AreaStyle, LANVARIO.Map.Entities.MapsThemeKeys.ThematicOverlayStyle, i.ToString());
                }
                // Both sides are cast to MapInfo.Styles.Style so the null test uses that type's
                // comparison. The All Others style is stored as "AreaAllOthers".
                if ((MapInfo.Styles.Style)this.themeOverlayRange.AllOthersBin.Style != (MapInfo.Styles.Style)null)
                {
                    this.SaveAreaStyle(savedMapID, this.themeOverlayRange.AllOthersBin.Style.AreaStyle, LANVARIO.Map.Entities.MapsThemeKeys.ThematicOverlayStyle, "AllOthers");
                }

                // Inflection is written whenever themeOverlayRange and its Bins are non-null, even
                // if there are no bins.
                SaveInflectionInfo(savedMapID, this.themeOverlayRange, LANVARIO.Map.Entities.MapsThemeKeys.ThematicOverlayInflection);
            }
        }

        /// <summary>
        /// Stores dot colour, size and value per dot, plus a MaxDots value from the modify dialog
        /// when one exists.
        /// </summary>
        private void SaveDotDensitySettings(int savedMapID)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
           
            if (this.dotDensityTheme != null)
            {
                DotDensitySettings settings = new DotDensitySettings();
                settings.DotColor = dotDensityTheme.DotColor;
                settings.DotSize = dotDensityTheme.DotSize;
                settings.ValuePerDot = dotDensityTheme.ValuePerDot;
                // -1 is what gets stored when no modify dialog exists; otherwise it is replaced by
                // the dialog's BaseDotValues.
                settings.MaxDots = -1;
                if (modifyDotDensityThemeDlg != null)
                {
                    settings.MaxDots = modifyDotDensityThemeDlg.BaseDotValues;
                }

                string serializedString = string.Empty;
                using (MemoryStream stream = new MemoryStream())
                {
                    XmlSerializer xmlSerializer = new XmlSerializer(typeof(DotDensitySettings));
                    xmlSerializer.Serialize(stream, settings);
                    serializedString = MapState.UTF8ByteArrayToString(stream.ToArray());
                    stream.Flush();
                    stream.Close();
                }
                // One row per map under DotDensitySettings.
                SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(serializedString, savedMapID, LANVARIO.Map.Entities.MapsThemeKeys.DotDensitySettings, "");
            }
        }

        /// <summary>
        /// Stores the DemogVars chosen for the dot density theme as one XML row, skipped when
        /// nothing is selected.
        /// </summary>
        private void SaveDotDensitySelectedLayer(int savedMapID)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
           
            if (this.DotDensitySelectedLayer != null)
            {
                string serializedString = string.Empty;
                using (MemoryStream stream = new MemoryStream())
                {
                    XmlSerializer xmlSerializer = new XmlSerializer(typeof(DemogVars));
                    xmlSerializer.Serialize(stream, this.DotDensitySelectedLayer);
                    serializedString = MapState.UTF8ByteArrayToString(stream.ToArray());
                    stream.Flush();
                    stream.Close();
                }
                SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(serializedString, savedMapID, LANVARIO.Map.Entities.MapsThemeKeys.DotDensitySelectedLayer, "");
            }
        }

        /// <summary>
        /// Saves a MapInfo font style under whatever key the caller passes, with an empty sub-key;
        /// a null style writes nothing.
        /// </summary>
        private void SaveDotDensityStyle(MapInfo.Styles.Font style, int savedMapID, MapsThemeKeys themeKey)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            if (style != null)
            {
                // ForeColor and BackColor are copied into their own fields next to the font object
                // itself.
                FontSerializable font = new FontSerializable();
                font.FontStyle = style;
                font.ForeColor = style.ForeColor;
                font.BackColor = style.BackColor;

                string serializedString = string.Empty;
                using (MemoryStream stream = new MemoryStream())
                {
                    XmlSerializer xmlSerializer = new XmlSerializer(typeof(FontSerializable));
                    xmlSerializer.Serialize(stream, font);
                    serializedString = MapState.UTF8ByteArrayToString(stream.ToArray());
                    stream.Flush();
                    stream.Close();
                }
                SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(serializedString, savedMapID, themeKey, "");
            }
        }

        /// <summary>
        /// Stores the ranged theme's inflection flag, index and colour as one row under themeKey.
        /// It has no null guard and always writes a row, so callers check rangedTheme first, as
        /// SaveThematicOverlayStyles does.
        /// </summary>
        private void SaveInflectionInfo(int savedMapID, RangedTheme rangedTheme, MapsThemeKeys themeKey)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
          
            InflectionSerializable inflectionInfo = new InflectionSerializable();
            inflectionInfo.Inflected = rangedTheme.Inflected;
            inflectionInfo.InflectionIndex = rangedTheme.InflectionIndex;
            inflectionInfo.InflectionColor = rangedTheme.InflectionColor;

            string serializedString = string.Empty;
            using (MemoryStream stream = new MemoryStream())
            {
                XmlSerializer xmlSerializer = new XmlSerializer(typeof(InflectionSerializable));
                xmlSerializer.Serialize(stream, inflectionInfo);
                serializedString = MapState.UTF8ByteArrayToString(stream.ToArray());
                stream.Flush();
                stream.Close();
            }
            SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(serializedString, savedMapID, themeKey, "");
        }

        /// <summary>
        /// Turns an AreaStyle into its serializable form and writes it under themeKey with sub-key
        /// "Area" + name.
        /// </summary>
        private void SaveAreaStyle(int savedMapID, AreaStyle area, MapsThemeKeys themeKey, string name)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
           
            if (area != null)
            {
                // StyleInfo.GetAreaStyleSerializable does the conversion; this method only
                // serializes and stores its result.
                AreaStyleSerializable style = StyleInfo.GetAreaStyleSerializable(area);

                string serializedString = string.Empty;
                using (MemoryStream stream = new MemoryStream())
                {
                    XmlSerializer xmlSerializer = new XmlSerializer(typeof(AreaStyleSerializable));
                    xmlSerializer.Serialize(stream, style);
                    serializedString = MapState.UTF8ByteArrayToString(stream.ToArray());
                    stream.Flush();
                    stream.Close();
                }
                // With name "AllOthers" the sub-key is "AreaAllOthers"; with name "2" it is
                // "Area2".
                SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(serializedString, savedMapID, themeKey, "Area" + name);
            }
        }

        /// <summary>
        /// Rebuilds branch mapping from saved settings and readies the branch mapping wizard to
        /// match them.
        /// </summary>
        public void RestoreBranchMapping(LegacyBranchInfo branchSettings)
        {
            Logger.Write(String.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            // The current branch layer is removed first, so a failed restore still leaves no stale
            // branch layer on the map.
            RemoveBranchLayer();
            // Legend settings, the last selected custom area and the wizard are only touched when
            // the main settings restore reports success.
            if (RestoreBranchMappingSettings(branchSettings))
            {
                RestoreBranchMappingLegendSettings(branchSettings);     
                RestoreBranchMappingLastSelectedCustomArea(branchSettings); 
                // The wizard on MapControl is created only on first use and reused after that.
                if (this.MapControl.pbw == null)
                {
                    this.MapControl.pbw = new LANVARIO.Map.Controls.BranchMappingWizard();
                }
                // The wizard is populated and given the default census year before its data source
                // list is filled.
                this.MapControl.pbw.PopulateSpecificInstitutionData("I", true, false, true);
                this.MapControl.pbw.CensusYear = this.MapControl.DefaultLar.CensusYear;
                this.MapControl.pbw.StartPosition = FormStartPosition.CenterParent;
                this.MapControl.pbw.HideTreeViewPopups();
                this.MapControl.pbw.FillBranchMappingDataSource();
                // The data source is selected last, after FillBranchMappingDataSource has loaded
                // the list, using the databaseName and tableName fields.
                this.MapControl.pbw.SetBranchMappingDataSourceSelectedIndex(databaseName, tableName);
            }
        }

        #endregion
    }
}
