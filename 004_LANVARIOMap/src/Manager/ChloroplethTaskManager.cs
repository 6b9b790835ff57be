/*
 * Theme kinds, special variable kinds with Unknown as zero, a parameterless delegate for a default
 * range task, and a show-grid handler.
 */
using System;

namespace LANVARIO.Map.Manager
{
    public enum ThemeType
    {
        Range, Pie, Bar, Dot, Overlay
    }

    internal enum SpecialVarType
    {
        Unknown,
        IncomeAsPercentofMSAMedian,
        PercentMinority,
        IncomeCategory
    }

    internal delegate void DefaultRangeTask();

    public delegate void ShowGridHandler(object sender, ShowGridEventArgs e);
}
