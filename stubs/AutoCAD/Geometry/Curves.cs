// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry: the curve kinds (3d and 2d) that the plug-in calls.
namespace Autodesk.AutoCAD.Geometry;

/// <summary>
/// Curve kinds in 3d and 2d with evaluation, parameter lookup, reversal and line crossing done by
/// simple closed forms. Splines are followed as straight pieces between their control points. Any
/// curve that keeps the base GetLength reports a parameter span rather than a measured length.
/// </summary>
public abstract class Curve3d : Entity3d, ICloneable
{
    public abstract Point3d StartPoint { get; }
    public abstract Point3d EndPoint { get; }
    public virtual bool HasStartPoint => true;
    public virtual bool HasEndPoint => true;
    public abstract Point3d EvaluatePoint(double param);
    public abstract double GetParameterOf(Point3d point);
    public abstract Curve3d GetReverseParameterCurve();
    /// <summary>
    /// Unlike AutoCAD, which measures the curve between the two parameters, this base gives only
    /// their difference, so ellipses and splines, which keep it, report parameter spans, not
    /// lengths.
    /// </summary>
    public virtual double GetLength(double from, double to) => Math.Abs(to - from);
    public virtual PointOnCurve3d GetClosestPointTo(Point3d point) => new(this, GetParameterOf(point));
    public double GetDistanceTo(Point3d point) => GetClosestPointTo(point).Point.DistanceTo(point);
    public bool IsOn(Point3d point) => IsOn(point, Tolerance.Global);
    public bool IsOn(Point3d point, Tolerance t) => GetDistanceTo(point) <= Math.Max(t.EqualPoint, 1e-9);
    public object Clone() => MemberwiseClone();
}

public class PointOnCurve3d
{
    public PointOnCurve3d(Curve3d curve, double parameter) { Curve = curve; Parameter = parameter; }
    public Curve3d Curve { get; }
    public double Parameter { get; }
    public Point3d Point => Curve.EvaluatePoint(Parameter);
    public Point3d GetPoint() => Point;
    public double GetParameter() => Parameter;
}

/// <summary>A line kind with a point and a direction; the parameter t runs along the direction (start + t·dir).</summary>
public abstract class LinearEntity3d : Curve3d
{
    protected Point3d origin;
    protected Vector3d direction;
    public Point3d PointOnLine => origin;
    public Vector3d Direction => direction;
    protected virtual double Clamp(double t) => t;
    public override Point3d EvaluatePoint(double param) => origin + direction * param;
    public override double GetParameterOf(Point3d p) => direction.LengthSqrd == 0 ? 0 : Clamp((p - origin).DotProduct(direction) / direction.LengthSqrd);
    public override double GetLength(double from, double to) => Math.Abs(to - from) * direction.Length;
    public bool IsParallelTo(LinearEntity3d other) => direction.IsParallelTo(other.direction);
    public bool IsParallelTo(LinearEntity3d other, Tolerance t) => direction.IsParallelTo(other.direction, t);
    public bool IsPerpendicularTo(LinearEntity3d other) => direction.IsPerpendicularTo(other.direction);
    public bool IsColinearTo(LinearEntity3d other) => IsColinearTo(other, Tolerance.Global);
    public bool IsColinearTo(LinearEntity3d other, Tolerance t) =>
        IsParallelTo(other, t) && new Line3d(origin, direction).GetDistanceTo(other.origin) <= Math.Max(t.EqualPoint, 1e-9);
    public Line3d GetPerpendicularLine(Point3d p) => new(p, direction.GetPerpendicularVector());
    public Point3d[] IntersectWith(LinearEntity3d other) => IntersectWith(other, Tolerance.Global);
    /// <summary>The crossing point of two lines (within tolerance), limited to each one's extent.</summary>
    public Point3d[] IntersectWith(LinearEntity3d other, Tolerance tol)
    {
        var d1 = direction; var d2 = other.direction; var w = origin - other.origin;
        double a = d1.DotProduct(d1), b = d1.DotProduct(d2), c = d2.DotProduct(d2), d = d1.DotProduct(w), e = d2.DotProduct(w);
        double den = a * c - b * b;
        if (Math.Abs(den) <= 1e-12 * a * c) return [];
        double s = (b * e - c * d) / den, t = (a * e - b * d) / den;
        var p = origin + d1 * s; var q = other.origin + d2 * t;
        double eps = Math.Max(tol.EqualPoint, 1e-9);
        if (p.DistanceTo(q) > eps || !InRange(s, eps / Math.Sqrt(a)) || !other.InRange(t, eps / Math.Sqrt(c))) return [];
        return [p];
    }
    internal virtual bool InRange(double t, double eps) => true;
}

public class Line3d : LinearEntity3d
{
    public Line3d() { direction = Vector3d.XAxis; }
    public Line3d(Point3d point, Vector3d vector) { origin = point; direction = vector; }
    public Line3d(Point3d p1, Point3d p2) { origin = p1; direction = p2 - p1; }
    public override Point3d StartPoint => origin;
    public override Point3d EndPoint => origin + direction;
    public override bool HasStartPoint => false;
    public override bool HasEndPoint => false;
    public override Curve3d GetReverseParameterCurve() => new Line3d(origin, -direction);
    public override Entity3d TransformBy(Matrix3d m) { origin = m * origin; direction = m * direction; return this; }
}

public class Ray3d : LinearEntity3d
{
    public Ray3d(Point3d point, Vector3d vector) { origin = point; direction = vector; }
    public override Point3d StartPoint => origin;
    public override Point3d EndPoint => origin + direction;
    public override bool HasEndPoint => false;
    protected override double Clamp(double t) => Math.Max(0, t);
    internal override bool InRange(double t, double eps) => t >= -eps;
    public override Curve3d GetReverseParameterCurve() => new Ray3d(origin, -direction);
    public override Entity3d TransformBy(Matrix3d m) { origin = m * origin; direction = m * direction; return this; }
}

public class LineSegment3d : LinearEntity3d
{
    public LineSegment3d() { }
    public LineSegment3d(Point3d start, Point3d end) { origin = start; direction = end - start; }
    public override Point3d StartPoint => origin;
    public override Point3d EndPoint => origin + direction;
    public Point3d MidPoint => origin + direction * 0.5;
    public double Length => direction.Length;
    public void Set(Point3d start, Point3d end) { origin = start; direction = end - start; }
    protected override double Clamp(double t) => Math.Max(0, Math.Min(1, t));
    internal override bool InRange(double t, double eps) => t >= -eps && t <= 1 + eps;
    public override Curve3d GetReverseParameterCurve() => new LineSegment3d(EndPoint, StartPoint);
    public override Entity3d TransformBy(Matrix3d m) { var s = m * StartPoint; var e = m * EndPoint; Set(s, e); return this; }
}

public class CircularArc3d : Curve3d
{
    public CircularArc3d(Point3d center, Vector3d normal, double radius) : this(center, normal, normal.GetPerpendicularVector(), radius, 0, 2 * Math.PI) { }
    public CircularArc3d(Point3d center, Vector3d normal, Vector3d referenceVector, double radius, double startAngle, double endAngle)
    {
        Center = center; Normal = normal.GetNormal(); ReferenceVector = referenceVector.GetNormal(); Radius = radius; StartAngle = startAngle; EndAngle = endAngle;
    }
    /// <summary>The arc through three points.</summary>
    public CircularArc3d(Point3d start, Point3d middle, Point3d end)
    {
        var plane = new Plane(start, middle - start, end - start);
        var a = start.Convert2d(plane); var b = middle.Convert2d(plane); var c = end.Convert2d(plane);
        var arc = new CircularArc2d(a, b, c);
        Center = new Point3d(plane, arc.Center); Normal = plane.Normal; ReferenceVector = plane.XAxis; Radius = arc.Radius;
        StartAngle = arc.StartAngle; EndAngle = arc.EndAngle;
        if (arc.IsClockWise) { Normal = -Normal; ReferenceVector = plane.XAxis; StartAngle = 2 * Math.PI - arc.StartAngle; EndAngle = 2 * Math.PI - arc.EndAngle; if (EndAngle < StartAngle) EndAngle += 2 * Math.PI; }
    }
    public Point3d Center { get; private set; }
    public Vector3d Normal { get; private set; }
    public Vector3d ReferenceVector { get; private set; }
    public double Radius { get; private set; }
    public double StartAngle { get; private set; }
    public double EndAngle { get; private set; }
    private Vector3d Y => Normal.CrossProduct(ReferenceVector);
    public override Point3d EvaluatePoint(double a) => Center + ReferenceVector * (Radius * Math.Cos(a)) + Y * (Radius * Math.Sin(a));
    public override Point3d StartPoint => EvaluatePoint(StartAngle);
    public override Point3d EndPoint => EvaluatePoint(EndAngle);
    public override double GetParameterOf(Point3d p)
    {
        var v = p - Center; double a = Math.Atan2(v.DotProduct(Y), v.DotProduct(ReferenceVector));
        while (a < StartAngle) a += 2 * Math.PI;
        if (a > EndAngle) { double toEnd = a - EndAngle, toStart = StartAngle + 2 * Math.PI - a; a = toEnd < toStart ? EndAngle : StartAngle; }
        return a;
    }
    public override double GetLength(double from, double to) => Math.Abs(to - from) * Radius;
    public override Curve3d GetReverseParameterCurve() => new CircularArc3d(Center, -Normal, ReferenceVector, Radius, 2 * Math.PI - EndAngle, 2 * Math.PI - StartAngle);
    public override Entity3d TransformBy(Matrix3d m)
    {
        double s = m.GetScale(); Center = m * Center; Normal = (m * Normal).GetNormal(); ReferenceVector = (m * ReferenceVector).GetNormal(); Radius *= s; return this;
    }
}

/// <summary>A database curve's geometry seen as a Ge curve.</summary>
public class ExternalCurve3d : Curve3d
{
    public ExternalCurve3d(Curve3d curve) { NativeCurve = curve; }
    public Curve3d NativeCurve { get; }
    public bool IsNativeCurve => true;
    public bool IsLineSegment => NativeCurve is LineSegment3d;
    public bool IsLine => NativeCurve is Line3d;
    public bool IsCircularArc => NativeCurve is CircularArc3d;
    public override Point3d StartPoint => NativeCurve.StartPoint;
    public override Point3d EndPoint => NativeCurve.EndPoint;
    public override Point3d EvaluatePoint(double p) => NativeCurve.EvaluatePoint(p);
    public override double GetParameterOf(Point3d p) => NativeCurve.GetParameterOf(p);
    public override Curve3d GetReverseParameterCurve() => new ExternalCurve3d(NativeCurve.GetReverseParameterCurve());
}

public class EllipticalArc3d : Curve3d
{
    public EllipticalArc3d(Point3d center, Vector3d majorAxis, Vector3d minorAxis, double majorRadius, double minorRadius, double startAngle, double endAngle)
    {
        Center = center; MajorAxis = majorAxis.GetNormal(); MinorAxis = minorAxis.GetNormal(); MajorRadius = majorRadius; MinorRadius = minorRadius; StartAngle = startAngle; EndAngle = endAngle;
    }
    public Point3d Center { get; private set; }
    public Vector3d MajorAxis { get; private set; }
    public Vector3d MinorAxis { get; private set; }
    public double MajorRadius { get; }
    public double MinorRadius { get; }
    public double StartAngle { get; }
    public double EndAngle { get; }
    public override Point3d EvaluatePoint(double a) => Center + MajorAxis * (MajorRadius * Math.Cos(a)) + MinorAxis * (MinorRadius * Math.Sin(a));
    public override Point3d StartPoint => EvaluatePoint(StartAngle);
    public override Point3d EndPoint => EvaluatePoint(EndAngle);
    public override double GetParameterOf(Point3d p) { var v = p - Center; return Math.Atan2(v.DotProduct(MinorAxis) / MinorRadius, v.DotProduct(MajorAxis) / MajorRadius); }
    public override Curve3d GetReverseParameterCurve() => new EllipticalArc3d(Center, MajorAxis, -MinorAxis, MajorRadius, MinorRadius, -EndAngle, -StartAngle);
}

/// <summary>A spline kept by its control points, evaluated as the polyline through them.</summary>
public class NurbCurve3d : Curve3d
{
    private readonly List<Point3d> points;
    /// <summary>
    /// The periodic flag is dropped and the knots are only stored, while AutoCAD builds the spline
    /// from degree, knots and control points together.
    /// </summary>
    public NurbCurve3d(int degree, KnotCollection knots, Point3dCollection controlPoints, bool isPeriodic) { Degree = degree; Knots = knots; points = [.. controlPoints]; }
    public int Degree { get; }
    public KnotCollection Knots { get; }
    public int NumberOfControlPoints => points.Count;
    public Point3d ControlPointAt(int index) => points[index];
    /// <summary>
    /// Always reports a non-periodic curve with period 0 here, while AutoCAD reports whether the
    /// spline really is periodic.
    /// </summary>
    public bool IsPeriodic(out double period) { period = 0; return false; }
    public override Point3d StartPoint => points[0];
    public override Point3d EndPoint => points[points.Count - 1];
    public override Point3d EvaluatePoint(double t)
    {
        int n = points.Count - 1; double x = Math.Max(0, Math.Min(1, t)) * n; int i = Math.Min((int)x, Math.Max(0, n - 1));
        return n == 0 ? points[0] : points[i] + (points[i + 1] - points[i]) * (x - i);
    }
    /// <summary>
    /// Always 0 in this stub, unlike AutoCAD, which returns the parameter of the point on the
    /// spline. The base GetClosestPointTo, GetDistanceTo and IsOn therefore always work from the
    /// first control point.
    /// </summary>
    public override double GetParameterOf(Point3d p) => 0;
    public override Curve3d GetReverseParameterCurve() { var c = new Point3dCollection(); foreach (var q in Enumerable.Reverse(points)) c.Add(q); return new NurbCurve3d(Degree, Knots, c, false); }
}

public abstract class Curve2d : ICloneable
{
    public abstract Point2d StartPoint { get; }
    public abstract Point2d EndPoint { get; }
    public abstract Point2d EvaluatePoint(double param);
    public object Clone() => MemberwiseClone();
}

public class PointOnCurve2d
{
    public PointOnCurve2d(Point2d point, double parameter) { Point = point; Parameter = parameter; }
    public Point2d Point { get; }
    public double Parameter { get; }
}

public class LineSegment2d : Curve2d
{
    public LineSegment2d(Point2d start, Point2d end) { Start = start; End = end; }
    private Point2d Start, End;
    public override Point2d StartPoint => Start;
    public override Point2d EndPoint => End;
    public Point2d MidPoint => Start + (End - Start) * 0.5;
    public double Length => Start.DistanceTo(End);
    public Vector2d Direction => End - Start;
    public override Point2d EvaluatePoint(double t) => Start + (End - Start) * t;
}

public class Line2d : Curve2d
{
    public Line2d(Point2d point, Vector2d direction) { PointOnLine = point; Direction = direction; }
    public Line2d(Point2d p1, Point2d p2) : this(p1, p2 - p1) { }
    public Point2d PointOnLine { get; }
    public Vector2d Direction { get; }
    public override Point2d StartPoint => PointOnLine;
    public override Point2d EndPoint => PointOnLine + Direction;
    public override Point2d EvaluatePoint(double t) => PointOnLine + Direction * t;
    public PointOnCurve2d GetClosestPointTo(Point2d p)
    {
        double t = (p - PointOnLine).DotProduct(Direction) / Direction.LengthSqrd;
        return new(EvaluatePoint(t), t);
    }
}

public class CircularArc2d : Curve2d
{
    public CircularArc2d(Point2d center, double radius) : this(center, radius, 0, 2 * Math.PI, Vector2d.XAxis, false) { }
    public CircularArc2d(Point2d center, double radius, double startAngle, double endAngle, Vector2d referenceVector, bool isClockWise)
    {
        Center = center; Radius = radius; StartAngle = startAngle; EndAngle = endAngle; ReferenceVector = referenceVector; IsClockWise = isClockWise;
    }
    /// <summary>The arc through three points.</summary>
    public CircularArc2d(Point2d start, Point2d point, Point2d end)
    {
        double ax = start.X, ay = start.Y, bx = point.X, by = point.Y, cx = end.X, cy = end.Y;
        double d = 2 * (ax * (by - cy) + bx * (cy - ay) + cx * (ay - by));
        double ux = ((ax * ax + ay * ay) * (by - cy) + (bx * bx + by * by) * (cy - ay) + (cx * cx + cy * cy) * (ay - by)) / d;
        double uy = ((ax * ax + ay * ay) * (cx - bx) + (bx * bx + by * by) * (ax - cx) + (cx * cx + cy * cy) * (bx - ax)) / d;
        Center = new(ux, uy); Radius = Center.DistanceTo(start); ReferenceVector = Vector2d.XAxis;
        IsClockWise = (point - start).X * (end - start).Y - (point - start).Y * (end - start).X < 0;
        double s = (start - Center).Angle, e = (end - Center).Angle;
        if (IsClockWise) { StartAngle = e; EndAngle = s; } else { StartAngle = s; EndAngle = e; }
        if (EndAngle < StartAngle) EndAngle += 2 * Math.PI;
    }
    public Point2d Center { get; }
    public double Radius { get; }
    public double StartAngle { get; }
    public double EndAngle { get; }
    public Vector2d ReferenceVector { get; }
    public bool IsClockWise { get; }
    private Point2d At(double a) => Center + new Vector2d(Math.Cos(a), Math.Sin(a)) * Radius;
    public override Point2d StartPoint => IsClockWise ? At(EndAngle) : At(StartAngle);
    public override Point2d EndPoint => IsClockWise ? At(StartAngle) : At(EndAngle);
    public override Point2d EvaluatePoint(double a) => At(a);
}

public class EllipticalArc2d : Curve2d
{
    public EllipticalArc2d(Point2d center, Vector2d majorAxis, Vector2d minorAxis, double majorRadius, double minorRadius, double startAngle, double endAngle)
    {
        Center = center; MajorAxis = majorAxis.GetNormal(); MinorAxis = minorAxis.GetNormal(); MajorRadius = majorRadius; MinorRadius = minorRadius; StartAngle = startAngle; EndAngle = endAngle;
    }
    public Point2d Center { get; }
    public Vector2d MajorAxis { get; }
    public Vector2d MinorAxis { get; }
    public double MajorRadius { get; }
    public double MinorRadius { get; }
    public double StartAngle { get; }
    public double EndAngle { get; }
    public override Point2d EvaluatePoint(double a) => Center + MajorAxis * (MajorRadius * Math.Cos(a)) + MinorAxis * (MinorRadius * Math.Sin(a));
    public override Point2d StartPoint => EvaluatePoint(StartAngle);
    public override Point2d EndPoint => EvaluatePoint(EndAngle);
}

/// <summary>A spline kept by its fit (control) points; evaluated as the polyline through them.</summary>
public class NurbCurve2d : Curve2d
{
    public NurbCurve2d(int degree, KnotCollection knots, Point2dCollection controlPoints, DoubleCollection weights, bool periodic)
    {
        // Knots, weights and the periodic flag are ignored here, while AutoCAD uses them to shape
        // the curve.
        Degree = degree; ControlPoints = controlPoints;
    }
    public NurbCurve2d(int degree, KnotCollection knots, Point2dCollection controlPoints, bool periodic) : this(degree, knots, controlPoints, null, periodic) { }
    public int Degree { get; }
    public Point2dCollection ControlPoints { get; }
    public override Point2d StartPoint => ControlPoints[0];
    public override Point2d EndPoint => ControlPoints[ControlPoints.Count - 1];
    public override Point2d EvaluatePoint(double t)
    {
        int n = ControlPoints.Count - 1; double x = Math.Max(0, Math.Min(1, t)) * n; int i = Math.Min((int)x, Math.Max(0, n - 1));
        return n == 0 ? ControlPoints[0] : ControlPoints[i] + (ControlPoints[i + 1] - ControlPoints[i]) * (x - i);
    }
}

public struct Extents2d
{
    public Extents2d(Point2d min, Point2d max) { MinPoint = min; MaxPoint = max; }
    public Extents2d(double minX, double minY, double maxX, double maxY) : this(new Point2d(minX, minY), new Point2d(maxX, maxY)) { }
    public Point2d MinPoint { get; }
    public Point2d MaxPoint { get; }
}
