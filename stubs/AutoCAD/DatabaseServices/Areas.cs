// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices area entities: Hatch, Region and MPolygon, whose
// area work is handed on to NetTopologySuite (arcs approximated by segments).
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using NetTopologySuite.Geometries;
using NetTopologySuite.Geometries.Utilities;
using NtsGeometry = NetTopologySuite.Geometries.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices;

[Flags]
public enum HatchLoopTypes { Default = 0, External = 1, Polyline = 2, Derived = 4, Textbox = 8, Outermost = 16, NotClosed = 32, SelfIntersecting = 64, TextIsland = 128, Duplicate = 256 }
public enum HatchPatternType { UserDefined = 0, PreDefined = 1, CustomDefined = 2 }
public enum HatchStyle { Normal = 0, Outer = 1, Ignore = 2 }
public enum HatchObjectType { HatchObject = 0, GradientObject = 1 }
public enum GradientPatternType { PreDefinedGradient = 0, UserDefinedGradient = 1 }
public enum HatchEdgeType { Line = 1, CircularArc = 2, EllipticalArc = 3, Spline = 4 }
public enum BooleanOperationType { BoolUnite = 0, BoolIntersect = 1, BoolSubtract = 2, BoolOperUnite = BoolUnite, BoolOperIntersect = BoolIntersect, BoolOperSubtract = BoolSubtract }

public class BulgeVertex
{
    public BulgeVertex(Point2d vertex, double bulge) { Vertex = vertex; Bulge = bulge; }
    public Point2d Vertex { get; set; }
    public double Bulge { get; set; }
}

public class BulgeVertexCollection : List<BulgeVertex> { }

public class HatchLoop
{
    public HatchLoop() { }
    public HatchLoop(HatchLoopTypes type) { LoopType = type; }
    public HatchLoopTypes LoopType { get; set; }
    public bool IsPolyline => (LoopType & HatchLoopTypes.Polyline) != 0;
    public BulgeVertexCollection Polyline { get; set; } = [];
    public Curve2dCollection Curves { get; set; } = new();
    /// <summary>The loop as closed pieces.</summary>
    internal List<Seg> Segs(double z)
    {
        var segs = new List<Seg>();
        if (IsPolyline)
        {
            var p = Polyline;
            int n = p.Count;
            if (n > 1 && p[0].Vertex.IsEqualTo(p[n - 1].Vertex)) n--;
            for (int i = 0; i < n; i++)
                segs.Add(Seg.FromBulge(new Point3d(p[i].Vertex.X, p[i].Vertex.Y, z), new Point3d(p[(i + 1) % n].Vertex.X, p[(i + 1) % n].Vertex.Y, z), p[i].Bulge));
            return segs;
        }
        foreach (Curve2d c in Curves)
        {
            Point3d P(Point2d q) => new(q.X, q.Y, z);
            switch (c)
            {
                case LineSegment2d l: segs.Add(new LineSeg(P(l.StartPoint), P(l.EndPoint))); break;
                case CircularArc2d a:
                    {
                        double sweep = a.EndAngle - a.StartAngle;
                        segs.Add(a.IsClockWise ? new ArcSeg(P(a.Center), a.Radius, a.EndAngle, -sweep) : new ArcSeg(P(a.Center), a.Radius, a.StartAngle, sweep));
                        break;
                    }
                default:
                    // Splines, ellipses and any other edge become 36 straight chords here, where
                    // AutoCAD keeps the exact curve.
                    for (int k = 0; k < 36; k++) segs.Add(new LineSeg(P(c.EvaluatePoint(k / 36.0)), P(c.EvaluatePoint((k + 1) / 36.0))));
                    break;
            }
        }
        return segs;
    }
    internal static HatchLoop FromSegs(IEnumerable<Seg> segs, HatchLoopTypes type)
    {
        var loop = new HatchLoop(type | HatchLoopTypes.Polyline);
        foreach (var s in segs) loop.Polyline.Add(new BulgeVertex(new Point2d(s.Start.X, s.Start.Y), s is ArcSeg a ? a.Bulge : 0));
        return loop;
    }
}

/// <summary>Areas as NetTopologySuite geometry.</summary>
internal static class Areas
{
    /// <summary>The area inside an odd number of the loops.</summary>
    public static NtsGeometry EvenOdd(IEnumerable<List<Seg>> loops)
    {
        NtsGeometry g = SegMath.Factory.CreatePolygon();
        foreach (var loop in loops) g = g.SymmetricDifference(SegMath.Polygon(loop));
        return g;
    }
    /// <summary>The closed loops that curves make: each closed curve, and open curves chained end to end.</summary>
    public static List<List<Seg>> Loops(IEnumerable<Entity> entities)
    {
        var loops = new List<List<Seg>>(); var open = new List<List<Seg>>();
        foreach (var e in entities)
        {
            switch (e)
            {
                case Region r: loops.AddRange(r.RingSegs()); break;
                case Curve c when c.Closed || (c.Segs.Count > 0 && c.StartPoint.DistanceTo(c.EndPoint) < 1e-8): loops.Add([.. c.Segs]); break;
                case Curve c: open.Add([.. c.Segs]); break;
            }
        }
        while (open.Count > 0)
        {
            var chain = open[0]; open.RemoveAt(0);
            bool grew = true;
            while (grew && chain[0].Start.DistanceTo(chain[chain.Count - 1].End) > 1e-6)
            {
                grew = false;
                for (int i = 0; i < open.Count; i++)
                {
                    var o = open[i]; var end = chain[chain.Count - 1].End;
                    if (o[0].Start.DistanceTo(end) < 1e-6) chain.AddRange(o);
                    else if (o[o.Count - 1].End.DistanceTo(end) < 1e-6) chain.AddRange(o.AsEnumerable().Reverse().Select(s => s.Part(1, 0)));
                    else continue;
                    open.RemoveAt(i); grew = true; break;
                }
            }
            if (chain[0].Start.DistanceTo(chain[chain.Count - 1].End) <= 1e-6) loops.Add(chain);
        }
        return loops;
    }
    public static List<Seg> RingSegs(LineString ring, double z)
    {
        var c = ring.Coordinates; var segs = new List<Seg>();
        for (int i = 0; i + 1 < c.Length; i++) segs.Add(new LineSeg(new Point3d(c[i].X, c[i].Y, z), new Point3d(c[i + 1].X, c[i + 1].Y, z)));
        return segs;
    }
    public static NtsGeometry Transform(NtsGeometry g, Matrix3d m)
    {
        var t = new AffineTransformation(m[0, 0], m[0, 1], m[0, 3], m[1, 0], m[1, 1], m[1, 3]);
        return t.Transform(g);
    }
}

public class Hatch : Entity
{
    private List<HatchLoop> loops = [];
    public string PatternName { get; private set; } = "SOLID";
    public HatchPatternType PatternType { get; private set; } = HatchPatternType.PreDefined;
    public double PatternScale { get; set; } = 1;
    public double PatternAngle { get; set; }
    public double PatternSpace { get; set; } = 1;
    public bool PatternDouble { get; set; }
    public HatchStyle HatchStyle { get; set; }
    public HatchObjectType HatchObjectType { get; set; }
    public bool Associative { get; set; }
    public double Elevation { get; set; }
    public Vector3d Normal { get; set; } = Vector3d.ZAxis;
    public Point2d Origin { get; set; }
    public bool IsSolidFill => PatternName.Equals("SOLID", StringComparison.OrdinalIgnoreCase);
    public bool IsGradient => HatchObjectType == HatchObjectType.GradientObject;
    public Colors.Color BackgroundColor { get; set; }
    public string GradientName { get; private set; } = "";
    public GradientPatternType GradientType { get; private set; }
    public double GradientAngle { get; set; }
    public float GradientShift { get; set; }
    public bool GradientOneColorMode { get; set; }
    public float ShadeTintValue { get; set; }
    public int NumberOfLoops => loops.Count;
    /// <summary>
    /// Fixed at 1 in this stub; AutoCAD counts the pattern's line definitions.
    /// </summary>
    public int NumberOfPatternDefinitions => 1;
    public void SetHatchPattern(HatchPatternType patternType, string patternName) { PatternType = patternType; PatternName = patternName; }
    public void SetGradient(GradientPatternType gradientType, string gradientName) { GradientType = gradientType; GradientName = gradientName; }
    /// <summary>
    /// Empty in this stub, so the gradient colours are not kept; AutoCAD stores them on the hatch.
    /// </summary>
    public void SetGradientColors(Colors.GradientColor[] colors) { }
    /// <summary>
    /// Empty in this stub; AutoCAD computes the pattern lines.
    /// </summary>
    public void EvaluateHatch(bool underEstimateNumLines) { }
    public HatchLoop GetLoopAt(int index) => loops[index];
    public void RemoveLoopAt(int index) => loops.RemoveAt(index);
    public void InsertLoopAt(int index, HatchLoopTypes type, ObjectIdCollection ids) => loops.Insert(index, LoopOf(type, ids));
    public void AppendLoop(HatchLoop loop) => loops.Add(loop);
    public void AppendLoop(HatchLoopTypes loopType, ObjectIdCollection dbObjIds) => loops.Add(LoopOf(loopType, dbObjIds));
    /// <summary>
    /// The edge types are ignored in this stub; each edge's kind is taken from its curve's own type
    /// when the loop is read.
    /// </summary>
    public void AppendLoop(HatchLoopTypes loopType, Curve2dCollection edgePtrs, IntegerCollection edgeTypes) =>
        loops.Add(new HatchLoop(loopType) { Curves = edgePtrs });
    public void AppendLoop(HatchLoopTypes loopType, Point2dCollection vertices, DoubleCollection bulges)
    {
        var loop = new HatchLoop(loopType | HatchLoopTypes.Polyline);
        for (int i = 0; i < vertices.Count; i++) loop.Polyline.Add(new BulgeVertex(vertices[i], bulges != null && i < bulges.Count ? bulges[i] : 0));
        loops.Add(loop);
    }
    private HatchLoop LoopOf(HatchLoopTypes type, ObjectIdCollection ids)
    {
        var found = Areas.Loops(ids.Cast<ObjectId>().Select(i => i.Target).OfType<Entity>());
        if (found.Count == 0) throw new Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput: the objects make no closed loop");
        if (found[0].Count > 0) Elevation = found[0][0].Start.Z;
        return HatchLoop.FromSegs(found[0], type);
    }
    internal NtsGeometry Shape => Areas.EvenOdd(loops.Select(l => l.Segs(Elevation)));
    public double Area => Shape.Area;
    internal IEnumerable<List<Seg>> LoopSegs => loops.Select(l => l.Segs(Elevation));
    internal override IEnumerable<Point3d> ExtentPoints() => LoopSegs.SelectMany(s => s).SelectMany(s => s.Sample().Append(s.End));
    public override void TransformBy(Matrix3d m)
    {
        loops = loops.Select(l => HatchLoop.FromSegs(l.Segs(Elevation).Select(s => s.Transformed(m)), l.LoopType)).ToList();
        Elevation = (m * new Point3d(0, 0, Elevation)).Z;
    }
    public override void Explode(DBObjectCollection entitySet) { foreach (var l in LoopSegs) entitySet.Add(SegCurves.ToCurve(l, new Polyline(), true)); }
    protected override void Deepen() { loops = [.. loops]; }
}

public class Region : Entity
{
    internal NtsGeometry Geom = SegMath.Factory.CreatePolygon();
    public double Elevation { get; set; }
    public Region() { }
    internal Region(NtsGeometry g, double z) { Geom = g; Elevation = z; }
    public bool IsNull => Geom.IsEmpty;
    public double Area => Geom.Area;
    public double Perimeter => Geom.Length;
    /// <summary>
    /// Always the Z axis in this stub; AutoCAD gives the normal of the region's plane.
    /// </summary>
    public Vector3d Normal => Vector3d.ZAxis;
    /// <summary>One region for each closed loop that the curves make.</summary>
    public static DBObjectCollection CreateFromCurves(DBObjectCollection curveSegments)
    {
        var result = new DBObjectCollection();
        var loops = Areas.Loops(curveSegments.Cast<DBObject>().OfType<Entity>());
        if (loops.Count == 0 && curveSegments.Count > 0) throw new Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput: no closed loop");
        foreach (var loop in loops)
        {
            var g = SegMath.Polygon(loop);
            if (g.IsEmpty || g.Area <= 0) continue;
            var r = new Region(g, loop[0].Start.Z);
            if (curveSegments[0] is Entity e) r.SetPropertiesFrom(e);
            result.Add(r);
        }
        return result;
    }
    /// <summary>Unites, intersects or subtracts the other region into this one; the other is left empty.</summary>
    public void BooleanOperation(BooleanOperationType operation, Region otherRegion)
    {
        Geom = operation switch
        {
            BooleanOperationType.BoolUnite => Geom.Union(otherRegion.Geom),
            BooleanOperationType.BoolIntersect => Geom.Intersection(otherRegion.Geom),
            _ => Geom.Difference(otherRegion.Geom),
        };
        Geom = Polygonal(Geom);
        otherRegion.Geom = SegMath.Factory.CreatePolygon();
    }
    internal static NtsGeometry Polygonal(NtsGeometry g)
    {
        var polys = Enumerable.Range(0, g.NumGeometries).Select(g.GetGeometryN).OfType<Polygon>().Where(p => p.Area > 1e-12)
            .Select(p => SegMath.Factory.CreatePolygon(Despike(p.Shell), p.Holes.Select(Despike).ToArray())).ToArray();
        return polys.Length == 1 ? polys[0] : SegMath.Factory.CreateMultiPolygon(polys);
    }
    /// <summary>The ring without the spikes (a vertex that the ring goes out to and straight back from) that float
    /// noise leaves where two regions share an edge; AutoCAD merges such edges within its tolerance.</summary>
    private static LinearRing Despike(LinearRing ring)
    {
        var pts = ring.Coordinates.Take(ring.NumPoints - 1).ToList();
        for (int i = 0; pts.Count > 3 && i < pts.Count;)
        {
            Coordinate a = pts[(i + pts.Count - 1) % pts.Count], b = pts[i], c = pts[(i + 1) % pts.Count];
            double ux = b.X - a.X, uy = b.Y - a.Y, vx = c.X - b.X, vy = c.Y - b.Y;
            if (ux * vx + uy * vy < 0 && Math.Abs(ux * vy - uy * vx) <= 1e-9 * (ux * ux + uy * uy + vx * vx + vy * vy)) { pts.RemoveAt(i); i = Math.Max(0, i - 1); }
            else i++;
        }
        return pts.Count == ring.NumPoints - 1 ? ring : SegMath.Factory.CreateLinearRing([.. pts, pts[0]]);
    }
    internal IEnumerable<List<Seg>> RingSegs()
    {
        for (int i = 0; i < Geom.NumGeometries; i++)
        {
            if (Geom.GetGeometryN(i) is not Polygon p) continue;
            yield return Areas.RingSegs(p.ExteriorRing, Elevation);
            foreach (var h in p.InteriorRings) yield return Areas.RingSegs(h, Elevation);
        }
    }
    internal override IEnumerable<Point3d> ExtentPoints() => Geom.Coordinates.Select(c => new Point3d(c.X, c.Y, Elevation));
    /// <summary>
    /// Only the matrix's XY terms move the shape and its Z terms move just the elevation, so the
    /// region stays parallel to XY here, unlike AutoCAD, which can tilt it.
    /// </summary>
    public override void TransformBy(Matrix3d m) { Geom = Areas.Transform(Geom, m); Elevation = (m * new Point3d(0, 0, Elevation)).Z; }
    /// <summary>Explodes into the lines of its rings (one region per face when it has several).</summary>
    public override void Explode(DBObjectCollection entitySet)
    {
        if (Geom.NumGeometries > 1)
        {
            for (int i = 0; i < Geom.NumGeometries; i++) { var r = new Region(Geom.GetGeometryN(i), Elevation); r.SetPropertiesFrom(this); entitySet.Add(r); }
            return;
        }
        foreach (var ring in RingSegs())
            foreach (LineSeg s in ring) { var l = new Line(s.A, s.B); l.SetPropertiesFrom(this); entitySet.Add(l); }
    }
    /// <summary>Area, perimeter and centroid, the centroid in the coordinates that origin and the axes set.</summary>
    public RegionAreaProperties AreaProperties(ref Point3d origin, ref Vector3d xAxis, ref Vector3d yAxis)
    {
        var c = Geom.Centroid; var v = new Point3d(c.X, c.Y, Elevation) - origin;
        return new RegionAreaProperties(Area, Perimeter, new Point2d(v.DotProduct(xAxis.GetNormal()), v.DotProduct(yAxis.GetNormal())));
    }
    protected override void Deepen() { Geom = Geom.Copy(); }
}

/// <summary>
/// Holds only area, perimeter and centroid; AutoCAD's result also carries moments and product of
/// inertia, principal moments and axes, radii of gyration and extents.
/// </summary>
public struct RegionAreaProperties
{
    public RegionAreaProperties(double area, double perimeter, Point2d centroid) { Area = area; Perimeter = perimeter; Centroid = centroid; }
    public double Area { get; }
    public double Perimeter { get; }
    public Point2d Centroid { get; }
}

public class MPolygonLoop : BulgeVertexCollection { }
public class MPolygonLoopCollection : List<MPolygonLoop> { }
public enum LoopDirection { Exterior = 0, Interior = 1, Unknown = -1 }

/// <summary>A multi-loop polygon (exterior loops and holes) with a fill.</summary>
public class MPolygon : Entity
{
    private List<List<Seg>> loops = [];
    public double Elevation { get; set; }
    public Vector3d Normal { get; set; } = Vector3d.ZAxis;
    public string PatternName { get; private set; } = "SOLID";
    public HatchPatternType PatternType { get; private set; } = HatchPatternType.PreDefined;
    public double PatternScale { get; set; } = 1;
    public double PatternAngle { get; set; }
    public Colors.Color PatternColor { get; set; }
    public Colors.Color FillColor { get; set; }
    /// <summary>
    /// Always false in this stub; AutoCAD reports whether the fill is a gradient.
    /// </summary>
    public bool IsGradient => false;
    public int NumMPolygonLoops => loops.Count;
    public double Area => Areas.EvenOdd(loops).Area;
    internal NtsGeometry Shape => Areas.EvenOdd(loops);
    public Hatch Hatch { get { var h = new Hatch(); foreach (var l in loops) h.AppendLoop(HatchLoop.FromSegs(l, HatchLoopTypes.Default)); return h; } }
    public void SetPattern(HatchPatternType patternType, string patternName) { PatternType = patternType; PatternName = patternName; }
    /// <summary>
    /// In this overload and the two that follow, excludeCrossing and tolerance are ignored; the
    /// boundary's segments are appended as they are.
    /// </summary>
    public void AppendLoopFromBoundary(Circle circle, bool excludeCrossing, double tolerance) => loops.Add([.. circle.Segs]);
    public void AppendLoopFromBoundary(Polyline polyline, bool excludeCrossing, double tolerance) => loops.Add([.. polyline.Segs]);
    public void AppendLoopFromBoundary(Polyline2d polyline, bool excludeCrossing, double tolerance) => loops.Add([.. polyline.Segs]);
    public void AppendMPolygonLoop(MPolygonLoop loop, bool excludeCrossing, double tolerance)
    {
        var p = new Polyline();
        foreach (var v in loop) p.AddVertexAt(p.NumberOfVertices, v.Vertex, v.Bulge, 0, 0);
        p.Closed = true; p.Elevation = Elevation;
        loops.Add([.. p.Segs]);
    }
    public MPolygonLoop GetMPolygonLoopAt(int index)
    {
        var l = new MPolygonLoop();
        foreach (var s in loops[index]) l.Add(new BulgeVertex(new Point2d(s.Start.X, s.Start.Y), s is ArcSeg a ? a.Bulge : 0));
        return l;
    }
    public void RemoveMPolygonLoopAt(int index) => loops.RemoveAt(index);
    /// <summary>The indices of the loops whose area holds the point.</summary>
    public IntegerCollection IsPointInsideMPolygon(Point3d worldPoint, double tolerance)
    {
        var found = new IntegerCollection();
        // The tolerance is ignored in this stub; a point counts only by the exact polygon test.
        for (int i = 0; i < loops.Count; i++) if (SegMath.Contains(SegMath.Polygon(loops[i]), worldPoint)) found.Add(i);
        return found;
    }
    public bool IsPointOnLoopBoundary(Point3d worldPoint, int loop, double tolerance) =>
        loops[loop].Any(s => s.At(s.ClosestT(worldPoint, false)).DistanceTo(worldPoint) <= tolerance);
    public LoopDirection GetLoopDirection(int index) =>
        Enumerable.Range(0, loops.Count).Count(j => j != index && SegMath.Polygon(loops[j]).Covers(SegMath.Polygon(loops[index]))) % 2 == 0 ? LoopDirection.Exterior : LoopDirection.Interior;
    /// <summary>
    /// Empty in this stub; AutoCAD computes the fill pattern.
    /// </summary>
    public void EvaluateHatch(bool underEstimateNumLines) { }
    /// <summary>
    /// Nothing is rebalanced in this stub and 0 is always returned; AutoCAD rebuilds the loop tree.
    /// </summary>
    public int BalanceTree() => 0;
    /// <summary>
    /// Empty in this stub; AutoCAD updates the fill display.
    /// </summary>
    public void BalanceDisplay() { }
    internal IEnumerable<List<Seg>> LoopSegs => loops;
    internal override IEnumerable<Point3d> ExtentPoints() => loops.SelectMany(l => l).SelectMany(s => s.Sample().Append(s.End));
    public override void TransformBy(Matrix3d m) { loops = loops.Select(l => l.Select(s => s.Transformed(m)).ToList()).ToList(); }
    public override void Explode(DBObjectCollection entitySet) { foreach (var l in loops) entitySet.Add(SegCurves.ToCurve(l, new Polyline(), true)); }
    protected override void Deepen() { loops = [.. loops]; }
}
