/*
 * Two internal delegates: one takes only the sender, the other takes no arguments.
 */
namespace LANVARIO.Map
{
    internal delegate void ApplyMapconfigSettings(object sender);

    internal delegate void ShowProgressDelegate();
}
