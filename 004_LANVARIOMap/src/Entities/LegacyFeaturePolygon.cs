/*
 * Copies a MapInfo Polygon's exterior ring and any interior rings into plain lists of LegacyPoint,
 * so the shape can be held apart from the MapInfo geometry. The Polygon constructor reads the
 * first curve segment of the exterior and of each interior ring, casts it to LineString and copies
 * it point by point through the LegacyPoint DPoint constructor.
 */
using System;
using System.Collections.Generic;
using MapInfo.Geometry;

namespace LANVARIO.Map.Entities
{
    public class LegacyFeaturePolygon : IDisposable
    {
        /// <summary>
        /// Left null by the Polygon constructor when the exterior is null or has no curve segments.
        /// </summary>
        public List<LegacyPoint> ExteriorPoints;
        /// <summary>
        /// Only created when the polygon is a geometry part with at least one interior; otherwise
        /// it stays null.
        /// </summary>
        public List<List<LegacyPoint>> InteriorRings;

        public LegacyFeaturePolygon()
        {
            ExteriorPoints = new List<LegacyPoint>();
        }

        public LegacyFeaturePolygon(Polygon poly)
        {
            if (poly.Exterior != null && poly.Exterior.CurveSegmentCount > 0)
            {
                // Only segment 0 is read, and the cast throws InvalidCastException if that segment
                // is not a LineString.
                LineString lineString = (LineString)poly.Exterior[0];
                GetExteriorLineStringPoints(lineString);
            }

            if (poly.IsGeometryPart && poly.InteriorCount > 0)
            {
                // GetInteriorLineStringPoints appends to InteriorRings, so the list must exist
                // before the loop starts.
                InteriorRings = new List<List<LegacyPoint>>();
                for (int i = 0; i < poly.InteriorCount; i ++)
                {
                    LineString lineString = (LineString)(poly.Interior(i)[0]);
                    GetInteriorLineStringPoints(lineString);
                }
            }
        }

        private void GetExteriorLineStringPoints(LineString lineString)
        {
            // Replaces the list rather than appending, so a call leaves only the points of the
            // given line string.
            ExteriorPoints = new List<LegacyPoint>();
            for (int i = 0; i < lineString.ControlPointCount; i ++)
            {
                ExteriorPoints.Add(new LegacyPoint(lineString[i]));
            }
        }

        private void GetInteriorLineStringPoints(LineString lineString)
        {
            List<LegacyPoint> tempPointList = new List<LegacyPoint>();
            for (int i = 0; i < lineString.ControlPointCount; i ++)
            {
                tempPointList.Add(new LegacyPoint(lineString[i]));
            }

            InteriorRings.Add(tempPointList);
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
