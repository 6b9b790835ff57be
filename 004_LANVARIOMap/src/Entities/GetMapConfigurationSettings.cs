using LANVARIO.Map.View;

namespace LANVARIO.Map.Entities
{
    /// <summary>
    /// The map configuration settings last applied to the map.
    /// </summary>
    public static class GetMapConfigurationSettings
    {
        public static ApplyMapSettingsEventArgs applyMapSettingsEventArgs;
    }
}
