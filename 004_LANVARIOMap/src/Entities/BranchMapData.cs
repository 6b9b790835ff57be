/*
 * Holds three strings naming a node, a database and a table.
 */
namespace LANVARIO.Map.Entities
{
    public class BranchMapData
    {
        public string NODENAME { get; set; }
        public string DATABASENAME { get; set; }
        public string TABLENAME { get; set; }
    }
}
