/*
 * Describes one demographic variable entry. Display order and the numeric flag are integers, while
 * every other field, including the remaining flags, is a string.
 */
namespace LANVARIO.Map.Entities
{
    public class DemogVars
    {
        public int DisplayOrder { get; set; }
        public string ParentID { get; set; }
        public string VarName { get; set; }
        public string FieldName { get; set; }
        public string AggregateExpr { get; set; }
        public string Tables { get; set; }
        public string USCensusYear { get; set; }
        public int IsNumaric { get; set; }
        public string HasChild { get; set; }
        public string FilterState { get; set; }
        public string IsFromCurrentFile { get; set; }
    }
}
