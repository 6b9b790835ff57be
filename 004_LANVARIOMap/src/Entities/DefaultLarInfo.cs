namespace LANVARIO.Map.Entities
{
    /// <summary>
    /// A LAR file as the host hands it to the map (MapControl.DefaultLar) and as it is stored
    /// with the user settings (XML-serialized).
    /// </summary>
    public class DefaultLarInfo
    {
        public string FullPath { get; set; }

        public string Database { get; set; }

        public string LARType { get; set; }

        public int CensusYear { get; set; }
    }
}
