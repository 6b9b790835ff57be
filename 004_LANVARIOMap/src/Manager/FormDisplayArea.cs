/*
 * Plain data holder grouping two strings, a MapView flag and an AreaType value, without behavior.
 */
using LANVARIO.Map.Entities;

namespace LANVARIO.Map.Manager
{
    public class FormDisplayArea
    {
        public string GeoBreakDownArea { get; set; }
        public string DataFileDisplay { get; set; }
        public bool MapView { get; set; }
        public AreaType Type { get; set; }
    }
}
