// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry: points, vectors and scales, as the plug-in calls them.
namespace Autodesk.AutoCAD.Geometry;

public struct Point3d : IEquatable<Point3d>
{
    public double X, Y, Z;
    public Point3d(double x, double y, double z) { X = x; Y = y; Z = z; }
    public Point3d(double[] xyz) : this(xyz[0], xyz[1], xyz.Length > 2 ? xyz[2] : 0) { }
    public Point3d(Plane plane, Point2d point) : this() => this = plane.PointOnPlane + plane.XAxis * point.X + plane.YAxis * point.Y;
    public static readonly Point3d Origin = new(0, 0, 0);
    public double this[int i] => i == 0 ? X : i == 1 ? Y : Z;
    public double DistanceTo(Point3d p) => (p - this).Length;
    public Vector3d GetVectorTo(Point3d p) => p - this;
    public Point3d Add(Vector3d v) => this + v;
    public Point3d Subtract(Vector3d v) => this - v;
    public Point3d MultiplyBy(double f) => new(X * f, Y * f, Z * f);
    public Point3d DivideBy(double f) => new(X / f, Y / f, Z / f);
    public Point3d TransformBy(Matrix3d m) => m.Apply(this);
    public Point3d RotateBy(double angle, Vector3d axis, Point3d center) => TransformBy(Matrix3d.Rotation(angle, axis, center));
    public Point3d ScaleBy(double f, Point3d center) => center + (this - center) * f;
    public Point3d Mirror(Plane plane) => TransformBy(Matrix3d.Mirroring(plane));
    public Point3d OrthoProject(Plane plane) => this - plane.Normal * plane.SignedDistanceTo(this);
    public Point3d Project(Plane plane, Vector3d dir) => this - dir * (plane.SignedDistanceTo(this) / dir.DotProduct(plane.Normal));
    public Point2d Convert2d(Plane plane) { var v = this - plane.PointOnPlane; return new Point2d(v.DotProduct(plane.XAxis), v.DotProduct(plane.YAxis)); }
    public bool IsEqualTo(Point3d p) => IsEqualTo(p, Tolerance.Global);
    public bool IsEqualTo(Point3d p, Tolerance t) => DistanceTo(p) <= t.EqualPoint;
    public double[] ToArray() => [X, Y, Z];
    public Vector3d ToVector3d() => new(X, Y, Z);
    public Vector3d GetAsVector() => new(X, Y, Z);
    public static Point3d operator +(Point3d p, Vector3d v) => new(p.X + v.X, p.Y + v.Y, p.Z + v.Z);
    public static Point3d operator -(Point3d p, Vector3d v) => new(p.X - v.X, p.Y - v.Y, p.Z - v.Z);
    public static Vector3d operator -(Point3d a, Point3d b) => new(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
    public static Point3d operator *(Matrix3d m, Point3d p) => m.Apply(p);
    public static Point3d operator *(double f, Point3d p) => p.MultiplyBy(f);
    public static Point3d operator *(Point3d p, double f) => p.MultiplyBy(f);
    public static Point3d operator /(Point3d p, double f) => p.DivideBy(f);
    /// <summary>Equal within the global tolerance, as the host compares points.</summary>
    public static bool operator ==(Point3d a, Point3d b) => a.IsEqualTo(b);
    public static bool operator !=(Point3d a, Point3d b) => !(a == b);
    public bool Equals(Point3d p) => X == p.X && Y == p.Y && Z == p.Z;
    public override bool Equals(object o) => o is Point3d p && Equals(p);
    public override int GetHashCode() => X.GetHashCode() ^ (Y.GetHashCode() * 397) ^ (Z.GetHashCode() * 7919);
    public override string ToString() => $"({Fmt(X)},{Fmt(Y)},{Fmt(Z)})";
    internal static string Fmt(double d) => d.ToString("0.##########", System.Globalization.CultureInfo.InvariantCulture);
}

public struct Point2d : IEquatable<Point2d>
{
    public double X, Y;
    public Point2d(double x, double y) { X = x; Y = y; }
    public Point2d(double[] xy) : this(xy[0], xy[1]) { }
    public static readonly Point2d Origin = new(0, 0);
    public double this[int i] => i == 0 ? X : Y;
    public double DistanceTo(Point2d p) => (p - this).Length;
    public double GetDistanceTo(Point2d p) => DistanceTo(p);
    public Vector2d GetVectorTo(Point2d p) => p - this;
    public Point2d Add(Vector2d v) => this + v;
    public Point2d Subtract(Vector2d v) => this - v;
    public Point2d MultiplyBy(double f) => new(X * f, Y * f);
    public Point2d DivideBy(double f) => new(X / f, Y / f);
    public Point2d TransformBy(Matrix2d m) => m.Apply(this);
    public Point2d RotateBy(double angle, Point2d center) => center + (this - center).RotateBy(angle);
    public Point2d ScaleBy(double f, Point2d center) => center + (this - center) * f;
    public Point2d Mirror(Line2d line) { var p = line.GetClosestPointTo(this).Point; return p + (p - this); }
    public Point3d Convert3d(Plane plane) => new(plane, this);
    public bool IsEqualTo(Point2d p) => IsEqualTo(p, Tolerance.Global);
    public bool IsEqualTo(Point2d p, Tolerance t) => DistanceTo(p) <= t.EqualPoint;
    public double[] ToArray() => [X, Y];
    public Vector2d GetAsVector() => new(X, Y);
    public static Point2d operator +(Point2d p, Vector2d v) => new(p.X + v.X, p.Y + v.Y);
    public static Point2d operator -(Point2d p, Vector2d v) => new(p.X - v.X, p.Y - v.Y);
    public static Vector2d operator -(Point2d a, Point2d b) => new(a.X - b.X, a.Y - b.Y);
    public static Point2d operator *(Point2d p, double f) => p.MultiplyBy(f);
    public static Point2d operator *(double f, Point2d p) => p.MultiplyBy(f);
    public static Point2d operator *(Matrix2d m, Point2d p) => m.Apply(p);
    public static Point2d operator /(Point2d p, double f) => p.DivideBy(f);
    public static bool operator ==(Point2d a, Point2d b) => a.IsEqualTo(b);
    public static bool operator !=(Point2d a, Point2d b) => !(a == b);
    public bool Equals(Point2d p) => X == p.X && Y == p.Y;
    public override bool Equals(object o) => o is Point2d p && Equals(p);
    public override int GetHashCode() => X.GetHashCode() ^ (Y.GetHashCode() * 397);
    public override string ToString() => $"({Point3d.Fmt(X)},{Point3d.Fmt(Y)})";
}

public struct Vector3d : IEquatable<Vector3d>
{
    public double X, Y, Z;
    public Vector3d(double x, double y, double z) { X = x; Y = y; Z = z; }
    public Vector3d(double[] xyz) : this(xyz[0], xyz[1], xyz.Length > 2 ? xyz[2] : 0) { }
    public static readonly Vector3d XAxis = new(1, 0, 0), YAxis = new(0, 1, 0), ZAxis = new(0, 0, 1);
    public double this[int i] => i == 0 ? X : i == 1 ? Y : Z;
    public double Length => Math.Sqrt(X * X + Y * Y + Z * Z);
    public double LengthSqrd => X * X + Y * Y + Z * Z;
    public bool IsUnitLength() => Math.Abs(Length - 1) <= Tolerance.Global.EqualVector;
    public bool IsZeroLength() => Length <= Tolerance.Global.EqualVector;
    public bool IsZeroLength(Tolerance t) => Length <= t.EqualVector;
    public Vector3d GetNormal() { var l = Length; return l == 0 ? this : this / l; }
    /// <summary>
    /// The tolerance is ignored here, so the vector is normalized unless its length is exactly
    /// zero; AutoCAD uses the tolerance's EqualVector to decide which vectors count as zero length.
    /// </summary>
    public Vector3d GetNormal(Tolerance t) => GetNormal();
    public Vector3d Negate() => -this;
    public Vector3d Add(Vector3d v) => this + v;
    public Vector3d Subtract(Vector3d v) => this - v;
    public Vector3d MultiplyBy(double f) => this * f;
    public Vector3d DivideBy(double f) => this / f;
    public double DotProduct(Vector3d v) => X * v.X + Y * v.Y + Z * v.Z;
    public Vector3d CrossProduct(Vector3d v) => new(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X);
    public double GetAngleTo(Vector3d v)
    {
        double d = Length * v.Length;
        return d == 0 ? 0 : Math.Acos(Math.Max(-1, Math.Min(1, DotProduct(v) / d)));
    }
    /// <summary>The angle from this vector to v, counter-clockwise about reference, 0 to 2π.</summary>
    public double GetAngleTo(Vector3d v, Vector3d reference)
    {
        double a = GetAngleTo(v);
        return CrossProduct(v).DotProduct(reference) < 0 ? 2 * Math.PI - a : a;
    }
    public Vector3d RotateBy(double angle, Vector3d axis) => Matrix3d.Rotation(angle, axis, Point3d.Origin).Apply(this);
    public Vector3d TransformBy(Matrix3d m) => m.Apply(this);
    public Vector3d GetPerpendicularVector() => Math.Abs(X) < 1.0 / 64 && Math.Abs(Y) < 1.0 / 64 ? YAxis.CrossProduct(this) : ZAxis.CrossProduct(this);
    public bool IsParallelTo(Vector3d v) => IsParallelTo(v, Tolerance.Global);
    public bool IsParallelTo(Vector3d v, Tolerance t) => GetNormal().CrossProduct(v.GetNormal()).Length <= t.EqualVector;
    public bool IsPerpendicularTo(Vector3d v) => IsPerpendicularTo(v, Tolerance.Global);
    public bool IsPerpendicularTo(Vector3d v, Tolerance t) => Math.Abs(GetNormal().DotProduct(v.GetNormal())) <= t.EqualVector;
    public bool IsCodirectionalTo(Vector3d v) => IsCodirectionalTo(v, Tolerance.Global);
    public bool IsCodirectionalTo(Vector3d v, Tolerance t) => IsParallelTo(v, t) && DotProduct(v) > 0;
    public bool IsEqualTo(Vector3d v) => IsEqualTo(v, Tolerance.Global);
    public bool IsEqualTo(Vector3d v, Tolerance t) => (this - v).Length <= t.EqualVector;
    public Vector2d Convert2d(Plane plane) => new(DotProduct(plane.XAxis), DotProduct(plane.YAxis));
    public double[] ToArray() => [X, Y, Z];
    public static Vector3d operator +(Vector3d a, Vector3d b) => new(a.X + b.X, a.Y + b.Y, a.Z + b.Z);
    public static Vector3d operator -(Vector3d a, Vector3d b) => new(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
    public static Vector3d operator -(Vector3d a) => new(-a.X, -a.Y, -a.Z);
    public static Vector3d operator *(Vector3d a, double f) => new(a.X * f, a.Y * f, a.Z * f);
    public static Vector3d operator *(double f, Vector3d a) => a * f;
    public static Vector3d operator *(Matrix3d m, Vector3d v) => m.Apply(v);
    public static Vector3d operator /(Vector3d a, double f) => new(a.X / f, a.Y / f, a.Z / f);
    /// <summary>Equal within the global tolerance, as the host compares vectors.</summary>
    public static bool operator ==(Vector3d a, Vector3d b) => a.IsEqualTo(b);
    public static bool operator !=(Vector3d a, Vector3d b) => !(a == b);
    public bool Equals(Vector3d v) => X == v.X && Y == v.Y && Z == v.Z;
    public override bool Equals(object o) => o is Vector3d v && Equals(v);
    public override int GetHashCode() => X.GetHashCode() ^ (Y.GetHashCode() * 397) ^ (Z.GetHashCode() * 7919);
    public override string ToString() => $"({Point3d.Fmt(X)},{Point3d.Fmt(Y)},{Point3d.Fmt(Z)})";
}

public struct Vector2d : IEquatable<Vector2d>
{
    public double X, Y;
    public Vector2d(double x, double y) { X = x; Y = y; }
    public Vector2d(double[] xy) : this(xy[0], xy[1]) { }
    public static readonly Vector2d XAxis = new(1, 0), YAxis = new(0, 1);
    public double this[int i] => i == 0 ? X : Y;
    public double Length => Math.Sqrt(X * X + Y * Y);
    public double LengthSqrd => X * X + Y * Y;
    /// <summary>The angle from the X axis, 0 to 2π.</summary>
    public double Angle { get { double a = Math.Atan2(Y, X); return a < 0 ? a + 2 * Math.PI : a; } }
    public bool IsZeroLength() => Length <= Tolerance.Global.EqualVector;
    public bool IsUnitLength() => Math.Abs(Length - 1) <= Tolerance.Global.EqualVector;
    public Vector2d GetNormal() { var l = Length; return l == 0 ? this : this / l; }
    public Vector2d Negate() => -this;
    public Vector2d Add(Vector2d v) => this + v;
    public Vector2d Subtract(Vector2d v) => this - v;
    public Vector2d MultiplyBy(double f) => this * f;
    public Vector2d DivideBy(double f) => this / f;
    public double DotProduct(Vector2d v) => X * v.X + Y * v.Y;
    public Vector2d GetPerpendicularVector() => new(-Y, X);
    public Vector2d RotateBy(double angle) => new(X * Math.Cos(angle) - Y * Math.Sin(angle), X * Math.Sin(angle) + Y * Math.Cos(angle));
    public Vector2d TransformBy(Matrix2d m) => m.Apply(this);
    public double GetAngleTo(Vector2d v)
    {
        double d = Length * v.Length;
        return d == 0 ? 0 : Math.Acos(Math.Max(-1, Math.Min(1, DotProduct(v) / d)));
    }
    public bool IsParallelTo(Vector2d v) => IsParallelTo(v, Tolerance.Global);
    public bool IsParallelTo(Vector2d v, Tolerance t) { var a = GetNormal(); var b = v.GetNormal(); return Math.Abs(a.X * b.Y - a.Y * b.X) <= t.EqualVector; }
    public bool IsPerpendicularTo(Vector2d v) => Math.Abs(GetNormal().DotProduct(v.GetNormal())) <= Tolerance.Global.EqualVector;
    public bool IsCodirectionalTo(Vector2d v) => IsParallelTo(v) && DotProduct(v) > 0;
    public bool IsEqualTo(Vector2d v) => IsEqualTo(v, Tolerance.Global);
    public bool IsEqualTo(Vector2d v, Tolerance t) => (this - v).Length <= t.EqualVector;
    public Vector3d Convert3d(Plane plane) => plane.XAxis * X + plane.YAxis * Y;
    public double[] ToArray() => [X, Y];
    public static Vector2d operator +(Vector2d a, Vector2d b) => new(a.X + b.X, a.Y + b.Y);
    public static Vector2d operator -(Vector2d a, Vector2d b) => new(a.X - b.X, a.Y - b.Y);
    public static Vector2d operator -(Vector2d a) => new(-a.X, -a.Y);
    public static Vector2d operator *(Vector2d a, double f) => new(a.X * f, a.Y * f);
    public static Vector2d operator *(double f, Vector2d a) => a * f;
    public static Vector2d operator /(Vector2d a, double f) => new(a.X / f, a.Y / f);
    public static bool operator ==(Vector2d a, Vector2d b) => a.IsEqualTo(b);
    public static bool operator !=(Vector2d a, Vector2d b) => !(a == b);
    public bool Equals(Vector2d v) => X == v.X && Y == v.Y;
    public override bool Equals(object o) => o is Vector2d v && Equals(v);
    public override int GetHashCode() => X.GetHashCode() ^ (Y.GetHashCode() * 397);
    public override string ToString() => $"({Point3d.Fmt(X)},{Point3d.Fmt(Y)})";
}

public struct Scale3d
{
    public double X, Y, Z;
    public Scale3d(double factor) { X = Y = Z = factor; }
    public Scale3d(double x, double y, double z) { X = x; Y = y; Z = z; }
    public double this[int i] => i == 0 ? X : i == 1 ? Y : Z;
    public bool IsProportional() => X == Y && Y == Z;
    public Scale3d MultiplyBy(double f) => new(X * f, Y * f, Z * f);
    public static Scale3d operator *(Scale3d s, double f) => s.MultiplyBy(f);
    public override string ToString() => $"({Point3d.Fmt(X)},{Point3d.Fmt(Y)},{Point3d.Fmt(Z)})";
}

public struct Tolerance : IEquatable<Tolerance>
{
    public Tolerance(double equalVector, double equalPoint) { EqualVector = equalVector; EqualPoint = equalPoint; }
    public double EqualVector { get; }
    public double EqualPoint { get; }
    /// <summary>
    /// Both tolerances default to 1e-10 here. AutoCAD's default global tolerance uses 1e-10 for
    /// points but 1e-12 for vectors, so vector tests such as IsZeroLength, IsParallelTo and ==
    /// accept slightly larger differences in this stub.
    /// </summary>
    public static Tolerance Global { get; set; } = new(1e-10, 1e-10);
    public bool Equals(Tolerance o) => o.EqualVector == EqualVector && o.EqualPoint == EqualPoint;
    public override bool Equals(object o) => o is Tolerance t && Equals(t);
    public override int GetHashCode() => EqualVector.GetHashCode() ^ EqualPoint.GetHashCode();
}
