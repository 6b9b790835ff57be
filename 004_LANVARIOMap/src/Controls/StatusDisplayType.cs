/*
 * Two status display kinds, Zoom and Cursor, with Zoom as zero.
 */
using System.Windows.Forms;

namespace LANVARIO.Map.Controls
{
    public enum StatusDisplayType
    {
        Zoom,
        Cursor        
    }
}
