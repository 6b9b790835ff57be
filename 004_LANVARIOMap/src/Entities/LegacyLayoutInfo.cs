/*
 * Holds a page layout: a title and its text style, the printer orientation, and a list of
 * LegacyLayoutItem entries with a stored item count. DebugSettings prints the title style first
 * when present, then the layout values, then each item in list order.
 */
using System;
using System.Collections.Generic;

namespace LANVARIO.Map.Entities
{
    public class LegacyLayoutInfo : IDisposable
    {
        public string SettingsName { get; set; }

        public LegacyStyleText TitleStyleSettings { get; set; }
        public LegacyLayoutPrinterOrientation PrinterOrientation { get; set; }
        public string Title { get; set; }
        /// <summary>
        /// Kept apart from LayoutItems; nothing here keeps the two in step.
        /// </summary>
        public int TotalItems { get; set; }
        public List<LegacyLayoutItem> LayoutItems;

        public LegacyLayoutInfo()
        {
            // Starts empty so the item loop in DebugSettings has a list to walk.
            LayoutItems = new List<LegacyLayoutItem>();
        }

        public void DebugSettings()
        {
            if (string.IsNullOrEmpty(SettingsName))
            {
                return;
            }

            Console.WriteLine("");
            Console.WriteLine(">>>>> LayoutInfo Settings <<<<<");
            Console.WriteLine(SettingsName);
            // TitleStyleSettings may be null, and its own DebugSettings also needs a SettingsName
            // before it prints anything.
            if (TitleStyleSettings != null)
            {
                TitleStyleSettings.DebugSettings();
            }

            Console.WriteLine("PrinterOrientation=" + PrinterOrientation.ToString());
            Console.WriteLine("Title=" + Title);
            Console.WriteLine("TotalItems=" + TotalItems.ToString());
            foreach (LegacyLayoutItem temp in LayoutItems)
            {
                temp.DebugSettings();
            }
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
