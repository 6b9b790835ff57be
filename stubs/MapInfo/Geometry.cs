// Stand-in for the GIS engine that 004 is written against: its geometry (namespace MapInfo.Geometry).
// A plain stand-in that lets the project's code run, written from 004's calls alone. What it does:
// shapes keep the points and rectangles they are made of and give their bounds and centroid; the
// distance between two shapes is the great-circle distance between their centres (longitude and
// latitude in degrees); an area is the rings' planar area with degrees taken as miles at the
// ring's latitude; a buffer is the bounds widened by the distance. What it doesn't do: there is
// one coordinate system (longitude/latitude), no projection, and no overlay: a difference leaves
// the shape as it was and shapes intersect when their bounds do.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace MapInfo.Geometry
{
    public enum AreaUnit { SquareMiles }
    public enum CurveSegmentType { Linear }
    public enum DistanceType { Spherical }
    public enum DistanceUnit { Mile, Kilometer, Rod }
    public enum GeometryType { Point, Line, Polygon, MultiPolygon, Text, ColorMap, SimpleArea, SimpleRoundArea }

    public struct DPoint
    {
        public double x, y;
        public DPoint(double x, double y) { this.x = x; this.y = y; }
    }

    public struct DRect
    {
        public double x1, y1, x2, y2;
        public DRect(double x1, double y1, double x2, double y2) { this.x1 = x1; this.y1 = y1; this.x2 = x2; this.y2 = y2; }
        public DRect(DPoint a, DPoint b) : this(Math.Min(a.x, b.x), Math.Min(a.y, b.y), Math.Max(a.x, b.x), Math.Max(a.y, b.y)) { }
        public double Width() { return x2 - x1; }
        internal DPoint Center { get { return new DPoint((x1 + x2) / 2, (y1 + y2) / 2); } }

        internal static DRect Union(IEnumerable<DRect> rects)
        {
            List<DRect> list = rects.ToList();
            return new DRect(list.Min(r => r.x1), list.Min(r => r.y1), list.Max(r => r.x2), list.Max(r => r.y2));
        }

        internal static DRect Of(IEnumerable<DPoint> points)
        {
            List<DPoint> list = points.ToList();
            return list.Count == 0 ? new DRect() : new DRect(list.Min(p => p.x), list.Min(p => p.y), list.Max(p => p.x), list.Max(p => p.y));
        }
    }

    public class CoordSys
    {
        internal static readonly CoordSys LongLat = new CoordSys();
        CoordSys() { }
        public DistanceUnit Units { get { return DistanceUnit.Mile; } }

        public static string DistanceUnitAbbreviation(DistanceUnit unit)
        {
            return unit == DistanceUnit.Kilometer ? "km" : unit == DistanceUnit.Rod ? "rd" : "mi";
        }
    }

    public class Distance
    {
        public Distance() { }
        public Distance(double value, DistanceUnit unit) { Value = value; Unit = unit; }
        public double Value { get; set; }
        public DistanceUnit Unit { get; set; }
    }

    public class Envelope
    {
        public Envelope(CoordSys coordSys, DRect bounds) { Bounds = bounds; }
        internal DRect Bounds;
    }

    public abstract class Geometry
    {
        internal Geometry(CoordSys coordSys) { CoordSys = coordSys ?? CoordSys.LongLat; }
        public CoordSys CoordSys { get; private set; }
    }

    public abstract class FeatureGeometry : Geometry
    {
        internal const double MilesPerDegree = 69.09;
        internal FeatureGeometry(CoordSys coordSys) : base(coordSys) { }

        internal static double MilesPer(DistanceUnit unit)
        {
            return unit == DistanceUnit.Kilometer ? 0.621371192 : unit == DistanceUnit.Rod ? 1.0 / 320 : 1.0;
        }

        public abstract DRect Bounds { get; }
        public Point Centroid { get { return new Point(CoordSys, Bounds.Center); } }

        /// <summary>
        /// The resolution argument is ignored here, while the library uses it to set how many
        /// segments approximate the rounded edges of the buffer.
        /// </summary>
        public FeatureGeometry Buffer(double distance, DistanceUnit unit, int resolution)
        {
            double d = distance * MilesPer(unit) / MilesPerDegree;
            DRect b = Bounds;
            return new MultiPolygon(CoordSys, CurveSegmentType.Linear, new[] {
                new DPoint(b.x1 - d, b.y1 - d), new DPoint(b.x2 + d, b.y1 - d), new DPoint(b.x2 + d, b.y2 + d), new DPoint(b.x1 - d, b.y2 + d) });
        }

        public FeatureGeometry Difference(FeatureGeometry other) { return this; }

        public bool Intersects(FeatureGeometry other)
        {
            DRect a = Bounds, b = other.Bounds;
            return a.x1 <= b.x2 && b.x1 <= a.x2 && a.y1 <= b.y2 && b.y1 <= a.y2;
        }

        public double Distance(FeatureGeometry other, DistanceUnit unit, DistanceType type, bool useCentroids)
        {
            DPoint a = Bounds.Center, b = other.Bounds.Center;
            double rad = Math.PI / 180, dLat = (b.y - a.y) * rad, dLon = (b.x - a.x) * rad;
            double h = Math.Pow(Math.Sin(dLat / 2), 2) + Math.Cos(a.y * rad) * Math.Cos(b.y * rad) * Math.Pow(Math.Sin(dLon / 2), 2);
            return 2 * 3958.8 * Math.Asin(Math.Min(1, Math.Sqrt(h))) / MilesPer(unit);
        }
    }

    public class Point : FeatureGeometry
    {
        public Point(CoordSys coordSys, DPoint point) : base(coordSys) { X = point.x; Y = point.y; }
        public Point(CoordSys coordSys, Point point) : this(coordSys, point.X, point.Y) { }
        public Point(CoordSys coordSys, double x, double y) : base(coordSys) { X = x; Y = y; }
        public double X { get; private set; }
        public double Y { get; private set; }
        public override DRect Bounds { get { return new DRect(X, Y, X, Y); } }
    }

    public class Rectangle : FeatureGeometry
    {
        public Rectangle(CoordSys coordSys, DRect rect) : base(coordSys) { Data = rect; }
        public DRect Data { get; private set; }
        public override DRect Bounds { get { return Data; } }
        public bool ContainsPoint(DPoint p) { return p.x >= Data.x1 && p.x <= Data.x2 && p.y >= Data.y1 && p.y <= Data.y2; }
    }

    public class Ellipse : FeatureGeometry
    {
        public Ellipse(CoordSys coordSys, DRect rect) : base(coordSys) { Data = rect; }
        public DRect Data { get; private set; }
        public override DRect Bounds { get { return Data; } }
    }

    public class LegacyText : FeatureGeometry
    {
        internal LegacyText(CoordSys coordSys, DRect bounds, string caption) : base(coordSys) { TextBounds = bounds; Caption = caption; }
        public string Caption { get; private set; }
        public DRect TextBounds { get; private set; }
        public override DRect Bounds { get { return TextBounds; } }
    }

    public abstract class CurveSegment : Geometry
    {
        internal CurveSegment(CoordSys coordSys) : base(coordSys) { }
    }

    public class LineString : CurveSegment
    {
        internal readonly DPoint[] Points;
        public LineString(CoordSys coordSys, DPoint[] points) : base(coordSys) { Points = points; }
        public int ControlPointCount { get { return Points.Length; } }
        public DPoint this[int index] { get { return Points[index]; } }
    }

    public class CurveSegmentList : Geometry
    {
        internal readonly List<CurveSegment> Segments = new List<CurveSegment>();
        internal CurveSegmentList(CoordSys coordSys) : base(coordSys) { }
        public int CurveSegmentCount { get { return Segments.Count; } }
        public CurveSegment this[int index] { get { return Segments[index]; } }
        internal IEnumerable<DPoint> Points { get { return Segments.OfType<LineString>().SelectMany(s => s.Points); } }
    }

    public class Curve : CurveSegmentList
    {
        public Curve(CoordSys coordSys, LineString lineString) : base(coordSys) { Segments.Add(lineString); }
    }

    public class Ring : Curve
    {
        public Ring(CoordSys coordSys, LineString lineString) : base(coordSys, lineString) { }

        internal double SquareMiles
        {
            get
            {
                DPoint[] p = Points.ToArray();
                double sum = 0, latitude = p.Length == 0 ? 0 : p.Average(q => q.y) * Math.PI / 180;
                for (int i = 0; i < p.Length; i++) sum += p[i].x * p[(i + 1) % p.Length].y - p[(i + 1) % p.Length].x * p[i].y;
                return Math.Abs(sum) / 2 * FeatureGeometry.MilesPerDegree * FeatureGeometry.MilesPerDegree * Math.Cos(latitude);
            }
        }
    }

    public class Polygon : Geometry
    {
        internal Polygon(CoordSys coordSys, Ring exterior) : base(coordSys) { Exterior = exterior; }
        public Ring Exterior { get; private set; }
        /// <summary>
        /// InteriorCount is always 0 and Interior always throws in this stub, so polygons here
        /// never have holes, while the library's polygons can hold interior rings.
        /// </summary>
        public int InteriorCount { get { return 0; } }
        public bool IsGeometryPart { get { return true; } }
        public Ring Interior(int index) { throw new ArgumentOutOfRangeException("index"); }
    }

    // Each ring is the exterior of one polygon.
    public class MultiPolygon : FeatureGeometry, IEnumerable
    {
        readonly List<Polygon> polygons;

        public MultiPolygon(CoordSys coordSys, Ring[] rings) : base(coordSys)
        {
            polygons = rings.Select(r => new Polygon(coordSys, r)).ToList();
        }

        public MultiPolygon(CoordSys coordSys, CurveSegmentType type, DPoint[] points)
            : this(coordSys, new[] { new Ring(coordSys, new LineString(coordSys, points)) }) { }

        public int PolygonCount { get { return polygons.Count; } }
        public IEnumerator GetEnumerator() { return polygons.GetEnumerator(); }
        public double Area(AreaUnit unit) { return polygons.Sum(p => p.Exterior.SquareMiles); }
        public override DRect Bounds { get { return DRect.Of(polygons.SelectMany(p => p.Exterior.Points)); } }
    }

    public class MultiCurve : FeatureGeometry
    {
        readonly List<Curve> curves = new List<Curve>();
        public MultiCurve(CoordSys coordSys, Curve curve) : base(coordSys) { curves.Add(curve); }
        public int CurveCount { get { return curves.Count; } }
        public Curve this[int index] { get { return curves[index]; } }
        public override DRect Bounds { get { return DRect.Of(curves.SelectMany(c => c.Points)); } }
    }
}
