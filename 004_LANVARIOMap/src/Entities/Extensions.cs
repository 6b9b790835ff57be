/*
 * Extension helpers that convert twip measurements to device pixels for a Graphics surface, and
 * convert colors between Win32 and ARGB form.
 */
using System.Drawing;

namespace LANVARIO.Map.Entities
{
    internal static class Extensions
    {
        /// <summary>
        /// A twip is 1/1440 inch, so 1440 twips at 96 DPI give 96 pixels; the int cast drops any
        /// fraction.
        /// </summary>
        private const double TWIPS_TO_INCHES = 1.0 / 1440.0;

        public static int ConvertTwipsToXPixels(this Graphics source, int twips)
        {
            return (int)(twips * TWIPS_TO_INCHES * source.DpiX);
        }

        public static int ConvertTwipsToYPixels(this Graphics source, int twips)
        {
            return (int)(twips * TWIPS_TO_INCHES * source.DpiY);
        }


        public static Color ConvertWin32ToARGBOpaque(this int win32Color)
        {
            Color result = ColorTranslator.FromWin32(win32Color);
            // Alpha is forced to 255, so the result is always fully opaque.
            return Color.FromArgb(255, result.R, result.G, result.B);
        }

        public static int ConvertARGBToWin32(this Color color)
        {
            return ColorTranslator.ToWin32(color);
        }
    }
}
