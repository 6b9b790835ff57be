using System.Collections.ObjectModel;
using WKFS.Wiz.Context;

namespace LANVARIO.Map.Entities
{
    /// <summary>
    /// The current LAR file, its activity year and filters, as MapControl.InitDefaultSetting last
    /// set them from the host's defaults; read by the data queries.
    /// </summary>
    public static class LARMapInfo
    {
        public static int ActivityYear { get; set; }

        public static Collection<Filter> Filters { get; set; }

        public static LARInfo LARInfo { get; set; }
    }
}
