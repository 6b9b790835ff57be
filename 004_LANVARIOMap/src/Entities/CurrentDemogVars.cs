namespace LANVARIO.Map.Entities
{
    /// <summary>
    /// The data layer of the thematic shading (range theme) now on the map.
    /// </summary>
    public static class CurrentDemogVars
    {
        public static DemogVars DemogVars { get; set; }
    }

    /// <summary>
    /// The data layer of the thematic overlay now on the map.
    /// </summary>
    public static class CurrentOverlayDemogVars
    {
        public static DemogVars DemogVars { get; set; }
    }
}
