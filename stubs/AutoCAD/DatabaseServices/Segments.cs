// Stand-in for AutoCAD: the line and arc pieces that the curve entities are made of, with the plane
// geometry they share (closest points, intersections, lengths) and their conversion to NetTopologySuite.
using Autodesk.AutoCAD.Geometry;
using NetTopologySuite.Geometries;
using NtsPoint = NetTopologySuite.Geometries.Point;
using NtsGeometry = NetTopologySuite.Geometries.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices;

/// <summary>One piece of a curve, in the XY plane at a given elevation; t runs from 0 to 1.</summary>
internal abstract class Seg
{
    public abstract Point3d At(double t);
    public abstract double Length { get; }
    /// <summary>The t of the closest point; extended pieces may go past 0..1 (a line's line, an arc's circle).</summary>
    public abstract double ClosestT(Point3d p, bool extend);
    public abstract Vector3d Tangent(double t);
    public abstract Seg Part(double t0, double t1);
    public abstract Seg Offset(double d);
    public abstract Seg Transformed(Matrix3d m);
    public Point3d Start => At(0);
    public Point3d End => At(1);
    /// <summary>Points along the piece (arcs in steps of at most 5 degrees), the end point excluded.</summary>
    public abstract IEnumerable<Point3d> Sample();

    public static Seg FromBulge(Point3d a, Point3d b, double bulge)
    {
        if (bulge == 0 || a.DistanceTo(b) < 1e-12) return new LineSeg(a, b);
        double theta = 4 * Math.Atan(bulge), d = a.DistanceTo(b);
        var mid = new Point3d((a.X + b.X) / 2, (a.Y + b.Y) / 2, a.Z);
        var chord = (b - a) / d; var left = new Vector3d(-chord.Y, chord.X, 0);
        var center = mid + left * (d / 2 / Math.Tan(theta / 2));
        double r = center.DistanceTo(a);
        return new ArcSeg(center, r, Math.Atan2(a.Y - center.Y, a.X - center.X), theta);
    }
}

internal sealed class LineSeg(Point3d a, Point3d b) : Seg
{
    public readonly Point3d A = a, B = b;
    public override Point3d At(double t) => A + (B - A) * t;
    public override double Length => A.DistanceTo(B);
    public override double ClosestT(Point3d p, bool extend)
    {
        var d = B - A; double l = d.X * d.X + d.Y * d.Y;
        if (l == 0) return 0;
        double t = ((p.X - A.X) * d.X + (p.Y - A.Y) * d.Y) / l;
        return extend ? t : Math.Max(0, Math.Min(1, t));
    }
    public override Vector3d Tangent(double t) => B - A;
    public override Seg Part(double t0, double t1) => new LineSeg(At(t0), At(t1));
    public override Seg Offset(double d)
    {
        var v = (B - A).GetNormal(); var right = new Vector3d(v.Y, -v.X, 0) * d;
        return new LineSeg(A + right, B + right);
    }
    public override Seg Transformed(Matrix3d m) => new LineSeg(m * A, m * B);
    public override IEnumerable<Point3d> Sample() { yield return A; }
}

/// <summary>An arc about Center from StartAngle through Sweep radians (positive counter-clockwise).</summary>
internal sealed class ArcSeg(Point3d center, double radius, double startAngle, double sweep) : Seg
{
    public readonly Point3d Center = center;
    public readonly double Radius = radius, StartAngle = startAngle, Sweep = sweep;
    public override Point3d At(double t)
    {
        double a = StartAngle + Sweep * t;
        return new Point3d(Center.X + Radius * Math.Cos(a), Center.Y + Radius * Math.Sin(a), Center.Z);
    }
    public double Bulge => Math.Tan(Sweep / 4);
    public override double Length => Math.Abs(Sweep) * Radius;
    public override double ClosestT(Point3d p, bool extend)
    {
        double a = Math.Atan2(p.Y - Center.Y, p.X - Center.X);
        double rel = Sweep >= 0 ? Norm(a - StartAngle) : Norm(StartAngle - a);
        if (rel > 2 * Math.PI - 1e-9) rel = 0;
        double t = rel / Math.Abs(Sweep);
        if (t <= 1 || extend) return t;
        // past the end: the nearer end point
        return At(0).DistanceTo(p) <= At(1).DistanceTo(p) ? 0 : 1;
    }
    internal static double Norm(double a) { a %= 2 * Math.PI; return a < 0 ? a + 2 * Math.PI : a; }
    public override Vector3d Tangent(double t)
    {
        double a = StartAngle + Sweep * t; var v = new Vector3d(-Math.Sin(a), Math.Cos(a), 0) * Radius * Sweep;
        return v;
    }
    public override Seg Part(double t0, double t1) => new ArcSeg(Center, Radius, StartAngle + Sweep * t0, Sweep * (t1 - t0));
    public override Seg Offset(double d) => new ArcSeg(Center, Math.Max(0, Radius + (Sweep >= 0 ? d : -d)), StartAngle, Sweep);
    public override Seg Transformed(Matrix3d m)
    {
        var c = m * Center; var s = m * At(0); var e = m * At(1);
        bool mirrored = (m * Vector3d.XAxis).CrossProduct(m * Vector3d.YAxis).Z < 0;
        double start = Math.Atan2(s.Y - c.Y, s.X - c.X);
        return new ArcSeg(c, c.DistanceTo(s), start, mirrored ? -Sweep : Sweep);
    }
    public override IEnumerable<Point3d> Sample()
    {
        int n = Math.Max(2, (int)Math.Ceiling(Math.Abs(Sweep) / (Math.PI / 36)));
        for (int i = 0; i < n; i++) yield return At((double)i / n);
    }
}

internal static class SegMath
{
    internal const double Eps = 1e-8;
    public static readonly GeometryFactory Factory = new();

    /// <summary>Crossings of two pieces, as (t on a, t on b); extended pieces are taken as whole lines or circles.</summary>
    public static IEnumerable<(double ta, double tb)> Cross(Seg a, Seg b, bool extendA, bool extendB)
    {
        var found = new List<(double, double)>();
        foreach (var p in RawCross(a, b))
        {
            double ta = a.ClosestT(p, true), tb = b.ClosestT(p, true);
            if (a is ArcSeg && !extendA && ta > 1 + 1e-9) continue;
            if (b is ArcSeg && !extendB && tb > 1 + 1e-9) continue;
            if (!extendA && (ta < -1e-9 || ta > 1 + 1e-9)) continue;
            if (!extendB && (tb < -1e-9 || tb > 1 + 1e-9)) continue;
            found.Add((Math.Max(extendA ? double.MinValue : 0, Math.Min(extendA ? double.MaxValue : 1, ta)), Math.Max(extendB ? double.MinValue : 0, Math.Min(extendB ? double.MaxValue : 1, tb))));
        }
        return found;
    }

    /// <summary>Crossing points of the whole lines or circles that carry two pieces.</summary>
    private static IEnumerable<Point3d> RawCross(Seg a, Seg b)
    {
        switch (a, b)
        {
            case (LineSeg l1, LineSeg l2):
                {
                    var d1 = l1.B - l1.A; var d2 = l2.B - l2.A;
                    double den = d1.X * d2.Y - d1.Y * d2.X;
                    if (Math.Abs(den) < 1e-14 * (d1.Length * d2.Length + 1e-300)) yield break;
                    double t = ((l2.A.X - l1.A.X) * d2.Y - (l2.A.Y - l1.A.Y) * d2.X) / den;
                    yield return l1.At(t);
                    break;
                }
            case (LineSeg l, ArcSeg c): foreach (var p in LineCircle(l, c)) yield return p; break;
            case (ArcSeg c, LineSeg l): foreach (var p in LineCircle(l, c)) yield return p; break;
            case (ArcSeg c1, ArcSeg c2):
                {
                    double dx = c2.Center.X - c1.Center.X, dy = c2.Center.Y - c1.Center.Y, d = Math.Sqrt(dx * dx + dy * dy);
                    if (d < 1e-12 || d > c1.Radius + c2.Radius + 1e-9 || d < Math.Abs(c1.Radius - c2.Radius) - 1e-9) yield break;
                    double x = (d * d + c1.Radius * c1.Radius - c2.Radius * c2.Radius) / (2 * d);
                    double h = Math.Sqrt(Math.Max(0, c1.Radius * c1.Radius - x * x));
                    double mx = c1.Center.X + dx * x / d, my = c1.Center.Y + dy * x / d;
                    yield return new Point3d(mx - dy * h / d, my + dx * h / d, c1.Center.Z);
                    if (h > 1e-12) yield return new Point3d(mx + dy * h / d, my - dx * h / d, c1.Center.Z);
                    break;
                }
        }
    }

    private static IEnumerable<Point3d> LineCircle(LineSeg l, ArcSeg c)
    {
        var d = l.B - l.A; double fx = l.A.X - c.Center.X, fy = l.A.Y - c.Center.Y;
        double A = d.X * d.X + d.Y * d.Y, B = 2 * (fx * d.X + fy * d.Y), C = fx * fx + fy * fy - c.Radius * c.Radius;
        if (A == 0) yield break;
        double disc = B * B - 4 * A * C;
        if (disc < -1e-12 * A * c.Radius * c.Radius) yield break;
        disc = Math.Sqrt(Math.Max(0, disc));
        yield return l.At((-B - disc) / (2 * A));
        if (disc > 1e-12) yield return l.At((-B + disc) / (2 * A));
    }

    /// <summary>The ring through the pieces' sampled points.</summary>
    public static Coordinate[] Ring(IList<Seg> segs)
    {
        var pts = segs.SelectMany(s => s.Sample()).Select(p => new Coordinate(p.X, p.Y)).ToList();
        if (pts.Count == 0) return [];
        pts.Add(pts[0].Copy());
        return pts.ToArray();
    }
    public static Coordinate[] Path(IList<Seg> segs)
    {
        var pts = segs.SelectMany(s => s.Sample()).Select(p => new Coordinate(p.X, p.Y)).ToList();
        if (segs.Count > 0) { var e = segs[segs.Count - 1].End; pts.Add(new Coordinate(e.X, e.Y)); }
        return pts.ToArray();
    }
    /// <summary>The area a closed run of pieces encloses, as a valid polygon (self-crossings resolved).</summary>
    public static NtsGeometry Polygon(IList<Seg> segs)
    {
        // The polygon follows the chords that Sample gives (arcs in steps of at most 5 degrees),
        // so any area or containment test taken from it is measured against those chords rather
        // than the true arcs, unlike AutoCAD, whose curves and regions keep arcs exact.
        var ring = Ring(segs);
        if (ring.Length < 4) return Factory.CreatePolygon();
        var poly = Factory.CreatePolygon(ring);
        return poly.IsValid ? poly : poly.Buffer(0);
    }
    /// <summary>Closed polylines (no bulges) for the rings of a polygonal geometry.</summary>
    public static IEnumerable<Polyline> ToPolylines(NtsGeometry g, double elevation)
    {
        for (int i = 0; i < g.NumGeometries; i++)
        {
            if (g.GetGeometryN(i) is not NetTopologySuite.Geometries.Polygon p || p.IsEmpty) continue;
            yield return FromRing(p.ExteriorRing, elevation);
            foreach (var hole in p.InteriorRings) yield return FromRing(hole, elevation);
        }
    }
    /// <summary>
    /// Every vertex gets bulge 0, so arcs that reached NetTopologySuite come back as runs of short
    /// straight pieces, while AutoCAD's own region and boolean results keep arcs as arcs.
    /// </summary>
    public static Polyline FromRing(LineString ring, double elevation)
    {
        var pl = new Polyline { Elevation = elevation };
        var cs = ring.Coordinates;
        int n = cs.Length - (ring.IsClosed ? 1 : 0);
        for (int i = 0; i < n; i++) pl.AddVertexAt(pl.NumberOfVertices, new Point2d(cs[i].X, cs[i].Y), 0, 0, 0);
        pl.Closed = ring.IsClosed;
        return pl;
    }
    public static bool Contains(NtsGeometry g, Point3d p) => g.Covers(new NtsPoint(p.X, p.Y));
}
