// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry collections.
using System.Collections.ObjectModel;

namespace Autodesk.AutoCAD.Geometry;

/// <summary>
/// Point, number, knot and 2d curve lists, each a plain Collection&lt;T&gt; whose own Add returns
/// the new item's index.
/// </summary>
public class Point3dCollection : Collection<Point3d>
{
    public Point3dCollection() { }
    public Point3dCollection(Point3d[] points) { foreach (var p in points) Add(p); }
    public new int Add(Point3d p) { base.Add(p); return Count - 1; }
    public void AddRange(IEnumerable<Point3d> points) { foreach (var p in points) Add(p); }
    public void CopyTo(Point3d[] array, int index) => base.CopyTo(array, index);
    public Point3d[] ToArray() => this.ToList().ToArray();
}

public class Point2dCollection : Collection<Point2d>
{
    public Point2dCollection() { }
    public Point2dCollection(int capacity) { }
    public Point2dCollection(Point2d[] points) { foreach (var p in points) Add(p); }
    public new int Add(Point2d p) { base.Add(p); return Count - 1; }
    public Point2d[] ToArray() => this.ToList().ToArray();
}

public class DoubleCollection : Collection<double>
{
    public DoubleCollection() { }
    public DoubleCollection(double[] values) { foreach (var v in values) Add(v); }
    public new int Add(double v) { base.Add(v); return Count - 1; }
    public void AddRange(double[] values) { foreach (var v in values) Add(v); }
    public double[] ToArray() => this.ToList().ToArray();
}

public class KnotCollection : Collection<double>
{
    public double[] ToArray() => this.ToList().ToArray();
}

public class IntegerCollection : Collection<int>
{
    public IntegerCollection() { }
    public IntegerCollection(int[] values) { foreach (var v in values) Add(v); }
}

public class Curve2dCollection : Collection<Curve2d>
{
    public new int Add(Curve2d c) { base.Add(c); return Count - 1; }
}
