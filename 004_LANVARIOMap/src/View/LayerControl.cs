/*
 * Delegates for layer control apply and clear clicks and for applying map settings, each with its
 * own arguments type.
 */
namespace LANVARIO.Map.View
{
    public delegate void ApplyClickDelegate(object sender, ApplyEventArgs e);

    public delegate void ClearClickDelegate(object sender, ClearEventArgs e);

    public delegate void OnApply(object sender, ApplyMapSettingsEventArgs e);
}
