using System.Windows.Forms;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Used to hold the Tax Base Analysis Field (Mapping Fields) for PMM.
    /// </summary>
    public class TimeScaleFieldData
    {
        /// <summary>
        /// Name matches the analysis field column name and is kept as it stands.
        /// </summary>
        public string FIELDNAME { get; set; }
    }
}
