/*
 * Describes one item placed on a layout: a key, visibility, layout and theme type, and an integer
 * position and size.
 */
using System;

namespace LANVARIO.Map.Entities
{
    public class LegacyLayoutItem : IDisposable
    {
        public string SettingsName { get; set; }
        public string Key { get; set; }
        public bool Visible { get; set; }
        public LegacyLayoutType LayoutType { get; set; }
        public LegacyThemeType ThemeType { get; set; }
        public int Left { get; set; }
        public int Top { get; set; }
        public int Width { get; set; }
        public int Height { get; set; }

        /// <summary>
        /// Items start visible; Left, Top, Width and Height start at zero and the two enums at
        /// their default value.
        /// </summary>
        public LegacyLayoutItem()
        {
            this.Visible = true;
        }

        /// <summary>
        /// Each output line is prefixed with SettingsName, e.g. Item1 with Left 10 prints
        /// Item1_Left=10; LayoutType is labelled _Type and ThemeType _SubType.
        /// </summary>
        public void DebugSettings()
        {
            if (string.IsNullOrEmpty(SettingsName))
            {
                return;
            }

            Console.WriteLine("");
            Console.WriteLine(">>>>> LayoutItem Settings <<<<<");
            Console.WriteLine(SettingsName + "_Key=" + Key);
            Console.WriteLine(SettingsName + "_Visible=" + Visible.ToString());
            Console.WriteLine(SettingsName + "_Type=" + LayoutType.ToString());
            Console.WriteLine(SettingsName + "_SubType=" + ThemeType.ToString());
            Console.WriteLine(SettingsName + "_Left=" + Left.ToString());
            Console.WriteLine(SettingsName + "_Top=" + Top.ToString());
            Console.WriteLine(SettingsName + "_Width=" + Width.ToString());
            Console.WriteLine(SettingsName + "_Height=" + Height.ToString());
        }

        private bool disposed = false;

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Only records that disposal happened; no other state is released.
        /// </summary>
        private void Dispose(bool disposing)
        {
            this.disposed = true;
        }
    }
}
