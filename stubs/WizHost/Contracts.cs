// Stand-in for the host program's data contracts (namespace WKFS.CRAWiz.Contracts.Data): what the mapping
// program hands to the host's dialogs and gets back from them.
namespace WKFS.CRAWiz.Contracts.Data
{
    public class MapWizContext
    {
        public int UserId { get; set; }

        public string ConnectionString { get; set; }

        public int ActivityYear { get; set; }

        public int CensusYear { get; set; }

        public string CurrentFileDatabase { get; set; }
    }

    public class WizFilter
    {
        public string WHEREClause { get; set; }

        public string Description { get; set; }

        public string TableAlias { get; set; }

        public WizFilterTypes FilterType { get; set; }
    }

    public enum WizFilterTypes
    {
        Common,
        Named,
        Current
    }

    /// <summary>
    /// A saved map as the map dialog lists it.
    /// </summary>
    public class MapItem
    {
        public string Path { get; set; }
    }
}
