/*
 * Builds, applies, removes and saves MapInfo thematic layers for a map: a range shading, a
 * patterned range overlay, pie charts and dot density, each drawn from a DataTable of area values.
 * Each Show method checks the data, copies it into a temporary feature table joined to the
 * boundary layer of the area type through a MapInfo SQL query, and builds the theme. Its settings
 * come first from pending settings, then from changed defaults, then from the map control's
 * configured defaults, and the method also creates a modify dialog. The Apply methods read the
 * dialog back and set the on-map flags, and the Remove methods detach modifiers and drop layers
 * and tables. SaveAllThemes writes the current state for a saved map id as XML or plain text rows,
 * and pending settings are cleared after one build so later builds fall back to defaults.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Serialization;
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Mapping;
using MapInfo.Mapping.Thematics;
using MapInfo.Styles;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;

namespace LANVARIO.Map.Manager
{
    /// <summary>
    /// The themes on the map: thematic overlay, pie chart and dot density are built here from the
    /// data of the selected areas (the range theme is built in GetModifyRangedThemeDlg), shown in
    /// their modify dialogs, applied, removed and saved with a map.
    /// </summary>
    public partial class ThemeManager
    {
        #region Themes on the map

        /// <summary>
        /// The range theme (thematic shading) on the map, null when there is none.
        /// </summary>
        public RangedTheme GetTheme { get; set; }

        /// <summary>
        /// The pie theme last built by ShowPie; ReomvePieChart and RemovePieChartLayer leave it
        /// set, so ApplyModifyPieTheme can put the same theme back on the map.
        /// </summary>
        public PieTheme GetPieTheme
        {
            get { return themePie; }
        }

        /// <summary>
        /// The dot density theme last built by ShowDotDensity; RemoveDotDensityTheme sets it back
        /// to null.
        /// </summary>
        public DotDensityTheme GetDotDensityTheme
        {
            get { return dotDensityTheme; }
        }

        /// <summary>
        /// Title, subtitle and row styles of the dot density legend, restored with a saved map.
        /// </summary>
        public MapInfo.Styles.Font TitleStyle { get; set; }

        /// <summary>
        /// Passed with the other two legend fonts into every new dot density dialog, and saved
        /// under DotDensitySubTitleStyle while a dot density theme exists.
        /// </summary>
        public MapInfo.Styles.Font SubTitleStyle { get; set; }

        /// <summary>
        /// Passed into every new dot density dialog, and saved under DotDensityRowTextStyle while a
        /// dot density theme exists.
        /// </summary>
        public MapInfo.Styles.Font RowTextStyle { get; set; }

        #endregion

        #region Colours and distribution methods

        /// <summary>
        /// Fills the default palettes from the map configuration: four range colours and the
        /// "all others" colour, the shades from the start to the end colour used for five or more
        /// bins (colorBreaks[n - 1] picks n of them, evenly spread), and the overlay colours and
        /// fill patterns.
        /// </summary>
        public void InitThemeColors()
        {
            // Every colour read here goes through ToColor, so a configuration value that is not a
            // valid "r,g,b" string makes this method throw before any palette is replaced.
            MapControl.DefaultRangeThemeColourListInfo rangeColours = MapControl.DefaultRangeThemeColourList;
            _DefaultTheme = new Color[] { ToColor(rangeColours.FillColor1), ToColor(rangeColours.FillColor2), ToColor(rangeColours.FillColor3), ToColor(rangeColours.FillColor4) };
            RangeThemeOtherForegroundColor = ToColor(rangeColours.FillColorOther);

            Color start = ToColor(MapControl.DefaultRangeThemeColourStartEnd.FillColorStart);
            Color end = ToColor(MapControl.DefaultRangeThemeColourStartEnd.FillColorEnd);
            // The gradient and the break table share this length, so every index stored in
            // colorBreaks stays inside _GreenTheme; shades - 1 is a divisor below, so the array
            // needs at least two entries.
            int shades = colorBreaks.Length;
            _GreenTheme = new Color[shades];
            for (int i = 0; i < shades; i++)
            {
                // Linear interpolation with integer division, done per channel: with five shades,
                // a start red of 0 and an end red of 200, shade 2 gets 0 + 200 * 2 / 4 = 100. It
                // works the same when an end channel is lower than the start channel.
                _GreenTheme[i] = Color.FromArgb(start.R + (end.R - start.R) * i / (shades - 1),
                                                start.G + (end.G - start.G) * i / (shades - 1),
                                                start.B + (end.B - start.B) * i / (shades - 1));
            }
            // For each bin count, picks that many shade indexes spread evenly from the first shade
            // to the last. With nine shades and five bins, i * 8 / 4 gives 0, 2, 4, 6, 8. With two
            // bins it gives 0 and 8, and a single bin takes shade 0.
            for (int bins = 1; bins <= shades; bins++)
            {
                colorBreaks[bins - 1] = new int[bins];
                for (int i = 0; i < bins; i++)
                {
                    colorBreaks[bins - 1][i] = bins == 1 ? 0 : i * (shades - 1) / (bins - 1);
                }
            }

            // The overlay palette is built from its own configuration lists, separate from the
            // range colours above.
            MapControl.DefaultOverlayThemeForegroundColourListInfo overlayColours = MapControl.DefaultOverlayThemeForegroundColourList;
            MapControl.DefaultOverlayThemeFillStyleListInfo overlayFills = MapControl.DefaultOverlayThemeFillStyleList;
            _DefaultOverlay = new Color[] { ToColor(overlayColours.FillColor1), ToColor(overlayColours.FillColor2), ToColor(overlayColours.FillColor3), ToColor(overlayColours.FillColor4) };
            OverlayotherthemeForegroundColor = ToColor(overlayColours.FillColorOther);
            int[] patterns = { overlayFills.FillStyle1, overlayFills.FillStyle2, overlayFills.FillStyle3, overlayFills.FillStyle4 };
            // One slot more than the four patterns: the last slot holds the "all others" interior,
            // which ShowThematicOverlay reads through _defaultInterior.Length - 1.
            _defaultInterior = new SimpleInterior[patterns.Length + 1];
            for (int i = 0; i < patterns.Length; i++)
            {
                // Each configured pattern is drawn in the matching overlay colour on a transparent
                // background colour.
                _defaultInterior[i] = new SimpleInterior(patterns[i], _DefaultOverlay[i], Color.Transparent, true);
            }
            _defaultInterior[patterns.Length] = new SimpleInterior(overlayFills.FillStyleOther, OverlayotherthemeForegroundColor, Color.Transparent, true);
        }

        /// <summary>
        /// A configuration colour written "r,g,b".
        /// </summary>
        private static Color ToColor(string rgb)
        {
            // Parts past the third are ignored. Fewer than three parts throw
            // IndexOutOfRangeException, and a part that is not an integer throws FormatException.
            // Convert.ToInt32 accepts surrounding spaces, so "0, 128, 255" works. Color.FromArgb
            // throws for a channel outside 0 to 255.
            string[] parts = rgb.Split(',');
            return Color.FromArgb(Convert.ToInt32(parts[0]), Convert.ToInt32(parts[1]), Convert.ToInt32(parts[2]));
        }

        /// <summary>
        /// A saved distribution method: the engine's name ("EqualCount") or the dialog's text
        /// ("Equal Count").
        /// </summary>
        public DistributionMethod ParseDistributionMethod(string method)
        {
            DistributionMethod result;
            // Enum.TryParse matches the engine names case-sensitively and also accepts a numeric
            // string, even one that names no defined member.
            if (Enum.TryParse(method, out result))
            {
                return result;
            }
            // Falls back to the dialog texts; a null or unknown string ends as EqualRangeSize
            // there.
            return DistributionMethodSelection(method);
        }

        /// <summary>
        /// The text the range dialogs show for a distribution method.
        /// </summary>
        public string DistributionMethodSelection(DistributionMethod method)
        {
            // Custom and CustomRanges share one text, so Custom read back through the string
            // overload becomes CustomRanges. Every method not listed, EqualRangeSize included,
            // shows as equal ranges.
            switch (method)
            {
                case DistributionMethod.Custom:
                case DistributionMethod.CustomRanges:
                    return cControlThemeType_Value_Custom;
                case DistributionMethod.EqualCount:
                    return cControlThemeType_Value_EqualCount;
                case DistributionMethod.NaturalBreak:
                    return cControlThemeType_Value_NaturalBreak;
                case DistributionMethod.StandardDeviation:
                    return cControlThemeType_Value_StandardDeviation;
                default:
                    return cControlThemeType_Value_EqualRanges;
            }
        }

        /// <summary>
        /// The distribution method for the text the range dialogs show; a quantile is an equal
        /// count, any other text equal ranges.
        /// </summary>
        public DistributionMethod DistributionMethodSelection(string method)
        {
            // The match is exact and case-sensitive. A null string falls to the default branch, so
            // it gives EqualRangeSize like any other unknown text.
            switch (method)
            {
                case cControlThemeType_Value_Custom:
                    return DistributionMethod.CustomRanges;
                case cControlThemeType_Value_EqualCount:
                case cControlThemeType_Value_Quantile:
                    return DistributionMethod.EqualCount;
                case cControlThemeType_Value_NaturalBreak:
                    return DistributionMethod.NaturalBreak;
                case cControlThemeType_Value_StandardDeviation:
                    return DistributionMethod.StandardDeviation;
                default:
                    return DistributionMethod.EqualRangeSize;
            }
        }

        #endregion

        #region Range theme

        /// <summary>
        /// True only when a dialog exists and the user closes it with OK. Nothing is put on the map
        /// here; ApplyModifyRangedTheme does that.
        /// </summary>
        public bool ShowModifyRangedThemeDlg()
        {
            return modifyRangedThemeDlg != null && modifyRangedThemeDlg.ShowDialog() == DialogResult.OK;
        }

        /// <summary>
        /// Puts the range theme of the modify dialog on the map.
        /// </summary>
        public void ApplyModifyRangedTheme()
        {
            // Logs the declaring type and method signature through reflection on each call.
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            // Both the dialog and the theme layer are needed; without either one the call changes
            // nothing.
            if (modifyRangedThemeDlg == null || ApplyThemeLayer == null)
            {
                return;
            }
            // Takes the theme object and legend frame from the dialog. This method only enables
            // the layer; it does not append the theme to the layer's modifiers.
            GetTheme = modifyRangedThemeDlg.rangedTheme;
            _RangeFrameThemeSettings = modifyRangedThemeDlg.RangeThemeFrame;
            ApplyThemeLayer.Enabled = true;
            IsRangeThemeOnMap = true;
            LastApplyTheme = true;
        }

        /// <summary>
        /// Takes the range theme off its layer; the layer stays.
        /// </summary>
        public void RemoveRangeTheme()
        {
            // Only themaeRange is detached from the layer; GetTheme is cleared below without being
            // removed from any layer.
            if (ApplyThemeLayer != null && themaeRange != null)
            {
                ApplyThemeLayer.Modifiers.Remove(themaeRange);
            }
            themaeRange = null;
            GetTheme = null;
            IsRangeThemeOnMap = false;
            // Range legend frames are cleared even when no range theme was found.
            CleanRangeLegendTheme();
        }

        /// <summary>
        /// Removes the range theme and its layer from the map.
        /// </summary>
        public void RemoveRangeThemeLayer()
        {
            RemoveRangeTheme();
            // When no theme layer is recorded, the fixed alias "LANVARIOThemeLayer" is removed
            // instead, so a layer left on the map by an earlier session state is still dropped.
            RemoveLayer(ApplyThemeLayer != null ? ApplyThemeLayer.Alias : "LANVARIOThemeLayer");
            ApplyThemeLayer = null;
            // With the dialog gone, ShowModifyRangedThemeDlg and ApplyModifyRangedTheme do nothing
            // until a new dialog is built.
            modifyRangedThemeDlg = null;
        }

        /// <summary>
        /// Drops the frames of the range theme ("Range_Legend_Alias", "RangeLegend_Alias") from the
        /// map's legends.
        /// </summary>
        public void CleanRangeLegendTheme()
        {
            if (MapControl == null)
            {
                return;
            }
            LegendCollection legends = MapControl.Map.Map.Legends;
            // Walks every legend on the map and drops each frame whose alias is either range
            // alias; frames with other aliases stay.
            for (int i = 0; i < legends.Count; i++)
            {
                foreach (MapInfo.Mapping.Legends.LegendFrame frame in legends[i].Frames)
                {
                    if (frame.Alias == "Range_Legend_Alias" || frame.Alias == "RangeLegend_Alias")
                    {
                        legends[i].Frames.Remove(frame);
                    }
                }
            }
        }

        #endregion

        #region Thematic overlay

        /// <summary>
        /// Builds the thematic overlay (a range theme drawn in patterns over the shading) on the
        /// areas of the data table, with the saved or default settings, and its modify dialog.
        /// </summary>
        public void ShowThematicOverlay(string areaName, AreaType areaType, DataTable dataTable)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            try
            {
                // Without data, any overlay on the map is taken off but the chosen data layer and
                // dialog are kept, and HasData records the message for this theme type.
                if (!HasData(dataTable, ThemeType.Overlay, "Thematic Overlay data is not available for the specified map."))
                {
                    RemoveThematicOverlayTheme(false);
                    return;
                }
                // The palettes are rebuilt on every build, so a changed configuration shows up on
                // the next overlay.
                InitThemeColors();
                // Only the data column Fld68 is copied into the temporary table, under the name
                // MapData, which the theme below reads.
                FeatureLayer layer = CreateThemeLayer(ConstantHelper.TEMP_MEM_THEMATIC_OVERLAY_LAYERNAME, areaType, dataTable, new[] { "Fld68" }, new[] { "MapData" });
                // Clearing the modifiers keeps an earlier overlay on the reused layer from drawing
                // under the new one.
                layer.Modifiers.Clear();

                // Used when no settings of any kind exist: four ranges of equal size, empty ranges
                // allowed and no rounding.
                int numberOfRanges = 4;
                DistributionMethod distribution = DistributionMethod.EqualRangeSize;
                bool allowEmptyRanges = true;
                double roundBy = 0;
                SpreadByPart spreadBy = default(SpreadByPart);
                // Pending settings win over the changed defaults, which win over the map control's
                // configured defaults; only the first of these sources sets SpreadBy.
                if (_ThematicOverlaySettings != null)
                {
                    numberOfRanges = (int)_ThematicOverlaySettings.NumRanges;
                    distribution = ParseDistributionMethod(_ThematicOverlaySettings.DistributionMethod);
                    allowEmptyRanges = _ThematicOverlaySettings.AllowEmptyRanges;
                    // RoundBy only counts when rounding is switched on; otherwise it is 0, which
                    // rounds nothing.
                    roundBy = _ThematicOverlaySettings.Rounding ? (double)_ThematicOverlaySettings.RoundBy : 0;
                    // A SpreadBy text that does not parse sets spreadBy to the enum's default
                    // value.
                    Enum.TryParse(_ThematicOverlaySettings.SpreadBy, out spreadBy);
                }
                else if (DefaultOverlayThemeChangeSettings != null)
                {
                    numberOfRanges = DefaultOverlayThemeChangeSettings.NumRanges;
                    distribution = DistributionMethodSelection(DefaultOverlayThemeChangeSettings.DistributionMethod);
                    allowEmptyRanges = DefaultOverlayThemeChangeSettings.AllowEmptyRanges;
                    roundBy = DefaultOverlayThemeChangeSettings.Rounding ? (double)DefaultOverlayThemeChangeSettings.RoundBy : 0;
                }
                else if (MapControl.DefaultOverlayThemeSettings != null)
                {
                    numberOfRanges = MapControl.DefaultOverlayThemeSettings.NumberOfRanges;
                    distribution = DistributionMethodSelection(MapControl.DefaultOverlayThemeSettings.Method);
                    allowEmptyRanges = MapControl.DefaultOverlayThemeSettings.AllowEmptyRanges;
                    roundBy = MapControl.DefaultOverlayThemeSettings.RoundRangeValues ? MapControl.DefaultOverlayThemeSettings.RoundBy : 0;
                }

                // The theme uses MapData both as the expression and as its alias, and the engine
                // computes the bins from the numbers of ranges and the distribution.
                themeOverlayRange = new RangedTheme(layer, "MapData", "MapData", numberOfRanges, distribution);
                themeOverlayRange.AllowEmptyRanges = allowEmptyRanges;
                themeOverlayRange.RoundBy = roundBy;
                themeOverlayRange.SpreadBy = spreadBy;
                // Custom bounds replace the computed ones only when the stored list has exactly as
                // many entries as the engine produced; a count mismatch keeps the computed bounds.
                if (distribution == DistributionMethod.CustomRanges && _ThematicOverlayCustomItems != null && _ThematicOverlayCustomItems.Count == themeOverlayRange.Bins.Count)
                {
                    for (int i = 0; i < themeOverlayRange.Bins.Count; i++)
                    {
                        themeOverlayRange.Bins[i].Min = _ThematicOverlayCustomItems[i].Min;
                        themeOverlayRange.Bins[i].Max = _ThematicOverlayCustomItems[i].Max;
                    }
                }
                // Stored bin styles are used only with pending settings and a matching bin count.
                // Each style is cloned before it is set on a bin, and inflection is restored only
                // when it was saved as on.
                if (_ThematicOverlaySettings != null && ThematicOverlayBinStyles != null && ThematicOverlayBinStyles.Count == themeOverlayRange.Bins.Count)
                {
                    for (int i = 0; i < ThematicOverlayBinStyles.Count; i++)
                    {
                        themeOverlayRange.Bins[i].Style.AreaStyle = (AreaStyle)ThematicOverlayBinStyles[i].Clone();
                    }
                    if (ThematicOverlayOthersBinStyle != null)
                    {
                        themeOverlayRange.AllOthersBin.Style.AreaStyle = (AreaStyle)ThematicOverlayOthersBinStyle.Clone();
                    }
                    if (ThematicOverlayInflectionInfo != null && ThematicOverlayInflectionInfo.Inflected)
                    {
                        themeOverlayRange.Inflected = true;
                        themeOverlayRange.InflectionIndex = ThematicOverlayInflectionInfo.InflectionIndex;
                        themeOverlayRange.InflectionColor = ThematicOverlayInflectionInfo.InflectionColor;
                    }
                }
                else
                {
                    // Up to four bins take the configured patterns; more bins take the first
                    // pattern in the shades of the range colours.
                    for (int i = 0; i < themeOverlayRange.Bins.Count; i++)
                    {
                        // With three bins they take _defaultInterior[0] to [2]. With six bins each
                        // takes the first pattern in _GreenTheme[colorBreaks[5][i]]. The bin count
                        // must not exceed colorBreaks.Length, or the lookup goes out of range.
                        themeOverlayRange.Bins[i].Style.AreaStyle.Interior = themeOverlayRange.Bins.Count < 5
                            ? _defaultInterior[i]
                            : new SimpleInterior(_defaultInterior[0].Pattern, _GreenTheme[colorBreaks[themeOverlayRange.Bins.Count - 1][i]], Color.Transparent, true);
                    }
                    // The "all others" bin always takes the last slot, the configured "other"
                    // pattern and colour.
                    themeOverlayRange.AllOthersBin.Style.AreaStyle.Interior = _defaultInterior[_defaultInterior.Length - 1];
                }
                // Stored legend texts and visibility apply only when the frame is not a template
                // and the item count matches. The text is set only when range labels are shown,
                // but visibility is always set.
                if (_ThematicOverlaySettings != null && _OverlayFrameThemeSettings != null && !_OverlayFrameThemeSettings.UseAsTemplate
                    && _ThematicOverlayLegendItems != null && _ThematicOverlayLegendItems.Count == themeOverlayRange.Bins.Count)
                {
                    for (int i = 0; i < themeOverlayRange.Bins.Count; i++)
                    {
                        if (_OverlayFrameThemeSettings.ShowRangeLabel)
                        {
                            themeOverlayRange.Bins[i].LegendRow.Text = _ThematicOverlayLegendItems[i].ItemText;
                        }
                        themeOverlayRange.Bins[i].LegendRow.Visible = _ThematicOverlayLegendItems[i].Visible;
                    }
                }
                // The theme is attached to the layer here, before the dialog wraps it, so the
                // overlay draws as soon as the layer is enabled.
                layer.Modifiers.Append(themeOverlayRange);
                ApplyThematicOverlayThemeLayer = layer;
                // A new dialog is built around this theme on each build, replacing any earlier
                // overlay dialog.
                modifyThematicOverLayThemeDlg = new ModifyOverlayTheme(MapControl, themeOverlayRange);
                // Applies at once, so the overlay is on the map without the user opening its
                // dialog.
                ApplyModifyThematicOverlayTheme();
                LastThematicOverlayName = areaName;

                // Saved settings and styles are used once; the next overlay starts from the
                // defaults.
                _ThematicOverlaySettings = null;
                // The custom range bounds and legend item lists are not cleared here, so the next
                // build reads them again when the counts match.
                ThematicOverlayBinStyles = null;
                ThematicOverlayOthersBinStyle = null;
                ThematicOverlayInflectionInfo = null;
            }
            catch (Exception ex)
            {
                // The exception goes to the Enterprise Library policy named "ExceptionPolicy";
                // whether the caller sees it depends on that policy's configuration.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// True only when a dialog exists and the user closes it with OK; applying is left to
        /// ApplyModifyThematicOverlayTheme.
        /// </summary>
        public bool ShowModifyOverlayThemeDlg()
        {
            return modifyThematicOverLayThemeDlg != null && modifyThematicOverLayThemeDlg.ShowDialog() == DialogResult.OK;
        }

        public void ApplyModifyThematicOverlayTheme()
        {
            // Needs both the dialog and the layer built by ShowThematicOverlay; otherwise nothing
            // changes.
            if (modifyThematicOverLayThemeDlg == null || ApplyThematicOverlayThemeLayer == null)
            {
                return;
            }
            // Takes back the theme and legend frame that the dialog holds, which may have been
            // changed by the user.
            GetThemeOverlayTheme = modifyThematicOverLayThemeDlg.overlayTheme;
            _OverlayFrameThemeSettings = modifyThematicOverLayThemeDlg.OverlayThemeFrame;
            ApplyThematicOverlayThemeLayer.Enabled = true;
            ApplyThematicOverlay = true;
            IsOverlayThemeOnMap = true;
        }

        /// <summary>
        /// Takes the overlay off the map; with clearSelectedLayer the chosen data layer is
        /// forgotten as well.
        /// </summary>
        public void RemoveThematicOverlayTheme(bool clearSelectedLayer)
        {
            // The theme is detached and the layer disabled, but the layer and its temporary table
            // stay on the map for reuse.
            if (ApplyThematicOverlayThemeLayer != null && themeOverlayRange != null)
            {
                ApplyThematicOverlayThemeLayer.Modifiers.Remove(themeOverlayRange);
                ApplyThematicOverlayThemeLayer.Enabled = false;
            }
            themeOverlayRange = null;
            GetThemeOverlayTheme = null;
            IsOverlayThemeOnMap = false;
            // Without clearSelectedLayer, the dialog survives, so a failed data load keeps the
            // user's choices.
            if (clearSelectedLayer)
            {
                ThematicOverlaySelectedLayer = null;
                modifyThematicOverLayThemeDlg = null;
            }
        }

        /// <summary>
        /// Detaches the theme first, while the layer reference is still known, then drops the layer
        /// and closes its temporary table.
        /// </summary>
        public void RemoveThematicOverlayLayer()
        {
            RemoveThematicOverlayTheme(true);
            RemoveLayer(ConstantHelper.TEMP_MEM_THEMATIC_OVERLAY_LAYERNAME);
            ApplyThematicOverlayThemeLayer = null;
        }

        #endregion

        #region Pie chart

        /// <summary>
        /// Builds the pie chart theme on the areas of the data table (one slice a data column)
        /// with the saved or default settings, and its modify dialog; showDialog marks the pie
        /// dialog as the last one used.
        /// </summary>
        public void ShowPie(string areaName, AreaType areaType, DataTable dataTable, bool showDialog)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            try
            {
                // No message is passed, so a missing pie table records nothing in the map
                // control's message list.
                if (!HasData(dataTable, ThemeType.Pie, null))
                {
                    // Takes the pie off the map; its dialog is kept while ApplyPieTheme is still
                    // true.
                    ReomvePieChart();
                    return;
                }
                // Every column except FIPS_55, State and string columns becomes a slice: a table
                // with FIPS_55, State, Pop and Jobs gives the slices Pop and Jobs.
                string[] columns = dataTable.Columns.OfType<DataColumn>()
                    .Where(column => column.ColumnName != "FIPS_55" && column.ColumnName != "State" && column.DataType != typeof(string))
                    .Select(column => column.ColumnName).ToArray();
                // Source and target names are the same, so each slice keeps its column name in the
                // temporary table.
                FeatureLayer layer = CreateThemeLayer(ConstantHelper.TEMPMEMPIELAYERNAME, areaType, dataTable, columns, columns);
                // The feature layer only holds the data; the pie is drawn by a separate object
                // theme layer built in ApplyModifyPieTheme.
                layer.Enabled = false;

                themePie = new PieTheme(layer.Table, columns);
                // Only pending settings carry angle, direction, orientation, border and graduation
                // details. The defaults set just graduated, half pie and a diameter in pixels.
                if (_PieChartSettings != null)
                {
                    themePie.Graduated = _PieChartSettings.Graduated;
                    themePie.Half = _PieChartSettings.Half;
                    themePie.Size = _PieChartSettings.PaperSize;
                    themePie.DataValueAtSize = _PieChartSettings.DataValueAtSize;
                    themePie.GraduateSizeBy = _PieChartSettings.GraduateSizeBy;
                    themePie.StartAngle = _PieChartSettings.StartAngle;
                    themePie.Clockwise = _PieChartSettings.Clockwise;
                    themePie.Orientation = _PieChartSettings.Orientation;
                    themePie.BorderLineStyle = _PieChartSettings.BorderStyle;
                }
                else if (DefaultPieChartChangeSettings != null)
                {
                    themePie.Graduated = DefaultPieChartChangeSettings.Graduated;
                    themePie.Half = DefaultPieChartChangeSettings.Half;
                    themePie.Size = new PaperSize(DefaultPieChartChangeSettings.Diameter, PaperUnit.Pixel);
                }
                else if (MapControl.DefaultPieChartSettings != null)
                {
                    themePie.Graduated = MapControl.DefaultPieChartSettings.Graduated;
                    themePie.Half = MapControl.DefaultPieChartSettings.HalfPie;
                    themePie.Size = new PaperSize(MapControl.DefaultPieChartSettings.Diameter, PaperUnit.Pixel);
                }
                // Stored legend texts and visibility are applied only when there is one item per
                // slice.
                if (_PieLegendItems != null && _PieLegendItems.Count == themePie.Categories.Count)
                {
                    for (int i = 0; i < themePie.Categories.Count; i++)
                    {
                        themePie.Categories[i].LegendRow.Text = _PieLegendItems[i].ItemText;
                        themePie.Categories[i].LegendRow.Visible = _PieLegendItems[i].Visible;
                    }
                }

                ApplyPieThemeTable = layer.Table;
                modifyPieThemeDlg = new ModifyPieTheme(MapControl, themePie);
                // A stored legend frame is passed into the new dialog, together with its template
                // flag.
                if (_PieFrameThemeSettings != null)
                {
                    modifyPieThemeDlg.RestoreLegendsFrameThemeSettings(_PieFrameThemeSettings, _PieFrameThemeSettings.UseAsTemplate);
                }
                // The pie is prepared but not yet drawn; ApplyModifyPieTheme adds it to the map.
                ApplyPieTheme = true;
                ApplyPieThemeName = areaName;
                IsLastPieThemeDlgOpen = showDialog;
                // Only the chart settings are used once; the legend items and frame stay set for
                // the next build.
                _PieChartSettings = null;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// With show, opens the pie dialog and tells whether the user applied it; without, puts the
        /// dialog's settings on the pie theme.
        /// </summary>
        public bool ShowModifyPieThemeDlg(bool show)
        {
            if (modifyPieThemeDlg == null || themePie == null)
            {
                return false;
            }
            // When show is false the dialog's settings are applied without the user seeing it, and
            // the result is true.
            modifyPieThemeDlg.ShowPieChartDialog(show);
            return !show || modifyPieThemeDlg.DialogResult == DialogResult.OK;
        }

        /// <summary>
        /// Puts the pie theme on the map as the "PieTheme" layer, in place of any earlier one.
        /// </summary>
        public void ApplyModifyPieTheme()
        {
            if (themePie == null || MapControl == null)
            {
                return;
            }
            // Any earlier pie layer is removed first, and its table closed, so the map holds at
            // most one layer under this alias.
            RemoveLayer(ConstantHelper.PIETHEMEALIASFOROBJECTLAYER);
            ApplyPieThemelayer = new ObjectThemeLayer(ConstantHelper.PIETHEMEALIASFOROBJECTLAYER, ConstantHelper.PIETHEMEALIASFOROBJECTLAYER, themePie);
            // Inserted at index 0, the front of the map's layer list.
            MapControl.Map.Map.Layers.Insert(0, ApplyPieThemelayer);
            if (modifyPieThemeDlg != null)
            {
                // Keeps the dialog's legend frame so SaveAllThemes can store it.
                _PieFrameThemeSettings = modifyPieThemeDlg.PieThemeFrame;
            }
            IsPieChartThemeOnMap = true;
            LastPieThemeName = ApplyPieThemeName;
        }

        /// <summary>
        /// Takes the pie chart off the map; its data table stays.
        /// </summary>
        public void ReomvePieChart()
        {
            // Drops the drawn pie layer and closes any table under that alias; the temporary data
            // table keeps its own alias and stays.
            RemoveLayer(ConstantHelper.PIETHEMEALIASFOROBJECTLAYER);
            ApplyPieThemelayer = null;
            IsPieChartThemeOnMap = false;
            // The dialog is kept while a pie is still meant to be applied, so the same pie can be
            // shown again with its settings.
            if (!ApplyPieTheme)
            {
                modifyPieThemeDlg = null;
            }
        }

        public void RemovePieChartLayer()
        {
            // Cleared before the call below so that ReomvePieChart also drops the dialog.
            ApplyPieTheme = false;
            ReomvePieChart();
            RemoveLayer(ConstantHelper.TEMPMEMPIELAYERNAME);
            ApplyPieThemeTable = null;
        }

        /// <summary>
        /// The names of the pie's data layers, separated by commas.
        /// </summary>
        public string GetPieCoulmn()
        {
            // Joins the names with a comma and a space, for example "Pop, Jobs".
            return string.Join(", ", GetPieCoulmn(false));
        }

        /// <summary>
        /// The names of the pie's data layers in slice order; slicesOnly leaves out a "Current
        /// File: Active Filter" without an expression, which makes no slice.
        /// </summary>
        public string[] GetPieCoulmn(bool slicesOnly)
        {
            // Names come in the order PieColumnsInformation yields them. Only with slicesOnly is a
            // "Current File: Active Filter" entry with an empty or null aggregate expression
            // skipped.
            return PieColumnsInformation.Values
                .Where(column => !slicesOnly || !(column.VarName == "Current File: Active Filter" && string.IsNullOrEmpty(column.AggregateExpr)))
                .Select(column => column.VarName).ToArray();
        }

        #endregion

        #region Dot density

        /// <summary>
        /// Builds the dot density theme on the areas of the data table with the saved or default
        /// settings, and its modify dialog; showDialog marks the dot density dialog as the last one
        /// used.
        /// </summary>
        public void ShowDotDensity(string areaName, AreaType areaType, DataTable dataTable, bool showDialog)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            try
            {
                // Without data, the dot density theme is taken off but the chosen data layer and
                // dialog are kept, and the message is recorded once for this theme type.
                if (!HasData(dataTable, ThemeType.Dot, "Dot Density data is not available for the specified map."))
                {
                    RemoveDotDensityTheme(false);
                    return;
                }
                // Like the overlay, Fld68 is copied as MapData, but into a temporary table of its
                // own.
                FeatureLayer layer = CreateThemeLayer(ConstantHelper.TEMPMEMDOTDENSITYLAYERNAME, areaType, dataTable, new[] { "Fld68" }, new[] { "MapData" });
                // Clearing the modifiers keeps an earlier dot density theme on the reused layer
                // from drawing twice.
                layer.Modifiers.Clear();
                dotDensityTheme = new DotDensityTheme(layer.Table, "MapData");
                // Pending settings win over the changed defaults, which win over the configured
                // defaults.
                if (_DotDensitySettings != null)
                {
                    dotDensityTheme.DotColor = _DotDensitySettings.DotColor;
                    dotDensityTheme.DotSize = _DotDensitySettings.DotSize;
                    dotDensityTheme.ValuePerDot = _DotDensitySettings.ValuePerDot;
                }
                else if (DefaultDotDensityChangeSetting != null)
                {
                    dotDensityTheme.DotColor = DefaultDotDensityChangeSetting.DotColor;
                    dotDensityTheme.DotSize = DefaultDotDensityChangeSetting.DotSize;
                    dotDensityTheme.ValuePerDot = DefaultDotDensityChangeSetting.ValuePerDot;
                }
                else if (MapControl.DefaultDotDensitySettings != null)
                {
                    // The configured colour is an "r,g,b" string. The dot size name is matched
                    // ignoring case, and a name that does not parse leaves the theme's own size.
                    // MaxDots is used as the value per dot.
                    dotDensityTheme.DotColor = ToColor(MapControl.DefaultDotDensitySettings.DotColor);
                    DotDensitySize dotSize;
                    if (Enum.TryParse(MapControl.DefaultDotDensitySettings.DotSize, true, out dotSize))
                    {
                        dotDensityTheme.DotSize = dotSize;
                    }
                    dotDensityTheme.ValuePerDot = MapControl.DefaultDotDensitySettings.MaxDots;
                }

                layer.Modifiers.Append(dotDensityTheme);
                ApplyDotDensityThemeLayer = layer;
                // The dialog gets the three legend fonts as they stand, null when none were
                // restored.
                modifyDotDensityThemeDlg = new ModifyDotDensityThemeDlg(MapControl.Map.Map, dotDensityTheme, TitleStyle, SubTitleStyle, RowTextStyle);
                if (_DotDensityFrameThemeSettings != null)
                {
                    // A stored legend frame is handed to the new dialog, together with its
                    // template flag.
                    modifyDotDensityThemeDlg.RestoreLegendsFrameThemeSettings(_DotDensityFrameThemeSettings, _DotDensityFrameThemeSettings.UseAsTemplate);
                }
                ApplyDotDensityName = areaName;
                IsLastDotDensityThemeDlgOpen = showDialog;
                // When showDialog is false and changed defaults exist, this call overwrites
                // colour, size and value per dot with them, so pending settings only last when
                // showDialog is true or no changed defaults are set.
                ApplyModifyDotDensityTheme(showDialog);
                _DotDensitySettings = null;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// True only when a dialog exists and its ShowDotDensityDialog call returns true.
        /// </summary>
        public bool ShowModifyDotDensityThemeDlg()
        {
            return modifyDotDensityThemeDlg != null && modifyDotDensityThemeDlg.ShowDotDensityDialog();
        }

        /// <summary>
        /// Shows the dot density theme on the map: fromDialog keeps the settings of the modify
        /// dialog, otherwise the changed default settings are applied.
        /// </summary>
        public void ApplyModifyDotDensityTheme(bool fromDialog)
        {
            // Needs both the theme and the layer built by ShowDotDensity.
            if (dotDensityTheme == null || ApplyDotDensityThemeLayer == null)
            {
                return;
            }
            // Only calls that do not come from the dialog take the changed defaults; a dialog call
            // keeps what the user set.
            if (!fromDialog && DefaultDotDensityChangeSetting != null)
            {
                dotDensityTheme.DotColor = DefaultDotDensityChangeSetting.DotColor;
                dotDensityTheme.DotSize = DefaultDotDensityChangeSetting.DotSize;
                dotDensityTheme.ValuePerDot = DefaultDotDensityChangeSetting.ValuePerDot;
            }
            // Keeps the dialog's legend frame for SaveAllThemes, but only when the dialog has one.
            if (modifyDotDensityThemeDlg != null && modifyDotDensityThemeDlg.DotDensityFrameThemeSettings != null)
            {
                _DotDensityFrameThemeSettings = modifyDotDensityThemeDlg.DotDensityFrameThemeSettings;
            }
            // Enabling the layer draws the theme already attached in ShowDotDensity.
            ApplyDotDensityThemeLayer.Enabled = true;
            ApplyDotDensity = true;
            IsDotDensityThemeOnMap = true;
            LastDotDensityName = ApplyDotDensityName;
        }

        /// <summary>
        /// Takes the dot density theme off the map; with clearSelectedLayer the chosen data layer
        /// is forgotten as well.
        /// </summary>
        public void RemoveDotDensityTheme(bool clearSelectedLayer)
        {
            // Looks the layer up on the map by its alias rather than through
            // ApplyDotDensityThemeLayer, and gives null when there is no map control.
            FeatureLayer layer = MapControl == null ? null : MapControl.Map.Map.Layers[ConstantHelper.TEMPMEMDOTDENSITYLAYERNAME] as FeatureLayer;
            if (layer != null)
            {
                if (dotDensityTheme != null)
                {
                    layer.Modifiers.Remove(dotDensityTheme);
                }
                // The layer is disabled but stays on the map with its table.
                layer.Enabled = false;
            }
            dotDensityTheme = null;
            IsDotDensityThemeOnMap = false;
            if (clearSelectedLayer)
            {
                DotDensitySelectedLayer = null;
                modifyDotDensityThemeDlg = null;
            }
        }

        /// <summary>
        /// Detaches the theme and forgets the choices, then drops the layer and closes its
        /// temporary table.
        /// </summary>
        public void RemoveDotDensityLayer()
        {
            RemoveDotDensityTheme(true);
            RemoveLayer(ConstantHelper.TEMPMEMDOTDENSITYLAYERNAME);
            ApplyDotDensityThemeLayer = null;
        }

        #endregion

        #region Theme layers

        /// <summary>
        /// False, with the message kept for the map control, when the query gave no table, an
        /// error or no rows.
        /// </summary>
        private bool HasData(DataTable dataTable, ThemeType themeType, string message)
        {
            // A table with rows still fails when its only column is captioned "Error": the query
            // reports failure that way.
            if (dataTable != null && dataTable.Rows.Count > 0 && !(dataTable.Columns.Count == 1 && dataTable.Columns[0].Caption == "Error"))
            {
                return true;
            }
            // Only the first message per theme type is kept, keyed by the enum's integer value,
            // and a null message records nothing. MapControl must not be null when the data is
            // missing.
            if (message != null && MapControl.thematicsNotFoundMessage != null && !MapControl.thematicsNotFoundMessage.ContainsKey((int)themeType))
            {
                MapControl.thematicsNotFoundMessage.Add((int)themeType, message);
            }
            return false;
        }

        /// <summary>
        /// Fills the table tableAlias with the areas of the data table joined to the boundary
        /// layer of the area type by FIPS_55 (and State for MSAs), each sourceColumns[i] of the
        /// data kept as targetColumns[i], and returns its layer, added to the map when it was not
        /// on it.
        /// </summary>
        private FeatureLayer CreateThemeLayer(string tableAlias, AreaType areaType, DataTable dataTable, string[] sourceColumns, string[] targetColumns)
        {
            bool closeTable;
            // closeTable from CreateMemoryTable decides below whether a new layer is built over
            // the table.
            Table table = CreateMemoryTable(tableAlias, targetColumns, out closeTable);
            // The boundary layer is chosen by the area type together with the map control's census
            // and activity years.
            string layerAlias = GetLayerAlias(areaType, MapControl.DefaultCensusYear, MapControl.DefaultActivityYear);

            // Closes any table left under the "adoDataTable" alias, so the new wrapper can be
            // opened under it.
            Session.Current.Catalog.CloseTable("adoDataTable");
            // Wraps the DataTable as a MapInfo table through ADO.NET, so it can be joined in
            // MapInfo SQL.
            TableInfoAdoNet adoDataTable = new TableInfoAdoNet("adoDataTable");
            adoDataTable.ReadOnly = false;
            adoDataTable.DataTable = dataTable;
            Session.Current.Catalog.OpenTable(adoDataTable);

            // With Fld68 copied as MapData the query reads: SELECT adoDataTable.FIPS_55
            // Name,adoDataTable.Fld68 MapData,<layer>.Obj,<layer>.Mi_Style FROM
            // adoDataTable,<layer> where <layer>.FIPS_55 = adoDataTable.FIPS_55. targetColumns
            // needs at least as many entries as sourceColumns.
            string select = "SELECT " + adoDataTable.Alias + ".FIPS_55 Name";
            for (int i = 0; i < sourceColumns.Length; i++)
            {
                select += "," + adoDataTable.Alias + "." + sourceColumns[i] + " " + targetColumns[i];
            }
            select += "," + layerAlias + ".Obj," + layerAlias + ".Mi_Style FROM " + adoDataTable.Alias + "," + layerAlias
                + " where " + layerAlias + ".FIPS_55 = " + adoDataTable.Alias + ".FIPS_55";
            // FIPS_55 alone is not enough to match an MSA, so State must match as well; rows with
            // no matching boundary are left out of the join.
            if (areaType == AreaType.MSA)
            {
                select += " and " + layerAlias + ".State=" + adoDataTable.Alias + ".State";
            }

            MIConnection connection = new MIConnection();
            connection.Open();
            MICommand command = connection.CreateCommand();
            command.CommandText = select;
            IResultSetFeatureCollection features = command.ExecuteFeatureCollection();
            // The joined rows, with their geometry and style, are inserted into the memory table
            // before the command and connection are closed.
            table.InsertFeatures(features);
            features.Close();
            command.Dispose();
            connection.Close();
            // The ADO.NET wrapper is closed once the data is copied; the memory table keeps the
            // rows.
            Session.Current.Catalog.CloseTable(adoDataTable.Alias);

            FeatureLayer layer = MapControl.Map.Map.Layers[tableAlias] as FeatureLayer;
            // A new layer is built and put at the front of the map when closeTable is true or no
            // layer with this alias exists; otherwise the existing layer is returned as it is.
            if (closeTable || layer == null)
            {
                layer = new FeatureLayer(table);
                MapControl.Map.Map.Layers.Insert(0, layer);
            }
            return layer;
        }

        /// <summary>
        /// Removes the layer of this alias from the map and closes its table.
        /// </summary>
        private void RemoveLayer(string alias)
        {
            if (MapControl == null)
            {
                return;
            }
            // The layer and the table are handled separately, so the table is closed even when no
            // layer of that alias is on the map.
            IMapLayer layer = MapControl.Map.Map.Layers[alias];
            if (layer != null)
            {
                MapControl.Map.Map.Layers.Remove(layer);
            }
            Table table = Session.Current.Catalog.GetTable(alias);
            if (table != null)
            {
                table.Close();
            }
        }

        /// <summary>
        /// The label caption of the boundary layer, or null when it is not labelled.
        /// </summary>
        public string GetLabelCaption(string layerAlias)
        {
            // Reads the caption from the label source of the "Labels" layer that has the same
            // alias.
            LabelSource source = FindLabelSource(layerAlias);
            return source == null ? null : source.DefaultLabelProperties.Caption;
        }

        /// <summary>
        /// Labels the layer toAlias as the layer fromAlias is labelled, with the column caption.
        /// </summary>
        public void CopyLabelSources(string fromAlias, string toAlias, string caption)
        {
            // Needs the source's labels, a "Labels" layer and an open table for toAlias; if any is
            // missing, nothing changes.
            LabelSource from = FindLabelSource(fromAlias);
            LabelLayer labelLayer = MapControl.Map.Map.Layers["Labels"] as LabelLayer;
            Table table = Session.Current.Catalog.GetTable(toAlias);
            if (from == null || labelLayer == null || table == null)
            {
                return;
            }
            // An existing label source for the target is replaced, not duplicated.
            if (labelLayer.Sources[toAlias] != null)
            {
                labelLayer.Sources.Remove(labelLayer.Sources[toAlias]);
            }
            LabelSource to = new LabelSource(table, toAlias);
            to.DefaultLabelProperties.Caption = caption;
            // The new labels take the source's style, visibility and enabled state, but the given
            // caption.
            to.DefaultLabelProperties.Style = from.DefaultLabelProperties.Style;
            to.DefaultLabelProperties.Visibility.Enabled = from.DefaultLabelProperties.Visibility.Enabled;
            to.Enabled = from.Enabled;
            labelLayer.Sources.Append(to);
        }

        private LabelSource FindLabelSource(string layerAlias)
        {
            // Returns null when the map has no "Labels" label layer or no source for that alias.
            LabelLayer labelLayer = MapControl.Map.Map.Layers["Labels"] as LabelLayer;
            return labelLayer == null ? null : labelLayer.Sources[layerAlias];
        }

        /// <summary>
        /// The control of that name on a dialog, at any depth, or null.
        /// </summary>
        public Control FindControl(Control container, string key)
        {
            // Searches every nested child; when several controls share the name, the first found
            // is returned.
            Control[] found = container.Controls.Find(key, true);
            return found.Length > 0 ? found[0] : null;
        }

        #endregion

        #region Saving with a map

        /// <summary>
        /// Saves every theme on the map with the saved map; the Restore methods read them back.
        /// </summary>
        public void SaveAllThemes(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            // The range theme from the dialog is preferred; themaeRange is used only when GetTheme
            // is null.
            RangedTheme range = GetTheme ?? themaeRange;
            if (range != null)
            {
                SaveSerialized(savedMapID, MapsThemeKeys.RangeThemeSettings, GetRangeSettings(range));
                // Bin styles are keyed by their index as text ("0", "1", ...), and the extra bin
                // by "AllOthers".
                for (int i = 0; i < range.Bins.Count; i++)
                {
                    SaveAreaStyle(savedMapID, range.Bins[i].Style.AreaStyle, MapsThemeKeys.RangeThemeStyle, i.ToString());
                }
                SaveAreaStyle(savedMapID, range.AllOthersBin.Style.AreaStyle, MapsThemeKeys.RangeThemeStyle, "AllOthers");
                SaveInflectionInfo(savedMapID, range, MapsThemeKeys.RangeThemeInflection);
                SaveSerialized(savedMapID, MapsThemeKeys.RangeThemeCustomRanges, GetCustomRanges(range));
                SaveFrame(savedMapID, MapsThemeKeys.RangeThemeFrame, _RangeFrameThemeSettings);
            }
            // Legend items are saved whether or not a range theme exists.
            SaveRangeLegendItemSettings(savedMapID);

            // The overlay helpers are called whether or not an overlay exists; only the custom
            // ranges and frame below need one.
            SaveThematicOverlaySettings(savedMapID);
            SaveThematicOverlaySelectedLayer(savedMapID);
            SaveThematicOverlayStyles(savedMapID);
            SaveOverlayLegendItemSettings(savedMapID);
            if (themeOverlayRange != null)
            {
                // GetCustomRanges gives null for other distributions, and SaveSerialized then
                // stores nothing.
                SaveSerialized(savedMapID, MapsThemeKeys.ThematicOverlayCustomRanges, GetCustomRanges(themeOverlayRange));
                SaveFrame(savedMapID, MapsThemeKeys.ThematicOverlayFrame, _OverlayFrameThemeSettings);
            }

            SavePieChartSettings(savedMapID);
            SavePieColumnInformation(savedMapID);
            SaveThemePieFillStyle(savedMapID);
            SavePieLegendItemSettings(savedMapID);
            if (themePie != null)
            {
                SaveFrame(savedMapID, MapsThemeKeys.PieThemeFrame, _PieFrameThemeSettings);
                if (modifyPieThemeDlg != null)
                {
                    // The flag is stored as the text "True" or "False".
                    SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(modifyPieThemeDlg.IsCustomDisplay.ToString(), savedMapID, MapsThemeKeys.PieThemeIsCustomDisplay, "");
                }
            }

            SaveDotDensitySettings(savedMapID);
            SaveDotDensitySelectedLayer(savedMapID);
            if (dotDensityTheme != null)
            {
                SaveDotDensityStyle(TitleStyle, savedMapID, MapsThemeKeys.DotDensityTitleStyle);
                SaveDotDensityStyle(SubTitleStyle, savedMapID, MapsThemeKeys.DotDensitySubTitleStyle);
                SaveDotDensityStyle(RowTextStyle, savedMapID, MapsThemeKeys.DotDensityRowTextStyle);
                SaveFrame(savedMapID, MapsThemeKeys.DotDensityFrame, _DotDensityFrameThemeSettings);
                if (modifyDotDensityThemeDlg != null)
                {
                    // The base dot value and custom display flag are stored as their ToString
                    // text.
                    SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(modifyDotDensityThemeDlg.BaseDotValues.ToString(), savedMapID, MapsThemeKeys.DotDensityBaseDotValue, "");
                    SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(modifyDotDensityThemeDlg.IsCustomDisplay.ToString(), savedMapID, MapsThemeKeys.DotDensityIsCustomDisplay, "");
                }
            }
        }

        private RangeThemeChangeSettings GetRangeSettings(RangedTheme range)
        {
            RangeThemeChangeSettings settings = new RangeThemeChangeSettings();
            settings.CreateRangedTheme = true;
            // The engine name written here, for example "EqualCount", is read back by
            // ParseDistributionMethod through Enum.TryParse.
            settings.DistributionMethod = range.Distribution.ToString();
            // The number of ranges saved is the number of bins the engine actually built.
            settings.NumRanges = range.Bins.Count;
            settings.AllowEmptyRanges = range.AllowEmptyRanges;
            settings.Rounding = range.Rounding;
            settings.RoundBy = (decimal)range.RoundBy;
            // Stored as the enum name, which ShowThematicOverlay parses back with Enum.TryParse.
            settings.SpreadBy = range.SpreadBy.ToString();
            return settings;
        }

        /// <summary>
        /// The bin bounds of a theme with custom ranges, null for any other distribution.
        /// </summary>
        private static List<LegacyCustomRange> GetCustomRanges(RangedTheme range)
        {
            if (range.Distribution != DistributionMethod.CustomRanges)
            {
                return null;
            }
            return range.Bins.Select(bin => new LegacyCustomRange { Min = Convert.ToDouble(bin.Min), Max = Convert.ToDouble(bin.Max) }).ToList();
        }

        private void SaveFrame(int savedMapID, MapsThemeKeys themeKey, LegendsFrameThemeSettings frame)
        {
            // Without a frame there is nothing to store.
            if (frame == null)
            {
                return;
            }
            LegendsFrameThemeSettingsSerializable serializable = new LegendsFrameThemeSettingsSerializable();
            serializable.Title = frame.Title;
            serializable.SubTitle = frame.SubTitle;
            serializable.TitleStyle = frame.TitleStyle;
            serializable.SubTitleStyle = frame.SubTitleStyle;
            serializable.RowTextStyle = frame.RowTextStyle;
            // The fore and back colours of each style are also stored in separate fields; a null
            // style leaves those fields unset.
            if (frame.TitleStyle != null)
            {
                serializable.TitleStyleForeColor = frame.TitleStyle.ForeColor;
                serializable.TitleStyleBackColor = frame.TitleStyle.BackColor;
            }
            if (frame.SubTitleStyle != null)
            {
                serializable.SubTitleStyleForeColor = frame.SubTitleStyle.ForeColor;
                serializable.SubTitleStyleBackColor = frame.SubTitleStyle.BackColor;
            }
            if (frame.RowTextStyle != null)
            {
                serializable.RowTextStyleForeColor = frame.RowTextStyle.ForeColor;
                serializable.RowTextStyleBackColor = frame.RowTextStyle.BackColor;
            }
            serializable.Assending = frame.Assending;
            serializable.RangeLabel = frame.RangeLabel;
            serializable.ShowRangeLabel = frame.ShowRangeLabel;
            serializable.ShowLegendLabelString = frame.ShowLegendLabelString;
            serializable.ShowRangeCount = frame.ShowRangeCount;
            serializable.ShowEmptyRanges = frame.ShowEmptyRanges;
            serializable.Border = frame.Border;
            // Border pattern, width and colour are stored only for a SimpleLineStyle; any other
            // border style leaves them unset.
            SimpleLineStyle border = frame.BorderStyle as SimpleLineStyle;
            if (border != null)
            {
                serializable.BorderStylePattern = border.Pattern;
                serializable.BorderStyleWidth = border.Width.Value;
                serializable.BorderStyleColor = border.Color;
            }
            SaveSerialized(savedMapID, themeKey, serializable);
        }

        /// <summary>
        /// Stores the value as XML under the key; a null value stores nothing.
        /// </summary>
        private void SaveSerialized(int savedMapID, MapsThemeKeys themeKey, object value)
        {
            // A null value stores nothing, which is how optional parts such as non-custom ranges
            // are skipped.
            if (value == null)
            {
                return;
            }
            using (MemoryStream stream = new MemoryStream())
            {
                // The serializer is built for the runtime type of the value, so that type must be
                // XML-serializable, that is public with a parameterless constructor.
                new XmlSerializer(value.GetType()).Serialize(stream, value);
                // The XML bytes are turned into a string by MapState.UTF8ByteArrayToString and
                // written as one settings row for this map and key.
                SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(MapState.UTF8ByteArrayToString(stream.ToArray()), savedMapID, themeKey, "");
            }
        }

        #endregion
    }
}
