/*
 * Slide bar style, single or multiple years, and a value-changed delegate passing a decimal value.
 */
namespace LANVARIO.Windows.MACUI
{
    public enum SlidebarStyle { SingleYear, MultiYear }

    public delegate void ValueChangedHandler(object sender, decimal value);
}
