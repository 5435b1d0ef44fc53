// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices curves: Curve and its kinds (Line, Arc, Circle,
// Polyline, Polyline2d/3d, Ray, Xline, Ellipse, Spline), with parameters, distances, splits and offsets.
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices;

/// <summary>
/// Models each curve as an ordered list of line and arc pieces (Segs). A parameter is i+t on piece
/// i unless a kind overrides ParamOf and SegOf. The shared measuring, splitting, offsetting and
/// exploding members all work on those pieces, so each kind mainly supplies its pieces and its
/// parameter mapping.
/// </summary>
public abstract class Curve : Entity
{
    /// <summary>The pieces of the curve, in order.</summary>
    internal abstract IList<Seg> Segs { get; }
    /// <summary>The parameter of a point t (0..1) on piece i.</summary>
    internal virtual double ParamOf(int i, double t) => i + t;
    /// <summary>The piece and t of a parameter.</summary>
    internal virtual (int, double) SegOf(double param)
    {
        int n = Segs.Count; int i = Math.Max(0, Math.Min(n - 1, (int)Math.Floor(param)));
        return (i, param - i);
    }
    /// <summary>Whether the ends may be extended as lines or circles (lines, arcs; polylines at their end pieces).</summary>
    internal virtual bool Unbounded => false;

    public virtual Point3d StartPoint { get => Segs.Count == 0 ? Point3d.Origin : Segs[0].Start; set => throw new Runtime.Exception(ErrorStatus.NotApplicable); }
    public virtual Point3d EndPoint { get => Segs.Count == 0 ? Point3d.Origin : Segs[Segs.Count - 1].End; set => throw new Runtime.Exception(ErrorStatus.NotApplicable); }
    public virtual double StartParam => ParamOf(0, 0);
    public virtual double EndParam => Segs.Count == 0 ? 0 : ParamOf(Segs.Count - 1, 1);
    public virtual bool Closed { get => false; set { } }
    public virtual bool IsPeriodic => false;
    public virtual Vector3d Normal { get => Vector3d.ZAxis; set { } }
    public virtual double Thickness { get; set; }
    public virtual double Area => Math.Abs(SignedArea());
    internal double SignedArea()
    {
        var pts = Segs.Select(s => s.Start).ToList();
        double a = 0;
        for (int i = 0; i < pts.Count; i++) { var p = pts[i]; var q = pts[(i + 1) % pts.Count]; a += p.X * q.Y - q.X * p.Y; }
        a /= 2;
        foreach (var s in Segs.OfType<ArcSeg>()) a += s.Radius * s.Radius / 2 * (s.Sweep - Math.Sin(s.Sweep));
        return a;
    }

    public Point3d GetPointAtParameter(double value) { var (i, t) = Locate(value); return Segs[i].At(t); }
    public double GetParameterAtPoint(Point3d point)
    {
        var (i, t, d) = Nearest(point, false);
        if (d > 1e-6 * Math.Max(1, point.GetAsVector().Length)) throw new Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput: point not on curve");
        return ParamOf(i, t);
    }
    public double GetDistanceAtParameter(double value)
    {
        var (i, t) = Locate(value);
        return Segs.Take(i).Sum(s => s.Length) + Segs[i].Length * t;
    }
    public double GetParameterAtDistance(double dist)
    {
        double acc = 0;
        for (int i = 0; i < Segs.Count; i++)
        {
            double l = Segs[i].Length;
            if (dist <= acc + l + 1e-12 || i == Segs.Count - 1)
                return ParamOf(i, l == 0 ? 0 : Math.Max(0, Math.Min(1, (dist - acc) / l)));
            acc += l;
        }
        return StartParam;
    }
    public double GetDistAtPoint(Point3d point) => GetDistanceAtParameter(GetParameterAtPoint(point));
    public Point3d GetPointAtDist(double value) => GetPointAtParameter(GetParameterAtDistance(value));
    public Point3d GetClosestPointTo(Point3d givenPoint, bool extend)
    {
        var (i, t, _) = Nearest(givenPoint, extend);
        return Segs[i].At(t);
    }
    /// <summary>
    /// The direction is ignored in this stub, and the result is the plain closest point. AutoCAD
    /// instead finds the closest point as seen along the given direction.
    /// </summary>
    public Point3d GetClosestPointTo(Point3d givenPoint, Vector3d direction, bool extend)
    {
        var n = direction.GetNormal();
        var flat = new Point3d(givenPoint.X, givenPoint.Y, givenPoint.Z);
        var p = GetClosestPointTo(flat, extend);
        return n.IsParallelTo(Vector3d.ZAxis) ? p : p;
    }
    public Vector3d GetFirstDerivative(double value) { var (i, t) = Locate(value); return Segs[i].Tangent(t); }
    public Vector3d GetFirstDerivative(Point3d point) => GetFirstDerivative(GetParameterAtPoint(point));
    public Vector3d GetSecondDerivative(double value)
    {
        var (i, t) = Locate(value);
        return Segs[i] is ArcSeg a ? (a.Center - a.At(t)) * (a.Sweep * a.Sweep) : new Vector3d();
    }
    public Vector3d GetSecondDerivative(Point3d point) => GetSecondDerivative(GetParameterAtPoint(point));
    public Curve3d GetGeCurve() => GetGeCurve(Tolerance.Global);
    public virtual Curve3d GetGeCurve(Tolerance tolerance) => Segs.Count == 1 && Segs[0] is LineSeg l ? new LineSegment3d(l.A, l.B) : new ExternalCurve3d(new SegCurve3d(this));
    public virtual void ReverseCurve() => throw new Runtime.Exception(ErrorStatus.NotApplicable);
    /// <summary>
    /// Both projections return an unchanged copy here and ignore the plane and direction. AutoCAD
    /// returns the curve projected onto the plane.
    /// </summary>
    public Curve GetOrthoProjectedCurve(Plane plane) => (Curve)Clone();
    public Curve GetProjectedCurve(Plane plane, Vector3d direction) => (Curve)Clone();
    public virtual Spline Spline => new(Segs.SelectMany(s => s.Sample()).Append(EndPoint).ToArray());

    /// <summary>The piece and its t nearest to a point.</summary>
    internal (int, double, double) Nearest(Point3d p, bool extend)
    {
        int best = 0; double bestT = 0, bestD = double.MaxValue; int n = Segs.Count;
        for (int i = 0; i < n; i++)
        {
            bool ext = extend && Unbounded && (i == 0 || i == n - 1);
            double t = Segs[i].ClosestT(p, ext);
            if (ext && ((i == 0 && t > 1) || (i == n - 1 && t < 0)) && n > 1) t = Segs[i].ClosestT(p, false);
            var q = Segs[i].At(t); double d = Math.Sqrt((q.X - p.X) * (q.X - p.X) + (q.Y - p.Y) * (q.Y - p.Y) + (q.Z - p.Z) * (q.Z - p.Z));
            if (d < bestD - 1e-12) { best = i; bestT = t; bestD = d; }
        }
        return (best, bestT, bestD);
    }
    private (int, double) Locate(double param)
    {
        if (Segs.Count == 0) throw new Runtime.Exception(ErrorStatus.InvalidInput);
        if (param < StartParam - 1e-9 || param > EndParam + 1e-9) throw new Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput: parameter out of range");
        return SegOf(Math.Max(StartParam, Math.Min(EndParam, param)));
    }

    public DBObjectCollection GetSplitCurves(Point3dCollection points)
    {
        var ps = new DoubleCollection();
        foreach (Point3d p in points) { var (i, t, _) = Nearest(p, false); ps.Add(ParamOf(i, t)); }
        return GetSplitCurves(ps);
    }
    /// <summary>The pieces between the given parameters (a closed curve wraps round its start).</summary>
    public DBObjectCollection GetSplitCurves(DoubleCollection parameters)
    {
        var cuts = parameters.Distinct().OrderBy(p => p).Where(p => p > StartParam + 1e-9 && p < EndParam - 1e-9).ToList();
        var result = new DBObjectCollection();
        var bounds = new List<double> { StartParam };
        bounds.AddRange(cuts); bounds.Add(EndParam);
        var pieces = new List<List<Seg>>();
        for (int k = 0; k + 1 < bounds.Count; k++) pieces.Add(Between(bounds[k], bounds[k + 1]));
        if (Closed && cuts.Count > 0 && parameters.Count > 0)
        {
            var first = pieces[0]; pieces.RemoveAt(0);
            pieces[pieces.Count - 1].AddRange(first);
        }
        else if (Closed && parameters.Count > 0 && cuts.Count == 0)
        {
            double p0 = parameters.Count > 0 ? parameters[0] : StartParam;
            pieces = [[.. Between(p0, EndParam), .. Between(StartParam, p0)]];
        }
        foreach (var piece in pieces.Where(p => p.Count > 0)) result.Add(MakePiece(piece));
        return result;
    }
    private List<Seg> Between(double p0, double p1)
    {
        var (i0, t0) = SegOf(p0); var (i1, t1) = SegOf(p1);
        if (t1 == 0 && i1 > i0) { i1--; t1 = 1; }
        var list = new List<Seg>();
        for (int i = i0; i <= i1; i++)
        {
            double a = i == i0 ? t0 : 0, b = i == i1 ? t1 : 1;
            if (b - a > 1e-12) list.Add(Segs[i].Part(a, b));
        }
        return list;
    }
    /// <summary>A curve of this kind made of the given pieces.</summary>
    internal virtual Curve MakePiece(List<Seg> segs) => SegCurves.ToCurve(segs, this);

    /// <summary>Offsets to the right of the direction of travel for a positive distance.</summary>
    public virtual DBObjectCollection GetOffsetCurves(double offsetDist)
    {
        var result = new DBObjectCollection();
        var segs = SegCurves.OffsetRun(Segs, offsetDist, Closed);
        if (segs.Count > 0) result.Add(SegCurves.ToCurve(segs, this, Closed));
        return result;
    }
    /// <summary>
    /// The normal is ignored in this stub. AutoCAD offsets the curve in the plane of the given
    /// normal.
    /// </summary>
    public DBObjectCollection GetOffsetCurvesGivenPlaneNormal(Vector3d normal, double offsetDist) => GetOffsetCurves(offsetDist);
    public virtual void Extend(bool extendStart, Point3d toPoint) => throw new Runtime.Exception(ErrorStatus.NotApplicable);
    public virtual void Extend(double newParameter) => throw new Runtime.Exception(ErrorStatus.NotApplicable);
    public static Curve CreateFromGeCurve(Curve3d geCurve) => geCurve switch
    {
        LineSegment3d l => new Line(l.StartPoint, l.EndPoint),
        CircularArc3d a => new Arc(a.Center, a.Normal, a.Radius, a.StartAngle, a.EndAngle),
        ExternalCurve3d { NativeCurve: SegCurve3d s } => (Curve)s.Owner.Clone(),
        _ => new Line(geCurve.StartPoint, geCurve.EndPoint),
    };

    internal override IEnumerable<Point3d> ExtentPoints()
    {
        foreach (var s in Segs)
        {
            foreach (var p in s.Sample()) yield return p;
            if (s is ArcSeg a)
                for (int k = 0; k < 4; k++)
                {
                    var q = a.Center + new Vector3d(Math.Cos(k * Math.PI / 2), Math.Sin(k * Math.PI / 2), 0) * a.Radius;
                    double t = a.ClosestT(q, false);
                    if (a.At(t).DistanceTo(q) < 1e-9) yield return q;
                }
            yield return s.End;
        }
    }
    internal override IEnumerable<Point3d> GripPoints() => Segs.Select(s => s.Start).Append(EndPoint);
    public override void Explode(DBObjectCollection entitySet) { foreach (var s in Segs) entitySet.Add(SegCurves.ToCurve([s], this)); }
}

/// <summary>A database curve seen as a geometry curve (parameters are the curve's own).</summary>
internal class SegCurve3d(Curve owner) : Curve3d
{
    public Curve Owner { get; } = owner;
    public override Point3d StartPoint => Owner.StartPoint;
    public override Point3d EndPoint => Owner.EndPoint;
    public override Point3d EvaluatePoint(double p) => Owner.GetPointAtParameter(p);
    public override double GetParameterOf(Point3d p) { var (i, t, _) = Owner.Nearest(p, false); return Owner.ParamOf(i, t); }
    public override Curve3d GetReverseParameterCurve() { var c = (Curve)Owner.Clone(); c.ReverseCurve(); return new SegCurve3d(c); }
    public override double GetLength(double from, double to) => Math.Abs(Owner.GetDistanceAtParameter(to) - Owner.GetDistanceAtParameter(from));
}

internal static class SegCurves
{
    /// <summary>A curve of the kind of 'like' (when it can hold the pieces) made of them.</summary>
    public static Curve ToCurve(List<Seg> segs, Curve like, bool closed = false)
    {
        Curve c;
        if (segs.Count == 1 && segs[0] is LineSeg l && like is Line or Polyline2d) c = new Line(l.A, l.B);
        else if (segs.Count == 1 && segs[0] is ArcSeg a && like is Arc or Circle)
            c = closed && like is Circle ? new Circle(a.Center, Vector3d.ZAxis, a.Radius) : Arc.FromSeg(a);
        else if (like is Polyline3d) c = new Polyline3d(Poly3dType.SimplePoly, new Point3dCollection(segs.Select(s => s.Start).Append(segs[segs.Count - 1].End).ToArray()), false);
        else
        {
            var pl = new Polyline { Elevation = segs[0].Start.Z };
            foreach (var s in segs) pl.AddVertexAt(pl.NumberOfVertices, new Point2d(s.Start.X, s.Start.Y), s is ArcSeg a2 ? a2.Bulge : 0, 0, 0);
            var end = segs[segs.Count - 1].End;
            if (closed && end.DistanceTo(segs[0].Start) < 1e-9) pl.Closed = true;
            else pl.AddVertexAt(pl.NumberOfVertices, new Point2d(end.X, end.Y), 0, 0, 0);
            c = pl;
        }
        c.SetPropertiesFrom(like);
        return c;
    }

    /// <summary>Each piece moved sideways by d, neighbours joined where their ends part.</summary>
    public static List<Seg> OffsetRun(IList<Seg> segs, double d, bool closed)
    {
        var off = segs.Where(s => s.Length > 1e-12).Select(s => s.Offset(d)).ToList();
        int n = off.Count;
        if (n == 0) return off;
        var starts = off.Select(s => s.Start).ToArray(); var ends = off.Select(s => s.End).ToArray();
        for (int i = 0; i < (closed ? n : n - 1); i++)
        {
            int j = (i + 1) % n;
            if (ends[i].DistanceTo(starts[j]) < 1e-9) continue;
            if (off[i] is LineSeg a && off[j] is LineSeg b)
            {
                var x = SegMath.Cross(a, b, true, true).FirstOrDefault();
                if (!(double.IsNaN(x.ta)) && SegMath.Cross(a, b, true, true).Any()) { ends[i] = a.At(x.ta); starts[j] = ends[i]; }
            }
        }
        var result = new List<Seg>();
        for (int i = 0; i < n; i++)
        {
            var s = off[i] switch
            {
                LineSeg => new LineSeg(starts[i], ends[i]),
                ArcSeg a => (Seg)a,
                _ => off[i],
            };
            result.Add(s);
            int j = (i + 1) % n;
            if ((closed || i < n - 1) && s.End.DistanceTo(off[j] is LineSeg ? starts[j] : off[j].Start) > 1e-9)
                result.Add(new LineSeg(s.End, off[j] is LineSeg ? starts[j] : off[j].Start));
        }
        return result;
    }
}

public class Line : Curve
{
    private Point3d start, end;
    public Line() { }
    public Line(Point3d pointer1, Point3d pointer2) { start = pointer1; end = pointer2; }
    internal override IList<Seg> Segs => [new LineSeg(start, end)];
    internal override double ParamOf(int i, double t) => t * Length;
    internal override (int, double) SegOf(double param) => (0, Length == 0 ? 0 : param / Length);
    internal override bool Unbounded => true;
    public override Point3d StartPoint { get => start; set => start = value; }
    public override Point3d EndPoint { get => end; set => end = value; }
    public double Length => start.DistanceTo(end);
    public Vector3d Delta => end - start;
    public double Angle => new Vector2d(end.X - start.X, end.Y - start.Y).Angle;
    public override void TransformBy(Matrix3d m) { start = m * start; end = m * end; }
    public override void ReverseCurve() => (start, end) = (end, start);
    public override void Extend(bool extendStart, Point3d toPoint) { if (extendStart) start = toPoint; else end = toPoint; }
}

public class Ray : Curve
{
    public Point3d BasePoint { get; set; }
    public Vector3d UnitDir { get; set; } = Vector3d.XAxis;
    public Point3d SecondPoint { get => BasePoint + UnitDir; set => UnitDir = (value - BasePoint).GetNormal(); }
    internal override IList<Seg> Segs => [new LineSeg(BasePoint, BasePoint + UnitDir)];
    internal override double ParamOf(int i, double t) => t;
    internal override (int, double) SegOf(double param) => (0, param);
    internal override bool Unbounded => true;
    public override double EndParam => 1e12;
    public override void TransformBy(Matrix3d m) { BasePoint = m * BasePoint; UnitDir = (m * UnitDir).GetNormal(); }
    internal override IEnumerable<Point3d> ExtentPoints() => [BasePoint];
}

public class Xline : Curve
{
    public Point3d BasePoint { get; set; }
    public Vector3d UnitDir { get; set; } = Vector3d.XAxis;
    public Point3d SecondPoint { get => BasePoint + UnitDir; set => UnitDir = (value - BasePoint).GetNormal(); }
    internal override IList<Seg> Segs => [new LineSeg(BasePoint, BasePoint + UnitDir)];
    internal override double ParamOf(int i, double t) => t;
    internal override (int, double) SegOf(double param) => (0, param);
    internal override bool Unbounded => true;
    public override double StartParam => -1e12;
    public override double EndParam => 1e12;
    public override void TransformBy(Matrix3d m) { BasePoint = m * BasePoint; UnitDir = (m * UnitDir).GetNormal(); }
    internal override IEnumerable<Point3d> ExtentPoints() => [BasePoint];
}

public class Arc : Curve
{
    public Arc() { }
    public Arc(Point3d center, double radius, double startAngle, double endAngle) { Center = center; Radius = radius; StartAngle = startAngle; EndAngle = endAngle; }
    /// <summary>
    /// No normal is stored here: a downward normal is folded into mirrored start and end angles
    /// instead. AutoCAD's Arc keeps the given normal and angles.
    /// </summary>
    public Arc(Point3d center, Vector3d normal, double radius, double startAngle, double endAngle) : this(center, radius, startAngle, endAngle) { if (normal.Z < 0) { StartAngle = Math.PI - endAngle; EndAngle = Math.PI - startAngle; } }
    internal static Arc FromSeg(ArcSeg a) => a.Sweep >= 0
        ? new Arc(a.Center, a.Radius, ArcSeg.Norm(a.StartAngle), ArcSeg.Norm(a.StartAngle + a.Sweep))
        : new Arc(a.Center, a.Radius, ArcSeg.Norm(a.StartAngle + a.Sweep), ArcSeg.Norm(a.StartAngle));
    public Point3d Center { get; set; }
    public double Radius { get; set; }
    private double startAngle, endAngle;
    public double StartAngle { get => startAngle; set => startAngle = ArcSeg.Norm(value); }
    public double EndAngle { get => endAngle; set => endAngle = ArcSeg.Norm(value); }
    public double TotalAngle { get { double s = endAngle - startAngle; return s <= 0 ? s + 2 * Math.PI : s; } }
    public double Length => TotalAngle * Radius;
    internal override IList<Seg> Segs => [new ArcSeg(Center, Radius, startAngle, TotalAngle)];
    internal override double ParamOf(int i, double t) => startAngle + t * TotalAngle;
    internal override (int, double) SegOf(double param) => (0, (param - startAngle) / TotalAngle);
    internal override bool Unbounded => true;
    public override void TransformBy(Matrix3d m)
    {
        var a = (ArcSeg)Segs[0].Transformed(m);
        var n = FromSeg(a); Center = n.Center; Radius = n.Radius; startAngle = n.startAngle; endAngle = n.endAngle;
    }
    /// <summary>
    /// Does nothing in this stub, whereas AutoCAD's Arc reverses its direction.
    /// </summary>
    public override void ReverseCurve() { }
}

public class Circle : Curve
{
    public Circle() { }
    public Circle(Point3d center, Vector3d normal, double radius) { Center = center; Normal = normal; Radius = radius; }
    public Point3d Center { get; set; }
    public double Radius { get; set; }
    public double Diameter { get => 2 * Radius; set => Radius = value / 2; }
    public double Circumference => 2 * Math.PI * Radius;
    public override Vector3d Normal { get; set; } = Vector3d.ZAxis;
    public override bool Closed { get => true; set { } }
    public override bool IsPeriodic => true;
    public override double Area => Math.PI * Radius * Radius;
    internal override IList<Seg> Segs => [new ArcSeg(Center, Radius, 0, 2 * Math.PI)];
    internal override double ParamOf(int i, double t) => t * 2 * Math.PI;
    internal override (int, double) SegOf(double param) => (0, param / (2 * Math.PI));
    internal override bool Unbounded => true;
    public override void TransformBy(Matrix3d m) { var p = m * (Center + Vector3d.XAxis * Radius); Center = m * Center; Radius = Center.DistanceTo(p); }
    internal override Curve MakePiece(List<Seg> segs) => segs.Count == 1 && segs[0] is ArcSeg a ? Arc.FromSeg(a) : base.MakePiece(segs);
}

public class Ellipse : Curve
{
    public Ellipse() { }
    public Ellipse(Point3d center, Vector3d unitNormal, Vector3d majorAxis, double radiusRatio, double startAngle, double endAngle)
    { Center = center; MajorAxis = majorAxis; RadiusRatio = radiusRatio; StartAngle = startAngle; EndAngle = endAngle == startAngle ? startAngle + 2 * Math.PI : endAngle; }
    public Point3d Center { get; set; }
    public Vector3d MajorAxis { get; set; } = Vector3d.XAxis;
    public Vector3d MinorAxis => new Vector3d(-MajorAxis.Y, MajorAxis.X, 0) * RadiusRatio;
    public double RadiusRatio { get; set; } = 1;
    public double MajorRadius => MajorAxis.Length;
    public double MinorRadius => MajorAxis.Length * RadiusRatio;
    public double StartAngle { get; set; }
    public double EndAngle { get; set; } = 2 * Math.PI;
    public override bool Closed => Math.Abs(EndAngle - StartAngle - 2 * Math.PI) < 1e-9;
    internal override IList<Seg> Segs
    {
        get
        {
            // The ellipse is approximated by 72 chords, so lengths, closest points and areas are
            // chord-based here. Parameters run over piece indexes 0 to 72, unlike AutoCAD, where
            // ellipse parameters follow the ellipse's own angle parameter.
            int n = 72; var list = new List<Seg>();
            Point3d P(double a) => Center + MajorAxis * Math.Cos(a) + MinorAxis * Math.Sin(a);
            for (int i = 0; i < n; i++) list.Add(new LineSeg(P(StartAngle + (EndAngle - StartAngle) * i / n), P(StartAngle + (EndAngle - StartAngle) * (i + 1) / n)));
            return list;
        }
    }
    public override void TransformBy(Matrix3d m) { var a = m * (Center + MajorAxis); Center = m * Center; MajorAxis = a - Center; }
}

/// <summary>A spline kept by its fit points and drawn as the polyline through them.</summary>
public class Spline : Curve
{
    private List<Point3d> points = [];
    public Spline() { }
    public Spline(Point3d[] fitPoints) { points = [.. fitPoints]; }
    /// <summary>
    /// Order and fit tolerance are ignored, and so are the tangents in the next constructor. The
    /// curve is the straight polyline through the fit points, whereas AutoCAD fits a smooth spline,
    /// so points, lengths and parameters differ from AutoCAD's.
    /// </summary>
    public Spline(Point3dCollection fitPoints, int order, double fitTolerance) { points = [.. fitPoints.Cast<Point3d>()]; }
    public Spline(Point3dCollection fitPoints, Vector3d startTangent, Vector3d endTangent, int order, double fitTolerance) : this(fitPoints, order, fitTolerance) { }
    /// <summary>
    /// The degree is fixed at 3 even though the curve runs straight between points and NurbsData
    /// reports degree 1. Control points here are the fit points themselves, unlike AutoCAD, where
    /// the two sets generally differ.
    /// </summary>
    public int Degree => 3;
    public int NumControlPoints => points.Count;
    public int NumFitPoints => points.Count;
    public Point3d GetControlPointAt(int index) => points[index];
    public Point3d GetFitPointAt(int index) => points[index];
    public void SetControlPointAt(int index, Point3d point) => points[index] = point;
    public void SetFitPointAt(int index, Point3d point) => points[index] = point;
    public override bool Closed => points.Count > 2 && points[0].IsEqualTo(points[points.Count - 1]);
    public NurbsData NurbsData => new(points);
    internal override IList<Seg> Segs => points.Zip(points.Skip(1), (a, b) => (Seg)new LineSeg(a, b)).ToList();
    public override void TransformBy(Matrix3d m) => points = points.Select(p => m * p).ToList();
    public Curve ToPolyline() => SegCurves.ToCurve([.. Segs], this);
    protected override void Deepen() { points = [.. points]; }
}

public class NurbsData
{
    private readonly List<Point3d> points;
    internal NurbsData(List<Point3d> points) { this.points = points; }
    public int Degree => 1;
    public bool Periodic => false;
    public bool Rational => false;
    public Point3dCollection GetControlPoints() => new(points.ToArray());
    public DoubleCollection GetKnots() => new(Enumerable.Range(0, points.Count + 2).Select(i => (double)i).ToArray());
    public DoubleCollection GetWeights() => new();
}

public enum SegmentType { Line = 0, Arc = 1, Coincident = 2, Point = 3, Empty = 4 }
public enum Poly2dType { SimplePoly = 0, FitCurvePoly = 1, QuadSplinePoly = 2, CubicSplinePoly = 3 }
public enum Poly3dType { SimplePoly = 0, QuadSplinePoly = 1, CubicSplinePoly = 2 }

public class Polyline : Curve
{
    private List<(Point2d Pt, double Bulge, double StartWidth, double EndWidth)> v = [];
    private bool closed;
    public Polyline() { }
    public Polyline(int vertices) { }
    public int NumberOfVertices => v.Count;
    public override bool Closed { get => closed; set => closed = value; }
    public double Elevation { get; set; }
    public override Vector3d Normal { get; set; } = Vector3d.ZAxis;
    public double ConstantWidth { get => v.Count == 0 ? 0 : v[0].StartWidth; set { for (int i = 0; i < v.Count; i++) v[i] = (v[i].Pt, v[i].Bulge, value, value); } }
    public bool Plinegen { get; set; }
    public bool HasBulges => v.Any(x => x.Bulge != 0);
    public bool HasWidth => v.Any(x => x.StartWidth != 0 || x.EndWidth != 0);
    public bool IsOnlyLines => !HasBulges;
    public double Length => Segs.Sum(s => s.Length);
    internal override bool Unbounded => !closed;

    internal override IList<Seg> Segs
    {
        get
        {
            var list = new List<Seg>();
            int n = v.Count, m = closed ? n : n - 1;
            for (int i = 0; i < m; i++) list.Add(Seg.FromBulge(P3(i), P3((i + 1) % n), v[i].Bulge));
            if (n == 1) list.Add(new LineSeg(P3(0), P3(0)));
            return list;
        }
    }
    private Point3d P3(int i) => new(v[i].Pt.X, v[i].Pt.Y, Elevation);
    /// <summary>A piece keeps the widths of the segments it comes from, a tapering one cut where it is cut.</summary>
    internal override Curve MakePiece(List<Seg> segs)
    {
        var piece = base.MakePiece(segs);
        var own = Segs;
        if (piece is Polyline pl && HasWidth)
            for (int k = 0; k < segs.Count; k++)
            {
                int i = Nearest(segs[k].At(0.5), false).Item1;
                double W(Point3d p) => v[i].StartWidth + (v[i].EndWidth - v[i].StartWidth) * own[i].ClosestT(p, false);
                pl.SetStartWidthAt(k, W(segs[k].Start)); pl.SetEndWidthAt(k, W(segs[k].End));
            }
        return piece;
    }

    public void AddVertexAt(int index, Point2d pt, double bulge, double startWidth, double endWidth) => v.Insert(index, (pt, bulge, startWidth, endWidth));
    public void RemoveVertexAt(int index) => v.RemoveAt(index);
    public void Reset(bool reuse, int vertices) { if (!reuse) v.Clear(); else if (vertices < v.Count) v.RemoveRange(vertices, v.Count - vertices); }
    public Point2d GetPoint2dAt(int index) => v[Check(index)].Pt;
    public Point3d GetPoint3dAt(int index) => P3(Check(index));
    public void SetPointAt(int index, Point2d pt) => v[Check(index)] = (pt, v[index].Bulge, v[index].StartWidth, v[index].EndWidth);
    public double GetBulgeAt(int index) => v[Check(index)].Bulge;
    public void SetBulgeAt(int index, double bulge) => v[Check(index)] = (v[index].Pt, bulge, v[index].StartWidth, v[index].EndWidth);
    public double GetStartWidthAt(int index) => v[Check(index)].StartWidth;
    public double GetEndWidthAt(int index) => v[Check(index)].EndWidth;
    public void SetStartWidthAt(int index, double w) => v[Check(index)] = (v[index].Pt, v[index].Bulge, w, v[index].EndWidth);
    public void SetEndWidthAt(int index, double w) => v[Check(index)] = (v[index].Pt, v[index].Bulge, v[index].StartWidth, w);
    private int Check(int index) => index >= 0 && index < v.Count ? index : throw new Runtime.Exception(ErrorStatus.InvalidIndex, "eInvalidIndex");
    public SegmentType GetSegmentType(int index)
    {
        if (v.Count == 0) return SegmentType.Empty;
        if (v.Count == 1) return SegmentType.Point;
        if (index >= v.Count - 1 && !closed) return SegmentType.Empty;
        var a = v[index].Pt; var b = v[(index + 1) % v.Count].Pt;
        if (a.IsEqualTo(b)) return SegmentType.Coincident;
        return v[index].Bulge == 0 ? SegmentType.Line : SegmentType.Arc;
    }
    public LineSegment3d GetLineSegmentAt(int index) => new(P3(Check(index)), P3((index + 1) % v.Count));
    public LineSegment2d GetLineSegment2dAt(int index) => new(v[Check(index)].Pt, v[(index + 1) % v.Count].Pt);
    public CircularArc3d GetArcSegmentAt(int index)
    {
        var a = (ArcSeg)Seg.FromBulge(P3(Check(index)), P3((index + 1) % v.Count), v[index].Bulge);
        return a.Sweep >= 0
            ? new CircularArc3d(a.Center, Vector3d.ZAxis, Vector3d.XAxis, a.Radius, a.StartAngle, a.StartAngle + a.Sweep)
            : new CircularArc3d(a.Center, -Vector3d.ZAxis, Vector3d.XAxis, a.Radius, -a.StartAngle, -a.StartAngle - a.Sweep);
    }
    public CircularArc2d GetArcSegment2dAt(int index)
    {
        var a = (ArcSeg)Seg.FromBulge(P3(Check(index)), P3((index + 1) % v.Count), v[index].Bulge);
        double s = a.Sweep >= 0 ? a.StartAngle : a.StartAngle + a.Sweep;
        return new CircularArc2d(new Point2d(a.Center.X, a.Center.Y), a.Radius, s, s + Math.Abs(a.Sweep), Vector2d.XAxis, a.Sweep < 0);
    }
    public bool OnSegmentAt(int index, Point2d pt2d, double value)
    {
        var segs = Segs; if (index >= segs.Count) return false;
        var p = new Point3d(pt2d.X, pt2d.Y, Elevation);
        return segs[index].At(segs[index].ClosestT(p, false)).DistanceTo(p) < 1e-9;
    }
    public override void TransformBy(Matrix3d m)
    {
        bool mirrored = (m * Vector3d.XAxis).CrossProduct(m * Vector3d.YAxis).Z < 0;
        double s = m.GetScale();
        for (int i = 0; i < v.Count; i++)
        {
            var p = m * P3(i);
            v[i] = (new Point2d(p.X, p.Y), mirrored ? -v[i].Bulge : v[i].Bulge, v[i].StartWidth * s, v[i].EndWidth * s);
        }
        if (v.Count > 0) Elevation = (m * P3(0)).Z;
        else Elevation = (m * new Point3d(0, 0, Elevation)).Z;
    }
    public override void ReverseCurve()
    {
        int n = v.Count; if (n < 2) return;
        var pts = v.Select(x => x.Pt).Reverse().ToList();
        var rev = new List<(Point2d, double, double, double)>();
        for (int i = 0; i < n; i++)
        {
            int src = closed ? (n - 2 - i + n) % n : n - 2 - i;
            var seg = src >= 0 && src < n ? v[src] : default;
            rev.Add((pts[i], src >= 0 ? -seg.Bulge : 0, src >= 0 ? seg.EndWidth : 0, src >= 0 ? seg.StartWidth : 0));
        }
        v = rev;
    }
    public void ConvertFrom(Entity entity, bool transferId)
    {
        v.Clear();
        if (entity is Curve c)
        {
            foreach (var s in c.Segs) AddVertexAt(v.Count, new Point2d(s.Start.X, s.Start.Y), s is ArcSeg a ? a.Bulge : 0, 0, 0);
            if (c.Closed) closed = true; else { var e = c.EndPoint; AddVertexAt(v.Count, new Point2d(e.X, e.Y), 0, 0, 0); }
            SetPropertiesFrom(entity);
        }
    }
    public Polyline2d ConvertTo(bool transferId) { var p = new Polyline2d(); p.SetFrom(this); return p; }
    public void MinimizeMemory() { }
    public void MaximizeMemory() { }
    public void JoinEntity(Entity other) => JoinEntities([other]);
    /// <summary>Appends curves that meet this polyline's end (or start), as AutoCAD's join does.</summary>
    public void JoinEntities(Entity[] others)
    {
        var pending = others.OfType<Curve>().ToList(); bool grew = true;
        while (grew && pending.Count > 0)
        {
            grew = false;
            foreach (var c in pending.ToList())
            {
                var segs = c.Segs.ToList();
                if (segs.Count == 0) { pending.Remove(c); continue; }
                var end = EndPoint; var start = StartPoint;
                List<Seg> add = null; bool atEnd = true;
                if (c.StartPoint.IsEqualTo(end, new Tolerance(1e-6, 1e-6))) add = segs;
                else if (c.EndPoint.IsEqualTo(end, new Tolerance(1e-6, 1e-6))) add = Reverse(segs);
                else if (c.EndPoint.IsEqualTo(start, new Tolerance(1e-6, 1e-6))) { add = segs; atEnd = false; }
                else if (c.StartPoint.IsEqualTo(start, new Tolerance(1e-6, 1e-6))) { add = Reverse(segs); atEnd = false; }
                if (add == null) continue;
                if (atEnd)
                {
                    v[v.Count - 1] = (v[v.Count - 1].Pt, add[0] is ArcSeg a0 ? a0.Bulge : 0, 0, 0);
                    foreach (var s in add) AddVertexAt(v.Count, new Point2d(s.End.X, s.End.Y), 0, 0, 0);
                    for (int k = 0; k < add.Count; k++) if (add[k] is ArcSeg ak && k > 0) SetBulgeAt(v.Count - 1 - add.Count + k, ak.Bulge);
                }
                else
                {
                    for (int k = add.Count - 1; k >= 0; k--) v.Insert(0, (new Point2d(add[k].Start.X, add[k].Start.Y), add[k] is ArcSeg ak ? ak.Bulge : 0, 0, 0));
                }
                pending.Remove(c); grew = true;
            }
        }
        if (pending.Count > 0) throw new Runtime.Exception(ErrorStatus.InvalidInput, "eNotConnected");
    }
    private static List<Seg> Reverse(List<Seg> segs) => segs.AsEnumerable().Reverse().Select(s => s.Part(1, 0)).ToList();
    protected override void Deepen() { v = [.. v]; }
}

/// <summary>The old-style 2D polyline, kept as its vertices.</summary>
public class Polyline2d : Curve, IEnumerable<ObjectId>
{
    internal List<(Point3d Pt, double Bulge)> verts = [];
    private bool closed;
    public Polyline2d() { }
    public Polyline2d(Poly2dType type, Point3dCollection vertices, double elevation, bool closed, double startWidth, double endWidth, DoubleCollection bulges)
    {
        for (int i = 0; i < vertices.Count; i++) verts.Add((vertices[i], bulges != null && i < bulges.Count ? bulges[i] : 0));
        this.closed = closed; Elevation = elevation;
    }
    /// <summary>The height of the vertices (all at one height).</summary>
    public double Elevation { get => verts.Count > 0 ? verts[0].Pt.Z : 0; set => verts = verts.Select(x => (new Point3d(x.Pt.X, x.Pt.Y, value), x.Bulge)).ToList(); }
    public double ConstantWidth { get; set; }
    internal void SetFrom(Polyline p) { verts = Enumerable.Range(0, p.NumberOfVertices).Select(i => (p.GetPoint3dAt(i), p.GetBulgeAt(i))).ToList(); closed = p.Closed; SetPropertiesFrom(p); }
    public override bool Closed { get => closed; set => closed = value; }
    public Poly2dType PolyType { get; set; }
    public double DefaultStartWidth { get; set; }
    public double DefaultEndWidth { get; set; }
    public double Length => Segs.Sum(s => s.Length);
    internal override IList<Seg> Segs
    {
        get
        {
            var list = new List<Seg>(); int n = verts.Count, m = closed ? n : n - 1;
            for (int i = 0; i < m; i++) list.Add(Seg.FromBulge(verts[i].Pt, verts[(i + 1) % n].Pt, verts[i].Bulge));
            return list;
        }
    }
    internal override bool Unbounded => !closed;
    public override void TransformBy(Matrix3d m) => verts = verts.Select(x => (m * x.Pt, x.Bulge)).ToList();
    /// <summary>
    /// Yields no vertex ids in this stub, whereas AutoCAD enumerates the ObjectIds of the
    /// polyline's vertex entities.
    /// </summary>
    public IEnumerator<ObjectId> GetEnumerator() => Enumerable.Empty<ObjectId>().GetEnumerator();
    System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    public Point3d VertexPosition(int i) => verts[i].Pt;
    protected override void Deepen() { verts = [.. verts]; }
}

public class Polyline3d : Curve, IEnumerable<ObjectId>
{
    internal List<Point3d> verts = [];
    private bool closed;
    public Polyline3d() { }
    public Polyline3d(Poly3dType type, Point3dCollection vertices, bool closed) { verts = [.. vertices.Cast<Point3d>()]; this.closed = closed; }
    public override bool Closed { get => closed; set => closed = value; }
    public Poly3dType PolyType { get; set; }
    public double Length => Segs.Sum(s => s.Length);
    internal override IList<Seg> Segs
    {
        get
        {
            var list = new List<Seg>(); int n = verts.Count, m = closed ? n : n - 1;
            for (int i = 0; i < m; i++) list.Add(new LineSeg(verts[i], verts[(i + 1) % n]));
            return list;
        }
    }
    internal override bool Unbounded => !closed;
    public override void TransformBy(Matrix3d m) => verts = verts.Select(p => m * p).ToList();
    /// <summary>
    /// Yields no vertex ids in this stub, whereas AutoCAD enumerates the ObjectIds of the 3D
    /// polyline's vertex entities.
    /// </summary>
    public IEnumerator<ObjectId> GetEnumerator() => Enumerable.Empty<ObjectId>().GetEnumerator();
    System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    public Point3d VertexPosition(int i) => verts[i];
    protected override void Deepen() { verts = [.. verts]; }
}
