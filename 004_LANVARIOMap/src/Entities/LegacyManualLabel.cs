/*
 * Records one hand-placed label: the key of the feature it belongs to, an anchor point, a MapInfo
 * callout line type and alignment, an angle, offset, selection state and caption text, and prints
 * them for debugging.
 */
using System;
using MapInfo.Text;

namespace LANVARIO.Map.Entities
{
    public class LegacyManualLabel : IDisposable
    {
        public string SettingsName { get; set; }

        /// <summary>
        /// Ties the label to a feature by key only; nothing in this class looks the feature up.
        /// </summary>
        public string FeatureKey { get; set; }

        public double AnchorX { get; set; }

        public double AnchorY { get; set; }

        /// <summary>
        /// LineType and Position use MapInfo.Text types directly, so this entity depends on that
        /// library.
        /// </summary>
        public CalloutLineType LineType { get; set; }

        public double Angle { get; set; }

        public bool MultiSegment { get; set; }

        public int Offset { get; set; }

        public Alignment Position { get; set; }

        public bool Selected { get; set; }

        public string Caption { get; set; }

        /// <summary>
        /// Writes nothing unless SettingsName is set; Caption and FeatureKey print as empty text
        /// when null, since string concatenation treats null as empty.
        /// </summary>
        public void DebugSettings()
        {
            if (string.IsNullOrEmpty(SettingsName))
            {
                return;
            }

            Console.WriteLine("");
            Console.WriteLine(">>>>> ManualLabel Settings <<<<<");
            Console.WriteLine(SettingsName);
            Console.WriteLine("FeatureKey=" + FeatureKey);
            Console.WriteLine("AnchorX=" + AnchorX.ToString());
            Console.WriteLine("AnchorY=" + AnchorY.ToString());
            Console.WriteLine("LineType=" + LineType.ToString());
            Console.WriteLine("Angle=" + Angle.ToString());
            Console.WriteLine("MultiSegment=" + MultiSegment.ToString());
            Console.WriteLine("Offset=" + Offset.ToString());
            Console.WriteLine("Position=" + Position.ToString());
            Console.WriteLine("Selected=" + Selected.ToString());
            Console.WriteLine("Caption=" + Caption);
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
