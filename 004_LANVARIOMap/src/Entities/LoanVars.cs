/*
 * Describes one loan variable entry with code, value range, date range and detail fields, all
 * stored as strings.
 */
namespace LANVARIO.Map.Entities
{
    public class LoanVars
    {
        public string PARENTID { get; set; }
        public string VARNAME { get; set; }
        public string DESCRIPTION { get; set; }
        public string CODENAME { get; set;}
        public string CODEID { get; set; }
        public string VALUEFROM { get; set; }
        public string VALUETO { get; set; }
        public string DATEFROM { get; set; }
        public string DATETO { get; set; }
        public string DETAIL { get; set; }
    }
}
