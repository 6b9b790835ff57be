/*
 * A plain X and Y pair that can be built empty, from two doubles or from a MapInfo DPoint, and
 * printed for debugging; LegacyFeaturePolygon uses the DPoint form for each ring vertex.
 */
using System;
using MapInfo.Geometry;

namespace LANVARIO.Map.Entities
{
    public class LegacyPoint : IDisposable
    {
        public string SettingsName { get; set; }

        public double X { get; set; }

        public double Y { get; set; }

        /// <summary>
        /// Leaves X and Y at 0 and SettingsName null, so DebugSettings prints nothing for such a
        /// point.
        /// </summary>
        public LegacyPoint()
        {
        }

        public LegacyPoint(double x, double y)
        {
            X = x;
            Y = y;
        }

        /// <summary>
        /// Copies the DPoint's x and y fields; the point keeps no reference to the MapInfo object.
        /// </summary>
        public LegacyPoint(DPoint dpt)
        {
            X = dpt.x;
            Y = dpt.y;
        }

        /// <summary>
        /// Output lines are prefixed with SettingsName, e.g. P1 with X 3.5 prints P1_X=3.5.
        /// </summary>
        public void DebugSettings()
        {
            if (string.IsNullOrEmpty(SettingsName))
            {
                return;
            }

            Console.WriteLine("");
            Console.WriteLine(">>>>> Point Settings <<<<<");
            Console.WriteLine(SettingsName + "_X=" + X.ToString());
            Console.WriteLine(SettingsName + "_Y=" + Y.ToString());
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
