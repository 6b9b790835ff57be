/*
 * Border styles with explicit values 0 to 15, None first. These fixed numbers keep each value the
 * same if members are reordered, so stored or cast values still match.
 */
using System.Windows.Forms;
using System.Security.Permissions;

namespace LANVARIO.Windows.MACUI
{
    public enum MACBorderStyle
    {
        None = 0,
        Dashed = 1,
        Dotted = 2,
        Inset = 3,
        Outset = 4,
        Solid = 5,
        Adjust = 6,
        Bump = 7,
        Etched = 8,
        Flat = 9,
        Raised = 10,
        RaisedInner = 11,
        RaisedOuter = 12,
        Sunken = 13,
        SunkenInner = 14,
        SunkenOuter = 15,
    }

}
