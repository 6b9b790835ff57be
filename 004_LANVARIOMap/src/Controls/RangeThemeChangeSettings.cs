/*
 * Holds the options for building a range theme, can be shallow-copied, and tests another instance
 * for matching settings, first field by field and then colour by colour.
 */
using System;
using System.Drawing;

namespace LANVARIO.Map.Controls
{
    // Class that holds current settings for the range theme
    [Serializable()]
    public class RangeThemeChangeSettings
    {
        public string DistributionMethod { get; set; }
        public string CustomMinValue { get; set; }
        public string CustomMaxValue { get; set; }
        public decimal NumRanges { get; set; }
        public bool AllowEmptyRanges { get; set; }
        public bool Rounding { get; set; }
        public decimal RoundBy { get; set; }
        public string SpreadBy { get; set; }
        public Color[] DefaultColor { get; set; }
        public Color[] DefaultGreenColor { get; set; }
        public Color OtherColor { get; set; }

        /// <summary>
        /// False when the settings were restored without a saved range theme: no ranged theme is
        /// to be created from them.
        /// </summary>
        public bool CreateRangedTheme { get; set; }

        /// <summary>
        /// MemberwiseClone copies fields shallowly, so the copy shares the same DefaultColor and
        /// DefaultGreenColor arrays; changing an element through one instance changes it in the
        /// other.
        /// </summary>
        public RangeThemeChangeSettings Copy()
        {
            return (RangeThemeChangeSettings)this.MemberwiseClone();
        }

        /// <summary>
        /// Returns true for matching settings rather than an ordering; settings must not be null.
        /// CustomMinValue, CustomMaxValue, CustomMaxValue and CreateRangedTheme take no part in the
        /// check.
        /// </summary>
        public bool CompareTo(RangeThemeChangeSettings settings)
        {
            // Any difference in these values decides at once; for example, NumRanges 5 against 6
            // returns false without looking at the colours.
            if (
                settings.DistributionMethod != DistributionMethod ||
                settings.NumRanges != NumRanges ||
                settings.AllowEmptyRanges != AllowEmptyRanges ||
                settings.Rounding != Rounding ||
                settings.RoundBy != RoundBy ||
                settings.SpreadBy != SpreadBy ||
                settings.OtherColor != OtherColor
                )
            {
                return false;
            }

            // The arrays are compared element by element only when both are present; if either
            // side is null, they count as matching.
            if (settings.DefaultColor != null && this.DefaultColor != null)
            {
                if (settings.DefaultColor.Length != this.DefaultColor.Length)
                {
                    return false;
                }
                for (int i = 0; i < settings.DefaultColor.Length; i++)
                {
                    if (settings.DefaultColor[i] != this.DefaultColor[i])
                    {
                        return false;
                    }
                }
            }
            // The green palette follows the same rule: lengths 3 and 4 give false, and null on
            // either side skips the check.
            if (settings.DefaultGreenColor != null && this.DefaultGreenColor != null)
            {
                if (settings.DefaultGreenColor.Length != this.DefaultGreenColor.Length)
                {
                    return false;
                }
                for (int i = 0; i < settings.DefaultGreenColor.Length; i++)
                {
                    if (settings.DefaultGreenColor[i] != this.DefaultGreenColor[i])
                    {
                        return false;
                    }
                }
            }
            return true;
        }
    }
}
