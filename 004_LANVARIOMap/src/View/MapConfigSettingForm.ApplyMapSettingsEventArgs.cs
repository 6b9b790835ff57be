/*
 * Pairs a private enum nested in MapConfigSettingForm with ApplyMapSettingsEventArgs, which holds
 * settings strings, an area type, a DataTable and a flag, all settable and starting at their
 * defaults.
 */
namespace LANVARIO.Map.View
{
    public partial class MapConfigSettingForm : LANVARIO.Map.Controls.BaseForm
    {
        private enum SmallClear
        {
            DotDensity,
            OverLay
        }
    }

    public class ApplyMapSettingsEventArgs
    {
        public string GeoBreakDownArea { get; set; }

        public string DataFileDisplay { get; set; }

        public string MapView { get; set; }

        public LANVARIO.Map.Entities.AreaType Type { get; set; }

        public System.Data.DataTable Table { get; set; }

        public bool isAssessmenTractOn { get; set; }

        public ApplyMapSettingsEventArgs()
        {
        }
    }
}
