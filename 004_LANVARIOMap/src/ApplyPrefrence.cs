/// <summary>
/// Names two sources a setting can be applied from: Restore or MapSettings.
/// </summary>
public enum ApplyPrefrence
{
    Restore,
    MapSettings
}
