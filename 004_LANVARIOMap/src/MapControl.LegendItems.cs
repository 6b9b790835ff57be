/*
 * Turns the bins of a ranged map theme into pipe-delimited legend row strings and draws them as a
 * custom legend frame; it also adds a scale bar and a legend refresh that runs on the UI thread.
 * ThemeListItem reads RangeThemeFrame and OverlayThemeListItem reads OverlayThemeFrame, and each
 * returns one string per listed bin in the shape "text|count|index", or "text|count|index|percent"
 * when the text is a padded "min to max" range. The two CountDecimalDigits helpers choose how many
 * decimals a bound keeps. ShowLegend calls ThemeListItem, splits each string on '|', uses the
 * count to drop empty bins and the index to fetch that bin's area style, then replaces any older
 * range frame in legendControl and also renders the new frame into a bitmap for the side legend.
 * The legend methods read shared settings from ThemeManager.Instance, so its theme, layer and
 * frames must be set before they run.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using MapInfo.Windows.Controls;
using MapInfo.Mapping;
using MapInfo.Mapping.Thematics;
using MapInfo.Data;
using MapInfo.Mapping.Legends;
using MapInfo.Styles;
using MapInfo.Geometry;
using LANVARIO.Map.Manager;
using LANVARIO.Map.Controls;
using MapInfo.Engine;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Point = System.Drawing.Point;
using Rectangle = System.Drawing.Rectangle;

namespace LANVARIO.Map
{
    public partial class MapControl : UserControl
    {
        #region Legend
        /// <summary>
        /// Builds the legend strings for the range theme in one of two modes, picked by
        /// RangeThemeFrame.ShowRangeLabel: with labels, each visible bin's text is the frame's own
        /// Bin label; otherwise it is the bin's min and max padded into columns. In every row the
        /// text is field 0, the record count field 1 and the bin index field 2, which ShowLegend
        /// relies on when it splits on '|'. Skipped bins produce no string, so list positions need
        /// not match bin indexes.
        /// </summary>
        public List<string> ThemeListItem(bool bRecomputeBins, IModifierTheme _theme)
        {
            // Sum of RecordCount over all bins; only the min/max path fills it, as the denominator
            // for each bin's percentage.
            int iTotalCount = 0;
            List<string> listRangeThemeDist = new List<string>();
            // Numeric bounds of the current bin, set only when its Min is not a Date, Time or
            // DateTime; every min/max row format below reads them.
            double dItemMin = 0;
            double dItemMax = 0;

            if (ThemeManager.Instance.RangeThemeFrame.ShowRangeLabel)
            {
                if (ThemeManager.Instance.RangeThemeFrame != null && ThemeManager.Instance.RangeThemeFrame.Bin != null)
                {
                    // The loop runs over the frame's labels but reads _theme.Bins at the same
                    // index, so the theme must have at least as many bins as the frame has labels.
                    for (int iLegendData = 0; iLegendData < ThemeManager.Instance.RangeThemeFrame.Bin.Count; iLegendData++)
                    {
                        ModifierThemeBin oModThemeBin = _theme.Bins[iLegendData];

                        if (ThemeManager.Instance.RangeThemeFrame.ShowRangeCount)
                        {
                            // Both sort directions build the same string here; ShowLegend reverses
                            // the finished list for descending order.
                            if (ThemeManager.Instance.RangeThemeFrame.Assending == false)
                            {

                                // Only bins whose legend row is visible get a string. The ,-10
                                // alignment pads the label to at least 10 characters; the 0,0
                                // format has no effect because the label is already a string.
                                if (oModThemeBin.LegendRow.Visible)
                                {
                                    // This row has four fields: "text(count) |count|index".
                                    listRangeThemeDist.Add(string.Format(" {0,-10:0,0}({1}) |{2}|{3}", ThemeManager.Instance.RangeThemeFrame.Bin[iLegendData].ToString(),
                                                       oModThemeBin.RecordCount.ToString(), oModThemeBin.RecordCount.ToString(), iLegendData.ToString()));

                                }
                            }
                            else
                            {
                                if (oModThemeBin.LegendRow.Visible)
                                {
                                    listRangeThemeDist.Add(string.Format(" {0,-10:0,0}({1}) |{2}|{3}", ThemeManager.Instance.RangeThemeFrame.Bin[iLegendData].ToString(),
                                                        oModThemeBin.RecordCount.ToString(), oModThemeBin.RecordCount.ToString(), iLegendData.ToString()));

                                }

                            }
                        }
                        else
                        {
                            if (ThemeManager.Instance.RangeThemeFrame.Assending == false)
                            {

                                if (oModThemeBin.LegendRow.Visible)
                                {
                                    // Without counts the label stands alone as "
                                    // label|count|index", which still splits into three fields.
                                    listRangeThemeDist.Add(string.Format(" {0,-10:0,0}|{1}|{2}", ThemeManager.Instance.RangeThemeFrame.Bin[iLegendData].ToString(),
                                                       oModThemeBin.RecordCount.ToString(), iLegendData.ToString()));

                                }
                            }
                            else
                            {
                                if (oModThemeBin.LegendRow.Visible)
                                {
                                    listRangeThemeDist.Add(string.Format(" {0,-10:0,0}|{1}|{2}", ThemeManager.Instance.RangeThemeFrame.Bin[iLegendData].ToString(),
                                                        oModThemeBin.RecordCount.ToString(), iLegendData.ToString()));

                                }

                            }
                        }
                    }
                }
            }
            else
            {
                // First pass totals the records so the second pass can express each bin as a share
                // of them.
                for (int iLegendData = 0; iLegendData < _theme.Bins.Count; iLegendData++)
                {
                    ModifierThemeBin oModThemeBin = _theme.Bins[iLegendData];
                    iTotalCount += oModThemeBin.RecordCount;
                }

                for (int iLegendData = 0; iLegendData < _theme.Bins.Count; iLegendData++)
                {
                    // These start empty for each bin; numeric bins overwrite them with formatted
                    // text further down.
                    string ItemMin = string.Empty;
                    string ItemMax = string.Empty;

                    ModifierThemeBin oModThemeBin = _theme.Bins[iLegendData];
                    // Date, Time and DateTime bounds are kept as text; any other bound takes the
                    // double path below.
                    if (oModThemeBin.Min is Date)
                    {
                        Date rangeitemmin = (Date)oModThemeBin.Min;
                        Date rangeitemmax = (Date)oModThemeBin.Max;

                        ItemMin = rangeitemmin.ToString();
                        ItemMax = rangeitemmax.ToString();
                    }
                    else if (oModThemeBin.Min is Time)
                    {
                        Time rangeitemmin = (Time)oModThemeBin.Min;
                        Time rangeitemmax = (Time)oModThemeBin.Max;

                        ItemMin = rangeitemmin.ToString();
                        ItemMax = rangeitemmax.ToString();
                    }
                    else if (oModThemeBin.Min is System.DateTime)
                    {
                        System.DateTime rangeitemmin = (System.DateTime)oModThemeBin.Min;
                        System.DateTime rangeitemmax = (System.DateTime)oModThemeBin.Max;

                        ItemMin = rangeitemmin.ToString();
                        ItemMax = rangeitemmax.ToString();

                    }
                    else
                    {
                        // Unboxing with (double) needs a boxed double; a bound boxed as another
                        // type, such as int, throws InvalidCastException here.
                        dItemMin = ((double)oModThemeBin.Min);
                        dItemMax= ((double)oModThemeBin.Max);
                    }

                    // Whole-number percentage, e.g. 37 of 120 records gives 30.83, stored as 31.
                    // Math.Round uses banker's rounding by default, so 12.5 becomes 12. If every
                    // bin is empty the division is 0/0 and the value is NaN.
                    double binpercent = Math.Round((double)oModThemeBin.RecordCount / (double)iTotalCount * 100);

                    if (ThemeManager.Instance.RangeThemeFrame != null && ThemeManager.Instance.RangeThemeFrame.ShowRangeLabel && oModThemeBin.LegendRow.Visible)
                    {
                        listRangeThemeDist.Add(string.Format(" {0,-10:0,0}({1}) |{2}|{3}|{4}", ThemeManager.Instance.RangeThemeFrame.Bin[iLegendData].ToString(),
                                                oModThemeBin.RecordCount.ToString(), oModThemeBin.RecordCount.ToString(), iLegendData.ToString(), binpercent.ToString()));
                    }
                    else if (((RangedTheme)_theme).Rounding == false)
                    {
                        if (oModThemeBin.LegendRow.Visible)
                        {
                            // maxlengtharray becomes the longest G29 rendering of any bin's Max
                            // and sets the column widths so rows line up; e.g. maxima 10, 250.75
                            // and 9 give lengths 2, 6 and 1, so the result is 6. Each Max must
                            // print as text that decimal.Parse accepts.
                            int maxlengtharray = 0;
                            for (int iArrLegendData = 0; iArrLegendData < _theme.Bins.Count; iArrLegendData++)
                            {
                                if (maxlengtharray <= (string.Format("{0:G29}", decimal.Parse(_theme.Bins[iArrLegendData].Max.ToString())).Length))
                                {
                                    maxlengtharray = (string.Format("{0:G29}", decimal.Parse(_theme.Bins[iArrLegendData].Max.ToString())).Length);
                                }
                            }

                            string strformat = string.Empty;
                            // G29 prints a decimal with up to 29 significant digits and no
                            // trailing zeros, e.g. 2.50 becomes "2.5". decimal.Parse with its
                            // default number style rejects exponent text such as "1E+20", so a
                            // bound that double prints that way throws FormatException on this
                            // path.
                            ItemMin = string.Format("{0:G29}", decimal.Parse(dItemMin.ToString()));
                            ItemMax = string.Format("{0:G29}", decimal.Parse(dItemMax.ToString()));

                            // The min column is left-aligned to 2*maxlengtharray + 10 -
                            // ItemMin.Length characters, one fewer when ItemMin is a single
                            // character and ItemMax has a decimal point followed by a digit; the
                            // max column is right-aligned to maxlengtharray + 10. Example:
                            // maxlengtharray 6, ItemMin "0" and ItemMax "12.5" give widths 20 and
                            // 16.
                            if (ItemMin.Length == 1)
                            {
                                if (ItemMax.IndexOf('.') > -1 && ItemMax.Substring(ItemMax.IndexOf('.')).Length >= 2)
                                {
                                    // The :0:00.00 part after each alignment is ignored, since
                                    // both arguments are strings and string.Format applies format
                                    // strings only to IFormattable values; only the widths shape
                                    // the text.
                                    strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length - 1).ToString() + ":0:00.00}to{1," + (maxlengtharray + 10).ToString() + ":0:00.00} ({2}) |{3}|{4}|{5}";
                                }
                                else
                                {
                                    strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length).ToString() + ":0:00.00}to{1," + (maxlengtharray + 10).ToString() + ":0:00.00} ({2}) |{3}|{4}|{5}";
                                }
                            }
                            else
                            {
                                strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length).ToString() + ":0:00.00}to{1," + (maxlengtharray + 10).ToString() + ":0:00.00} ({2}) |{3}|{4}|{5}";
                            }

                            // Fields after splitting on '|': text ending in "(count)", count,
                            // index and percent.
                            listRangeThemeDist.Add(string.Format(strformat, ItemMin, ItemMax, oModThemeBin.RecordCount.ToString(),
                                                                    oModThemeBin.RecordCount.ToString(), iLegendData.ToString(), binpercent.ToString()));
                        }
                    }
                    else if (ThemeManager.Instance.RangeThemeFrame != null && ThemeManager.Instance.RangeThemeFrame.ShowRangeCount && oModThemeBin.LegendRow.Visible)
                    {
                        if ((_theme as RangedTheme).AllowEmptyRanges || oModThemeBin.RecordCount > 0)
                        {
                            // A double that prints with an exponent, such as 1E+20, cannot go
                            // through decimal.Parse, so its raw text is used with fixed widths: 17
                            // and 15 when the min is negative, otherwise 12 and 13.
                            if (dItemMax.ToString().Contains('E'))
                            {
                                ItemMin = dItemMin.ToString();
                                ItemMax = dItemMax.ToString();
                                if (Convert.ToDouble(ItemMin) < 0)
                                {
                                    listRangeThemeDist.Add(string.Format(" {0,-17:0,0}to{1,15:0,0}   ({2}) |{3}|{4}|{5}", ItemMin, ItemMax, oModThemeBin.RecordCount.ToString(),
                                                           oModThemeBin.RecordCount.ToString(), iLegendData.ToString(), binpercent.ToString()));
                                }
                                else
                                {
                                    listRangeThemeDist.Add(string.Format(" {0,-12:0,0}to{1,13:0,0}   ({2}) |{3}|{4}|{5}", ItemMin, ItemMax, oModThemeBin.RecordCount.ToString(),
                                                         oModThemeBin.RecordCount.ToString(), iLegendData.ToString(), binpercent.ToString()));
                                }
                            }
                            else
                            {
                                string strformat = string.Empty;
                                ItemMin = string.Format("{0:G29}", decimal.Parse(dItemMin.ToString()));
                                ItemMax = string.Format("{0:G29}", decimal.Parse(dItemMax.ToString()));
                                var bins = (RangedTheme)_theme;
                                // With Rounding on, the helpers turn whole bounds and bounds with
                                // more than two decimals into N0 text and keep one or two decimals
                                // as N1 or N2, adding group separators; e.g. 1234.5 becomes
                                // "1,234.5" under an English culture.
                                ItemMax = CountDecimalDigitsForMax(ItemMax, bins);
                                ItemMin = CountDecimalDigitsForMin(ItemMin, bins);

                                int maxlengtharray = 0;
                                for (int iArrLegendData = 0; iArrLegendData < _theme.Bins.Count; iArrLegendData++)
                                {
                                    if (maxlengtharray <= (string.Format("{0:G29}", decimal.Parse(_theme.Bins[iArrLegendData].Max.ToString())).Length))
                                    {
                                        maxlengtharray = (string.Format("{0:G29}", decimal.Parse(_theme.Bins[iArrLegendData].Max.ToString())).Length);
                                    }
                                }
                                // The column base is capped at 9 characters, so a longest maximum
                                // such as "1234567.891" (11 characters) still gives widths of 28 -
                                // ItemMin.Length and 19.
                                if (maxlengtharray > 9)
                                {
                                    maxlengtharray = 9;
                                }

                                if (ItemMin.Length == 1)
                                {
                                    if (ItemMax.IndexOf('.') > -1 && ItemMax.Substring(ItemMax.IndexOf('.')).Length >= 2)
                                    {
                                        strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length - 1).ToString() + ":0:00.00}to{1," + (maxlengtharray + 10).ToString() + ":0:00.00}   ({2}) |{3}|{4}|{5}";
                                    }
                                    else
                                    {
                                        strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length).ToString() + ":0:00.00}to{1," + (maxlengtharray + 10).ToString() + ":0:00.00}   ({2}) |{3}|{4}|{5}";
                                    }
                                }
                                else
                                {
                                    strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length).ToString() + ":0:00.00}to{1," + (maxlengtharray + 10).ToString() + ":0:00.00}   ({2}) |{3}|{4}|{5}";
                                }

                                // Same field order as the unrounded row: text ending in "(count)",
                                // count, index and percent.
                                listRangeThemeDist.Add(string.Format(strformat, ItemMin, ItemMax, oModThemeBin.RecordCount.ToString(),
                                                                    oModThemeBin.RecordCount.ToString(), iLegendData.ToString(), binpercent.ToString()));
                            }
                        }
                    }
                    else if ((_theme as RangedTheme).AllowEmptyRanges || oModThemeBin.RecordCount > 0)
                    {
                        if (oModThemeBin.LegendRow.Visible)
                        {
                            if (dItemMax.ToString().Contains('E'))
                            {
                                ItemMin = dItemMin.ToString();
                                ItemMax = dItemMax.ToString();
                                if (Convert.ToDouble(ItemMin) < 0)
                                {
                                    listRangeThemeDist.Add(string.Format(" {0,-17:0,0}to{1,15:0,0}   |{2}|{3}|{4}", ItemMin, ItemMax, oModThemeBin.RecordCount.ToString(),
                                                           iLegendData.ToString(), binpercent.ToString()));
                                }
                                else
                                {
                                    listRangeThemeDist.Add(string.Format(" {0,-12:0,0}to{1,13:0,0}  |{2}|{3}|{4}", ItemMin, ItemMax, oModThemeBin.RecordCount.ToString(),
                                                         iLegendData.ToString(), binpercent.ToString()));
                                }
                            }
                            else
                            {
                                string strformat = string.Empty;
                                ItemMin = string.Format("{0:G29}", decimal.Parse(dItemMin.ToString()));
                                ItemMax = string.Format("{0:G29}", decimal.Parse(dItemMax.ToString()));
                                var bins = (RangedTheme)_theme;
                                ItemMax = CountDecimalDigitsForMax(ItemMax, bins);
                                ItemMin = CountDecimalDigitsForMin(ItemMin, bins);

                                int maxlengtharray = 0;
                                for (int iArrLegendData = 0; iArrLegendData < _theme.Bins.Count; iArrLegendData++)
                                {
                                    if (maxlengtharray <= (string.Format("{0:G29}", decimal.Parse(_theme.Bins[iArrLegendData].Max.ToString())).Length))
                                    {
                                        maxlengtharray = (string.Format("{0:G29}", decimal.Parse(_theme.Bins[iArrLegendData].Max.ToString())).Length);
                                    }
                                }
                                if (maxlengtharray > 9)
                                {
                                    maxlengtharray = 9;
                                }

                                if (ItemMin.Length == 1)
                                {
                                    if (ItemMax.IndexOf('.') > -1 && ItemMax.Substring(ItemMax.IndexOf('.')).Length >= 2)
                                    {
                                        // The extra space before '|' makes up for the min column
                                        // being one character narrower, so the pipe stays at the
                                        // same position as in the other cases.
                                        strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length - 1).ToString() + ":0:00}to{1," + (maxlengtharray + 10).ToString() + ":0:00}    |{2}|{3}|{4}";
                                    }
                                    else
                                    {
                                        strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length).ToString() + ":0:00}to{1," + (maxlengtharray + 10).ToString() + ":0:00}   |{2}|{3}|{4}";
                                    }
                                }
                                else
                                {
                                    strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length).ToString() + ":0:00}to{1," + (maxlengtharray + 10).ToString() + ":0:00}   |{2}|{3}|{4}";
                                }

                                listRangeThemeDist.Add(string.Format(strformat, ItemMin, ItemMax, oModThemeBin.RecordCount.ToString(),
                                                                       iLegendData.ToString(), binpercent.ToString()));
                            }
                        }
                    }
                }
            }
            // Rows are in bin order for either sort setting; the caller reverses them for
            // descending display.
            return listRangeThemeDist;
        }

        /// <summary>
        /// Picks decimals for a bound from its fractional part: value % 1 printed as text, minus
        /// two for "0.". "12.5" gives 0.5, length 3, count 1, so N1 "12.5". "12" gives count -1 and
        /// "12.345" gives count 3; both become N0 ("12") with Rounding on, or N2 ("12.00", "12.35")
        /// with it off. A minus sign adds one, so "-12.5" counts 2 and prints "-12.50". The input
        /// must parse under the current culture.
        /// </summary>
        public string CountDecimalDigitsForMax(string strItemMax, RangedTheme rangetheme)
        {
            int DecimalCountMax;
            DecimalCountMax = ((Convert.ToDecimal(strItemMax) % 1).ToString().Length) - 2;
            if (DecimalCountMax == -1 || DecimalCountMax > 2)
            {
                if (rangetheme.Rounding)
                    strItemMax = double.Parse(strItemMax).ToString("N0");
                else
                    strItemMax = double.Parse(strItemMax).ToString("N2");
            }
            else if (DecimalCountMax == 1)
                strItemMax = double.Parse(strItemMax).ToString("N1");
            else if (DecimalCountMax == 2)
                strItemMax = double.Parse(strItemMax).ToString("N2");
            return strItemMax;
        }
        /// <summary>
        /// Same rule as CountDecimalDigitsForMax, applied to the lower bound so both bounds of a
        /// row are treated alike.
        /// </summary>
        public string CountDecimalDigitsForMin(string strItemMin, RangedTheme rangetheme)
        {
            int DecimalCountMin;
            DecimalCountMin = ((Convert.ToDecimal(strItemMin) % 1).ToString().Length) - 2;
            if (DecimalCountMin == -1 || DecimalCountMin > 2)
            {
                if (rangetheme.Rounding)
                    strItemMin = double.Parse(strItemMin).ToString("N0");
                else
                    strItemMin = double.Parse(strItemMin).ToString("N2");
            }
            else if (DecimalCountMin == 1)
                strItemMin = double.Parse(strItemMin).ToString("N1");
            else if (DecimalCountMin == 2)
                strItemMin = double.Parse(strItemMin).ToString("N2");
            return strItemMin;
        }

        /// <summary>
        /// Builds the legend strings for the overlay theme from OverlayThemeFrame, with the same
        /// row shapes and field order as ThemeListItem. It has no separate branch for Rounding off:
        /// those bins also pass through the decimal helpers, where Rounding off gives two decimals
        /// to whole or long bounds.
        /// </summary>
        public List<string> OverlayThemeListItem(bool bRecomputeBins, IModifierTheme _theme)
        {
            int iTotalCount = 0;
            List<string> listRangeThemeDist = new List<string>();
            double dItemMin = 0;
            double dItemMax = 0;
          
            if (ThemeManager.Instance.OverlayThemeFrame.ShowRangeLabel)
            {
                if (ThemeManager.Instance.OverlayThemeFrame != null && ThemeManager.Instance.OverlayThemeFrame.Bin != null)
                {
                    for (int iLegendData = 0; iLegendData < ThemeManager.Instance.OverlayThemeFrame.Bin.Count; iLegendData++)
                    {
                        ModifierThemeBin oModThemeBin = _theme.Bins[iLegendData];

                        if (ThemeManager.Instance.OverlayThemeFrame.ShowRangeCount)
                        {
                            if (ThemeManager.Instance.OverlayThemeFrame.Assending == false)
                            {

                                if (oModThemeBin.LegendRow.Visible)
                                {
                                    listRangeThemeDist.Add(string.Format(" {0,-10:0,0}({1}) |{2}|{3}", ThemeManager.Instance.OverlayThemeFrame.Bin[iLegendData].ToString(),
                                                       oModThemeBin.RecordCount.ToString(), oModThemeBin.RecordCount.ToString(), iLegendData.ToString()));

                                }
                            }
                            else
                            {
                                if (oModThemeBin.LegendRow.Visible)
                                {
                                    listRangeThemeDist.Add(string.Format(" {0,-10:0,0}({1}) |{2}|{3}", ThemeManager.Instance.OverlayThemeFrame.Bin[iLegendData].ToString(),
                                                        oModThemeBin.RecordCount.ToString(), oModThemeBin.RecordCount.ToString(), iLegendData.ToString()));

                                }

                            }
                        }
                        else
                        {
                            if (ThemeManager.Instance.OverlayThemeFrame.Assending == false)
                            {

                                if (oModThemeBin.LegendRow.Visible)
                                {
                                    listRangeThemeDist.Add(string.Format(" {0,-10:0,0}|{1}|{2}", ThemeManager.Instance.OverlayThemeFrame.Bin[iLegendData].ToString(),
                                                       oModThemeBin.RecordCount.ToString(), iLegendData.ToString()));

                                }
                            }
                            else
                            {
                                if (oModThemeBin.LegendRow.Visible)
                                {
                                    listRangeThemeDist.Add(string.Format(" {0,-10:0,0}|{1}|{2}", ThemeManager.Instance.OverlayThemeFrame.Bin[iLegendData].ToString(),
                                                        oModThemeBin.RecordCount.ToString(), iLegendData.ToString()));

                                }

                            }
                        }
                    }
                }
            }
            else
            {
                // Totals all records first, as in ThemeListItem, for the percentage of each bin.
                for (int iLegendData = 0; iLegendData < _theme.Bins.Count; iLegendData++)
                {
                    ModifierThemeBin oModThemeBin = _theme.Bins[iLegendData];
                    iTotalCount += oModThemeBin.RecordCount;
                }

                for (int iLegendData = 0; iLegendData < _theme.Bins.Count; iLegendData++)
                {
                    // Declared without a value; every branch that reads them assigns them first,
                    // which satisfies definite assignment.
                    string ItemMin;
                    string ItemMax;

                    ModifierThemeBin oModThemeBin = _theme.Bins[iLegendData];
                    if (oModThemeBin.Min is Date)
                    {
                        Date rangeitemmin = (Date)oModThemeBin.Min;
                        Date rangeitemmax = (Date)oModThemeBin.Max;

                        ItemMin = rangeitemmin.ToString();
                        ItemMax = rangeitemmax.ToString();
                    }
                    else if (oModThemeBin.Min is Time)
                    {
                        Time rangeitemmin = (Time)oModThemeBin.Min;
                        Time rangeitemmax = (Time)oModThemeBin.Max;

                        ItemMin = rangeitemmin.ToString();
                        ItemMax = rangeitemmax.ToString();
                    }
                    else if (oModThemeBin.Min is System.DateTime)
                    {
                        System.DateTime rangeitemmin = (System.DateTime)oModThemeBin.Min;
                        System.DateTime rangeitemmax = (System.DateTime)oModThemeBin.Max;

                        ItemMin = rangeitemmin.ToString();
                        ItemMax = rangeitemmax.ToString();

                    }
                    else
                    {
                        dItemMin = ((double)oModThemeBin.Min);
                        dItemMax = ((double)oModThemeBin.Max);
                    }
                    // Same whole-number percentage as in ThemeListItem; only the min/max rows
                    // carry it as field 3.
                    double binpercent = Math.Round((double)oModThemeBin.RecordCount / (double)iTotalCount * 100);

                    if (ThemeManager.Instance.OverlayThemeFrame != null && ThemeManager.Instance.OverlayThemeFrame.ShowRangeLabel && oModThemeBin.LegendRow.Visible)
                    {
                        listRangeThemeDist.Add(string.Format(" {0,-10:0,0}({1}) |{2}|{3}|{4}", ThemeManager.Instance.OverlayThemeFrame.Bin[iLegendData].ToString(),
                                            oModThemeBin.RecordCount.ToString(), oModThemeBin.RecordCount.ToString(), iLegendData.ToString(), binpercent.ToString()));

                    }
                    else if (ThemeManager.Instance.OverlayThemeFrame != null && ThemeManager.Instance.OverlayThemeFrame.ShowRangeCount && oModThemeBin.LegendRow.Visible)
                    {
                        if ((_theme as RangedTheme).AllowEmptyRanges || oModThemeBin.RecordCount > 0)
                        {
                            // Exponent-form bounds keep their raw double text, because
                            // decimal.Parse would reject them.
                            if (dItemMax.ToString().Contains('E'))
                            {
                                ItemMin = dItemMin.ToString();
                                ItemMax = dItemMax.ToString();
                                if (Convert.ToDouble(ItemMin) < 0)
                                {
                                    listRangeThemeDist.Add(string.Format(" {0,-17:0,0}to{1,15:0,0}   ({2}) |{3}|{4}|{5}", ItemMin, ItemMax, oModThemeBin.RecordCount.ToString(),
                                                           oModThemeBin.RecordCount.ToString(), iLegendData.ToString(), binpercent.ToString()));
                                }
                                else
                                {
                                    listRangeThemeDist.Add(string.Format(" {0,-12:0,0}to{1,13:0,0}   ({2}) |{3}|{4}|{5}", ItemMin, ItemMax, oModThemeBin.RecordCount.ToString(),
                                                         oModThemeBin.RecordCount.ToString(), iLegendData.ToString(), binpercent.ToString()));

                                }
                            }
                            else
                            {
                                string strformat = string.Empty;

                                ItemMin = string.Format("{0:G29}", decimal.Parse(dItemMin.ToString()));
                                ItemMax = string.Format("{0:G29}", decimal.Parse(dItemMax.ToString()));
                                var bins = (RangedTheme)_theme;
                                ItemMax = CountDecimalDigitsForMax(ItemMax, bins);

                                ItemMin = CountDecimalDigitsForMin(ItemMin, bins);
                                int maxlengtharray = 0;

                                for (int iArrLegendData = 0; iArrLegendData < _theme.Bins.Count; iArrLegendData++)
                                {

                                    if (maxlengtharray <= (string.Format("{0:G29}", decimal.Parse(_theme.Bins[iArrLegendData].Max.ToString())).Length))
                                    {
                                        maxlengtharray = (string.Format("{0:G29}", decimal.Parse(_theme.Bins[iArrLegendData].Max.ToString())).Length);

                                    }

                                }
                                // Capped at 9, as in the range theme's rounded rows.
                                if (maxlengtharray > 9)
                                {
                                    maxlengtharray = 9;
                                }
                              

                                if (ItemMin.Length == 1)
                                {
                                    if (ItemMax.IndexOf('.') > -1)
                                    {
                                        if (ItemMax.Substring(ItemMax.IndexOf('.')).Length >= 2)
                                        {
                                            strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length - 1).ToString() + ":0:00.00}to{1," + (maxlengtharray + 10).ToString() + ":0:00.00}   ({2}) |{3}|{4}|{5}";
                                        }
                                        else
                                        {
                                            strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length).ToString() + ":0:00.00}to{1," + (maxlengtharray + 10).ToString() + ":0:00.00}   ({2}) |{3}|{4}|{5}";

                                        }
                                    }
                                    else
                                    {
                                        strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length).ToString() + ":0:00.00}to{1," + (maxlengtharray + 10).ToString() + ":0:00.00}   ({2}) |{3}|{4}|{5}";

                                    }
                                }
                                else
                                {
                                    strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length).ToString() + ":0:00.00}to{1," + (maxlengtharray + 10).ToString() + ":0:00.00}   ({2}) |{3}|{4}|{5}";

                                }


                                listRangeThemeDist.Add(string.Format(strformat, ItemMin, ItemMax, oModThemeBin.RecordCount.ToString(),
                                                                    oModThemeBin.RecordCount.ToString(), iLegendData.ToString(), binpercent.ToString()));

                            }
                        }
                    }
                    else
                    {
                        if ((_theme as RangedTheme).AllowEmptyRanges || oModThemeBin.RecordCount > 0)
                        {
                            if (oModThemeBin.LegendRow.Visible)
                            {
                                if (dItemMax.ToString().Contains('E'))
                                {
                                    ItemMin = dItemMin.ToString();
                                    ItemMax = dItemMax.ToString();
                                    if (Convert.ToDouble(ItemMin) < 0)
                                    {
                                        listRangeThemeDist.Add(string.Format(" {0,-17:0,0}to{1,15:0,0}   |{2}|{3}|{4}", ItemMin, ItemMax, oModThemeBin.RecordCount.ToString(),
                                                               iLegendData.ToString(), binpercent.ToString()));
                                    }
                                    else
                                    {
                                        listRangeThemeDist.Add(string.Format(" {0,-12:0,0}to{1,13:0,0}  |{2}|{3}|{4}", ItemMin, ItemMax, oModThemeBin.RecordCount.ToString(),
                                                             iLegendData.ToString(), binpercent.ToString()));

                                    }
                                }
                                else
                                {
                                    string strformat = string.Empty;

                                    ItemMin = string.Format("{0:G29}", decimal.Parse(dItemMin.ToString()));
                                    ItemMax = string.Format("{0:G29}", decimal.Parse(dItemMax.ToString()));
                                    var bins = (RangedTheme)_theme;
                                    ItemMax = CountDecimalDigitsForMax(ItemMax, bins);

                                    ItemMin = CountDecimalDigitsForMin(ItemMin, bins);
                                    // Unlike the counted branch above, this result is not capped
                                    // at 9, so long maxima keep widening the columns.
                                    int maxlengtharray = 0;

                                    for (int iArrLegendData = 0; iArrLegendData < _theme.Bins.Count; iArrLegendData++)
                                    {

                                        if (maxlengtharray <= (string.Format("{0:G29}", decimal.Parse(_theme.Bins[iArrLegendData].Max.ToString())).Length))
                                        {
                                            maxlengtharray = (string.Format("{0:G29}", decimal.Parse(_theme.Bins[iArrLegendData].Max.ToString())).Length);

                                        }

                                    }
                                    if (ItemMin.Length == 1)
                                    {
                                        if (ItemMax.IndexOf('.') > -1)
                                        {
                                            if (ItemMax.Substring(ItemMax.IndexOf('.')).Length >= 2)
                                            {
                                                strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length - 1).ToString() + ":0:00}to{1," + (maxlengtharray + 10).ToString() + ":0:00}    |{2}|{3}|{4}";
                                            }
                                            else
                                            {
                                                strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length).ToString() + ":0:00}to{1," + (maxlengtharray + 10).ToString() + ":0:00}   |{2}|{3}|{4}";

                                            }
                                        }
                                        else
                                        {
                                            strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length).ToString() + ":0:00}to{1," + (maxlengtharray + 10).ToString() + ":0:00}   |{2}|{3}|{4}";

                                        }
                                    }
                                    else
                                    {
                                        strformat = " {0,-" + (maxlengtharray + 10 + maxlengtharray - ItemMin.Length).ToString() + ":0:00}to{1," + (maxlengtharray + 10).ToString() + ":0:00}   |{2}|{3}|{4}";

                                    }


                                    listRangeThemeDist.Add(string.Format(strformat, ItemMin, ItemMax, oModThemeBin.RecordCount.ToString(),
                                                                           iLegendData.ToString(), binpercent.ToString()));

                                }


                            }
                        }
                    }
                }
            }
            // An empty list is returned when no bin qualified.
            return listRangeThemeDist;
        }

        /// <summary>
        /// Adds a scale bar at the top right of the map: x puts its right edge on the map's right
        /// edge, and y sits 3 pixels below the top. For an 800-pixel-wide map and a 200-pixel bar,
        /// x is 600. The control wrapping the bar is kept in _scaleBarControl, and both are passed
        /// to map.AddAdornment.
        /// </summary>
        public void ScaleBarAdornment()
        {
            //Create a scale bar.
            MapInfo.Mapping.ScaleBarAdornment ScaleAdorn = new MapInfo.Mapping.ScaleBarAdornment(map.Map);

            int x = map.Map.Size.Width - ScaleAdorn.Size.Width;
            int y = 3;
            ScaleAdorn.Location = new Point(x, y);
            _scaleBarControl = new ScaleBarAdornmentControl(ScaleAdorn, map.Map);
            map.AddAdornment(ScaleAdorn, _scaleBarControl);
        }

        /// <summary>
        /// Runs LoadLegend through Control.Invoke on legendControl, so it executes on the thread
        /// that owns that control's handle and the caller waits until it finishes; Invoke throws if
        /// the handle has not been created.
        /// </summary>
        public void RefreshLoadLegend()
        {
            RefrashLegendControl d = LoadLegend;
            legendControl.Invoke(d);
        }

        /// <summary>
        /// Rebuilds the range legend and returns true only when at least one row was drawn.
        /// ThemeListItem strings, reversed for descending order, become CustomLegendFrameRow
        /// objects, and an All Others row is added when that bin has records. The rows form a new
        /// frame that replaces older range frames in legendControl and is also drawn to a bitmap
        /// for lanvarioLegendTheme. Any exception goes to the exception policy and yields false.
        /// </summary>
        public bool ShowLegend(LANVARIOLegendControl lanvarioLegendTheme)
        {
            CustomLegendFrameRow oRangeThemeItem = null;
            string strTitle = string.Empty;
            if (ThemeManager.Instance.GetTheme == null)
            {
                return false;
            }
            if (ThemeManager.Instance.ApplyThemeLayer == null) return false;
            try
            {
                // Both the side legend items and its frame list are emptied first, so a false
                // result from here on leaves lanvarioLegendTheme blank.
                lanvarioLegendTheme.Clear();
                lanvarioLegendTheme.legendframe.Clear();

                List<CustomLegendFrameRow> customRangeLegendRows = new List<CustomLegendFrameRow>();
                List<string> iListRangeTheme = new List<string>();

                iListRangeTheme = ThemeListItem(true, ThemeManager.Instance.GetTheme);
                // ThemeListItem emits bins in ascending order for either setting, so descending
                // display is done by reversing the whole list.
                if (ThemeManager.Instance.RangeThemeFrame.Assending == false)
                    iListRangeTheme.Reverse();

                try
                {
                    // Rows are built only while the theme layer is a visible FeatureLayer whose
                    // alias is not "User Defined Features"; otherwise no rows exist and the method
                    // returns false.
                    FeatureLayer gridrangelyr = this.Map.Map.Layers["LANVARIOThemeLayer"] as FeatureLayer;
                    if (gridrangelyr != null && gridrangelyr.IsVisible && gridrangelyr.Alias!= "User Defined Features")
                    {
                        foreach (string rangebinitem in iListRangeTheme)
                        {
                            // Field 0 is the row text, field 1 the record count and field 2 the
                            // bin index into GetTheme.Bins; a percent in field 3 is not used here.
                            // E.g. " label(4) |4|2" yields text " label(4) ", count 4 and bin 2.
                            string[] itemdata = rangebinitem.Split('|');
                            if (itemdata.Length != 0)
                            {

                                if ((ThemeManager.Instance.GetTheme as RangedTheme).AllowEmptyRanges || Convert.ToDouble(itemdata[1]) > 0)
                                {
                                    // The row's swatch is the bin's area style, found through the
                                    // index carried in the string, so it stays tied to its bin
                                    // after the reversal and after skipped rows.
                                    oRangeThemeItem = new CustomLegendFrameRow(new CompositeStyle(ThemeManager.Instance.GetTheme.Bins[Convert.ToInt32(itemdata[2])].Style.AreaStyle), strTitle);
                                    oRangeThemeItem.Text = itemdata[0];
                                    customRangeLegendRows.Add(oRangeThemeItem);
                                }
                            }

                        }
                        
                        // The All Others bin gets a row only when it holds records, with the count
                        // appended when the frame shows counts.
                        if (ThemeManager.Instance.GetTheme.AllOthersBin.RecordCount > 0)
                        {
                            oRangeThemeItem = new CustomLegendFrameRow(
                                               new CompositeStyle(ThemeManager.Instance.GetTheme.AllOthersBin.Style.AreaStyle), strTitle);
                            if (ThemeManager.Instance.RangeThemeFrame.ShowRangeCount)
                                oRangeThemeItem.Text = "All Others   (" + ThemeManager.Instance.GetTheme.AllOthersBin.RecordCount.ToString() + ")";
                            else
                                oRangeThemeItem.Text = "All Others   ";
                            customRangeLegendRows.Add(oRangeThemeItem);
                        }
                    }
                }
                catch (Exception exLayer)
                {
                    // A failure here is passed to the policy, and the method goes on with whatever
                    // rows were built before it.
                    ExceptionPolicy.HandleException(exLayer, "ExceptionPolicy");
                }

                if (customRangeLegendRows.Count > 0)
                {

                    LegendFrame oRangeLegendFrame =LegendFrameFactory.CreateCustomLegendFrame("Range rangedTheme", "Range_Legend_Alias", customRangeLegendRows.ToArray());
                    // Removes every earlier frame with either range alias; i-- after RemoveAt
                    // revisits the index that now holds the next frame, so adjacent matches are
                    // all removed.
                    for (int i = 0; i < legendControl.Legend.Frames.Count; i++)
                    {
                        if (legendControl.Legend.Frames[i].Alias == "Range_Legend_Alias")
                        {
                            legendControl.Legend.Frames.RemoveAt(i);
                            i--;
                        }
                        else if (legendControl.Legend.Frames[i].Alias == "RangeLegend_Alias")
                        {
                            legendControl.Legend.Frames.RemoveAt(i);
                            i--;
                        }
                    }
                    // Inserting at Count appends the new frame after all other frames.
                    legendControl.Legend.Frames.Insert(legendControl.Legend.Frames.Count, oRangeLegendFrame);
                    lanvarioLegendTheme.legendframe.Add(oRangeLegendFrame);
                    // Titles, styles and border are copied from RangeThemeFrame after the frame is
                    // added but before it is drawn, so both the legend control and the bitmap show
                    // them.
                    oRangeLegendFrame.Title = ThemeManager.Instance.RangeThemeFrame.Title;
                    oRangeLegendFrame.SubTitle = ThemeManager.Instance.RangeThemeFrame.SubTitle;
                    oRangeLegendFrame.TitleStyle = ThemeManager.Instance.RangeThemeFrame.TitleStyle;
                    oRangeLegendFrame.SubTitleStyle = ThemeManager.Instance.RangeThemeFrame.SubTitleStyle;
                    oRangeLegendFrame.RowTextStyle = ThemeManager.Instance.RangeThemeFrame.RowTextStyle;
                    oRangeLegendFrame.Border = ThemeManager.Instance.RangeThemeFrame.Border;
                    oRangeLegendFrame.BorderLineStyle = ThemeManager.Instance.RangeThemeFrame.BorderStyle;

                    Point ptOrigin = new Point(0, 0);
                    // The frame is rendered at its own size from origin (0,0) into a bitmap, which
                    // becomes the one item added to the side legend.
                    Image img = new System.Drawing.Bitmap(oRangeLegendFrame.Width, oRangeLegendFrame.Height);
                    Graphics oGraph = Graphics.FromImage(img);
                    Rectangle oRect = new Rectangle();
                    oRect.Width = oRangeLegendFrame.Width;
                    oRect.Height = oRangeLegendFrame.Height;
                    oRangeLegendFrame.Draw(oGraph, oRect, ptOrigin);

                    lanvarioLegendTheme.Add(new LanvarioSideLegendItem(img, String.Empty));
                    this.Update();
                    return true;
                }
                else
                {
                    // No rows: the side legend stays cleared, and false tells the caller that
                    // nothing was shown.
                    this.Update();
                    return false;
                }
          }
            catch (Exception ex)
            {
                // Any failure outside the layer step, including in ThemeListItem, ends here and
                // reports false.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                return false;
            }
        }
        #endregion
    }
}
