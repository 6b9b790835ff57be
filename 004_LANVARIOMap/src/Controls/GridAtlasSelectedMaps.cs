using LANVARIO.Map.Entities;
using System.Windows.Forms;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Efficiently used to hold the grid information and selected grid values.
    /// </summary>
    public class GridAtlasSelectedMaps
    {
        /// <summary>
        /// Only the grid name is kept; other grid details are looked up elsewhere.
        /// </summary>
        public string GridName { get; set; }
    }
}
