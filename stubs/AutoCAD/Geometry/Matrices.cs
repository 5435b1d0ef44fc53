// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry: transformation matrices, planes and coordinate systems.
namespace Autodesk.AutoCAD.Geometry;

/// <summary>
/// Row-major 4x4 and 2d affine matrices, planes and coordinate systems. Points go through full
/// homogeneous multiplication and vectors through the upper 3x3 only. Inversion is Gauss-Jordan
/// elimination with partial pivoting.
/// </summary>
public struct Matrix3d : IEquatable<Matrix3d>
{
    private double[] m; // row-major 4x4; null means identity
    private double[] M => m ?? [1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1];
    public Matrix3d(double[] data) { m = (double[])data.Clone(); }
    public double this[int row, int column] => M[row * 4 + column];
    public static Matrix3d Identity => new([1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1]);
    /// <summary>
    /// Always true in this stub, while AutoCAD checks for a rotation with one uniform scale, so a
    /// shear or uneven scale still passes here.
    /// </summary>
    public bool IsUniscaledOrtho() => true;
    public double[] ToArray() => (double[])M.Clone();

    internal Point3d Apply(Point3d p)
    {
        var a = M;
        double w = a[12] * p.X + a[13] * p.Y + a[14] * p.Z + a[15];
        if (w == 0) w = 1;
        return new((a[0] * p.X + a[1] * p.Y + a[2] * p.Z + a[3]) / w, (a[4] * p.X + a[5] * p.Y + a[6] * p.Z + a[7]) / w, (a[8] * p.X + a[9] * p.Y + a[10] * p.Z + a[11]) / w);
    }
    internal Vector3d Apply(Vector3d v)
    {
        var a = M;
        return new(a[0] * v.X + a[1] * v.Y + a[2] * v.Z, a[4] * v.X + a[5] * v.Y + a[6] * v.Z, a[8] * v.X + a[9] * v.Y + a[10] * v.Z);
    }
    /// <summary>The uniform scale of the matrix (length of its transformed X axis).</summary>
    public double GetScale() => Apply(Vector3d.XAxis).Length;

    public static Matrix3d operator *(Matrix3d a, Matrix3d b)
    {
        var x = a.M; var y = b.M; var r = new double[16];
        for (int i = 0; i < 4; i++)
            for (int j = 0; j < 4; j++)
                for (int k = 0; k < 4; k++) r[i * 4 + j] += x[i * 4 + k] * y[k * 4 + j];
        return new(r);
    }
    public Matrix3d PreMultiplyBy(Matrix3d left) => left * this;
    public Matrix3d PostMultiplyBy(Matrix3d right) => this * right;

    public static Matrix3d Displacement(Vector3d v) => new([1, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1]);
    public Vector3d Translation => new(M[3], M[7], M[11]);
    public static Matrix3d Scaling(double f, Point3d center) =>
        new([f, 0, 0, center.X * (1 - f), 0, f, 0, center.Y * (1 - f), 0, 0, f, center.Z * (1 - f), 0, 0, 0, 1]);
    public static Matrix3d Rotation(double angle, Vector3d axis, Point3d center)
    {
        var u = axis.GetNormal(); double c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c;
        var r = new Matrix3d([
            t * u.X * u.X + c, t * u.X * u.Y - s * u.Z, t * u.X * u.Z + s * u.Y, 0,
            t * u.X * u.Y + s * u.Z, t * u.Y * u.Y + c, t * u.Y * u.Z - s * u.X, 0,
            t * u.X * u.Z - s * u.Y, t * u.Y * u.Z + s * u.X, t * u.Z * u.Z + c, 0,
            0, 0, 0, 1]);
        return Displacement(center.GetAsVector()) * r * Displacement(-center.GetAsVector());
    }
    public static Matrix3d Mirroring(Plane plane)
    {
        var n = plane.Normal.GetNormal(); var o = plane.PointOnPlane.GetAsVector();
        var r = new Matrix3d([
            1 - 2 * n.X * n.X, -2 * n.X * n.Y, -2 * n.X * n.Z, 0,
            -2 * n.X * n.Y, 1 - 2 * n.Y * n.Y, -2 * n.Y * n.Z, 0,
            -2 * n.X * n.Z, -2 * n.Y * n.Z, 1 - 2 * n.Z * n.Z, 0,
            0, 0, 0, 1]);
        return Displacement(o) * r * Displacement(-o);
    }
    public static Matrix3d Mirroring(Point3d p) => Scaling(-1, p);
    public static Matrix3d Mirroring(Line3d line)
    {
        var d = line.Direction.GetNormal();
        var n = d.GetPerpendicularVector().GetNormal();
        return Mirroring(new Plane(line.PointOnLine, n)) * Mirroring(new Plane(line.PointOnLine, d.CrossProduct(n)));
    }
    public static Matrix3d AlignCoordinateSystem(Point3d fromOrigin, Vector3d fromX, Vector3d fromY, Vector3d fromZ,
        Point3d toOrigin, Vector3d toX, Vector3d toY, Vector3d toZ) =>
        FromAxes(toOrigin, toX, toY, toZ) * FromAxes(fromOrigin, fromX, fromY, fromZ).Inverse();
    private static Matrix3d FromAxes(Point3d o, Vector3d x, Vector3d y, Vector3d z) =>
        new([x.X, y.X, z.X, o.X, x.Y, y.Y, z.Y, o.Y, x.Z, y.Z, z.Z, o.Z, 0, 0, 0, 1]);
    public static Matrix3d PlaneToWorld(Plane plane) => FromAxes(plane.PointOnPlane, plane.XAxis, plane.YAxis, plane.Normal.GetNormal());
    public static Matrix3d PlaneToWorld(Vector3d normal) => PlaneToWorld(new Plane(Point3d.Origin, normal));
    public static Matrix3d WorldToPlane(Plane plane) => PlaneToWorld(plane).Inverse();
    public static Matrix3d WorldToPlane(Vector3d normal) => PlaneToWorld(normal).Inverse();
    public CoordinateSystem3d CoordinateSystem3d => new(Apply(Point3d.Origin), Apply(Vector3d.XAxis), Apply(Vector3d.YAxis));

    public Matrix3d Inverse()
    {
        var a = (double[])M.Clone(); var inv = Identity.ToArray();
        for (int c = 0; c < 4; c++)
        {
            int p = c;
            for (int r = c + 1; r < 4; r++) if (Math.Abs(a[r * 4 + c]) > Math.Abs(a[p * 4 + c])) p = r;
            if (Math.Abs(a[p * 4 + c]) < 1e-300) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "singular matrix");
            for (int k = 0; k < 4; k++)
            {
                (a[c * 4 + k], a[p * 4 + k]) = (a[p * 4 + k], a[c * 4 + k]);
                (inv[c * 4 + k], inv[p * 4 + k]) = (inv[p * 4 + k], inv[c * 4 + k]);
            }
            double d = a[c * 4 + c];
            for (int k = 0; k < 4; k++) { a[c * 4 + k] /= d; inv[c * 4 + k] /= d; }
            for (int r = 0; r < 4; r++)
            {
                if (r == c) continue;
                double f = a[r * 4 + c];
                for (int k = 0; k < 4; k++) { a[r * 4 + k] -= f * a[c * 4 + k]; inv[r * 4 + k] -= f * inv[c * 4 + k]; }
            }
        }
        return new(inv);
    }
    public Matrix3d Transpose() { var a = M; var r = new double[16]; for (int i = 0; i < 4; i++) for (int j = 0; j < 4; j++) r[i * 4 + j] = a[j * 4 + i]; return new(r); }
    public bool IsEqualTo(Matrix3d other) => M.Zip(other.M, (x, y) => Math.Abs(x - y)).All(d => d <= 1e-10);
    public bool Equals(Matrix3d other) => M.SequenceEqual(other.M);
    public override bool Equals(object o) => o is Matrix3d x && Equals(x);
    public override int GetHashCode() => M.Aggregate(17, (h, d) => h * 31 + d.GetHashCode());
    public static bool operator ==(Matrix3d a, Matrix3d b) => a.Equals(b);
    public static bool operator !=(Matrix3d a, Matrix3d b) => !a.Equals(b);
}

public struct Matrix2d
{
    private readonly double a, b, c, d, e, f; // x' = a x + b y + c ; y' = d x + e y + f
    private readonly bool set;
    private Matrix2d(double a, double b, double c, double d, double e, double f) { this.a = a; this.b = b; this.c = c; this.d = d; this.e = e; this.f = f; set = true; }
    public static Matrix2d Identity => new(1, 0, 0, 0, 1, 0);
    public static Matrix2d Displacement(Vector2d v) => new(1, 0, v.X, 0, 1, v.Y);
    public static Matrix2d Rotation(double angle, Point2d center)
    {
        double cs = Math.Cos(angle), sn = Math.Sin(angle);
        return new(cs, -sn, center.X - cs * center.X + sn * center.Y, sn, cs, center.Y - sn * center.X - cs * center.Y);
    }
    public static Matrix2d Scaling(double s, Point2d center) => new(s, 0, center.X * (1 - s), 0, s, center.Y * (1 - s));
    internal Point2d Apply(Point2d p) => set ? new(a * p.X + b * p.Y + c, d * p.X + e * p.Y + f) : p;
    internal Vector2d Apply(Vector2d v) => set ? new(a * v.X + b * v.Y, d * v.X + e * v.Y) : v;
}

public struct CoordinateSystem3d
{
    public CoordinateSystem3d(Point3d origin, Vector3d xAxis, Vector3d yAxis) { Origin = origin; Xaxis = xAxis; Yaxis = yAxis; }
    public Point3d Origin { get; }
    public Vector3d Xaxis { get; }
    public Vector3d Yaxis { get; }
    public Vector3d Zaxis => Xaxis.CrossProduct(Yaxis);
}

public abstract class Entity3d : Runtime.DisposableWrapper
{
    /// <summary>
    /// Returns the entity unchanged. Elliptical arcs, splines, external curves and planes do not
    /// override it, so they ignore the transform here, whereas AutoCAD moves them.
    /// </summary>
    public virtual Entity3d TransformBy(Matrix3d m) => this;
}

public class PlanarEntity : Entity3d
{
    public Vector3d Normal { get; protected set; } = Vector3d.ZAxis;
    public Point3d PointOnPlane { get; protected set; }
    /// <summary>The plane's own X axis, by the arbitrary axis rule.</summary>
    public Vector3d XAxis
    {
        get
        {
            var n = Normal.GetNormal();
            var x = Math.Abs(n.X) < 1.0 / 64 && Math.Abs(n.Y) < 1.0 / 64 ? Vector3d.YAxis.CrossProduct(n) : Vector3d.ZAxis.CrossProduct(n);
            return x.GetNormal();
        }
    }
    public Vector3d YAxis => Normal.GetNormal().CrossProduct(XAxis).GetNormal();
    public CoordinateSystem3d GetCoordinateSystem() => new(PointOnPlane, XAxis, YAxis);
    public double SignedDistanceTo(Point3d p) => (p - PointOnPlane).DotProduct(Normal.GetNormal());
    public double DistanceTo(Point3d p) => Math.Abs(SignedDistanceTo(p));
    public bool IsOn(Point3d p) => DistanceTo(p) <= Tolerance.Global.EqualPoint;
    public bool IsCoplanarTo(PlanarEntity other) => Normal.IsParallelTo(other.Normal) && IsOn(other.PointOnPlane);
    public bool IsParallelTo(PlanarEntity other) => Normal.IsParallelTo(other.Normal);
    public Point3d[] IntersectWith(LinearEntity3d line)
    {
        double den = line.Direction.DotProduct(Normal);
        if (Math.Abs(den) < 1e-12) return [];
        double t = -SignedDistanceTo(line.PointOnLine) / den;
        // The line's own extent is not checked, so a segment or ray gives the point on its
        // infinite carrier even when it stops short of the plane. AutoCAD reports no intersection
        // in that case.
        return [line.PointOnLine + line.Direction * t];
    }
}

public class Plane : PlanarEntity
{
    public Plane() { }
    public Plane(Point3d origin, Vector3d normal) { PointOnPlane = origin; Normal = normal.GetNormal(); }
    public Plane(Point3d origin, Vector3d uAxis, Vector3d vAxis) : this(origin, uAxis.CrossProduct(vAxis)) { }
    public Plane(Point3d p1, Point3d p2, Point3d p3) : this(p1, p2 - p1, p3 - p1) { }
    public void Set(Point3d origin, Vector3d normal) { PointOnPlane = origin; Normal = normal.GetNormal(); }
}
