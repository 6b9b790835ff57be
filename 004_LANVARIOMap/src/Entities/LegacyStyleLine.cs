/*
 * Stores a line style as three integers and converts between it and a MapInfo SimpleLineStyle: the
 * SimpleLineStyle constructor reads width, color and pattern in, and GetLineStyle builds a new
 * SimpleLineStyle back out, with colors passing through the Extensions ARGB and Win32 helpers.
 */
using System;
using MapInfo.Styles;

namespace LANVARIO.Map.Entities
{
    public class LegacyStyleLine : IDisposable
    {
        public string SettingsName { get; set; }
        /// <summary>
        /// Held in Win32 integer form, as produced by Extensions.ConvertARGBToWin32.
        /// </summary>
        public int LineColor { get; set; }
        public int LineStyle { get; set; }
        public int LineWidth { get; set; }

        public LegacyStyleLine()
        {
        }

        public LegacyStyleLine(SimpleLineStyle lineStyle)
        {
            // The width value is cast to int, dropping any fraction, e.g. 2.7 becomes 2; its unit
            // is not kept.
            LineWidth = (int)lineStyle.Width.Value;
            LineColor = Extensions.ConvertARGBToWin32(lineStyle.Color);
            LineStyle = lineStyle.Pattern;
        }

        /// <summary>
        /// Returns a new SimpleLineStyle on each call; a round trip through the constructor and
        /// this method keeps the pattern but loses width fractions and the original width unit.
        /// </summary>
        public BaseLineStyle GetLineStyle()
        {
            // Width is always rebuilt in pixels, whatever unit the source style used.
            LineWidthUnit unit = LineWidthUnit.Pixel;
            int pattern = LineStyle;
            System.Drawing.Color color = Extensions.ConvertWin32ToARGBOpaque(LineColor);

            return new SimpleLineStyle(new LineWidth(LineWidth, unit), pattern, color);
        }

        public void DebugSettings()
        {
            if (string.IsNullOrEmpty(SettingsName))
            {
                return;
            }

            Console.WriteLine("");
            Console.WriteLine(">>>>> StyleLine Settings <<<<<");
            Console.WriteLine(SettingsName);
            Console.WriteLine("LineColor=" + LineColor.ToString());
            Console.WriteLine("LineStyle=" + LineStyle.ToString());
            Console.WriteLine("LineWidth=" + LineWidth.ToString());
        }

        private bool disposed = false;

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            this.disposed = true;
        }
    }
}
