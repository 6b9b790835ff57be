/*
 * Two dot density enums: a two-value apply source and a wider preference adding dialog,
 * ChangeDisplay and None values. A delegate for value-per-dot changes follows.
 */
using System;

namespace LANVARIO.Map.Controls
{
    public enum DotDensityApplyPrefrence
    {
        LayerPrefrence,
        Default
    }

    public enum DotDensityPrefrence
    {
        LayerPrefrence,
        DotDensityDialog,
        ChangeDisplay,
        Default,
        None
    }

    public delegate void DelegateValuePerDotChanged(object sender, EventArgs e);
}
