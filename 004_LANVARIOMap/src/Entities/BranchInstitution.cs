/*
 * Holds one institution record; every field, including the count, is kept as a string.
 */
namespace LANVARIO.Map.Entities
{
    public class BranchInstitution
    {
        public string SIZE { get; set; }
        public string BRANCH_COUNT { get; set; }
        public string ID { get; set; }
        public string NAME { get; set; }    
    }
}
