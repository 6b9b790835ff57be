using System;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Efficiently used to hold the timescale movie information and selected movie values.
    /// </summary>
    public class TimeScaleSelectedMaps
    {
        /// <summary>
        /// Month, quarter and year are independent values; nothing here keeps them consistent with
        /// their names.
        /// </summary>
        public int Month { get; set; }

        public string MonthName { get; set; }

        public int Quarter { get; set; }

        public string QuarterName { get; set; }

        /// <summary>
        /// With IsSingleYear set, Year alone identifies the selection.
        /// </summary>
        public int Year { get; set; }

        /// <summary>
        /// Utilized to differnetiate if the PMM choice is radio button - Yearly has been selected.
        /// </summary>
        public Boolean IsSingleYear { get; set; }
    }
}
