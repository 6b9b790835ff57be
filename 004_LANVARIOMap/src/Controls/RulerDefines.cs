/*
 * Ruler enums: orientation, including Both; alignment against the top or left, middle, or bottom
 * or right edge; and the unit of the scale.
 */
namespace LANVARIO.Map.Controls
{
    public enum enumOrientation
    {
        Horizontal,
        Vertical,
        Both
    }

    public enum enumRulerAlignment
    {
        TopOrLeft,
        Middle,
        BottomOrRight
    }

    public enum enumScaleMode
    {
        Centimetres,
        Inches,
        Pixels,
        Millimetres,
        Points
    }
}
