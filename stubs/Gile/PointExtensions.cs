// Stand-in for the outside geometry-extension library Gile.AutoCAD.R20.Geometry: conversions between
// 2d and 3d points and vectors in the WCS XY plane.
using Autodesk.AutoCAD.Geometry;

namespace Gile.AutoCAD.R20.Geometry;

public static class Point3dExtension
{
    /// <summary>The point's X and Y; Z is dropped.</summary>
    public static Point2d Convert2d(this Point3d pt) => new(pt.X, pt.Y);
}

public static class Point2dExtension
{
    /// <summary>The point at Z = 0.</summary>
    public static Point3d Convert3d(this Point2d pt) => new(pt.X, pt.Y, 0.0);
}

public static class Vector2dExtension
{
    /// <summary>The vector with no Z part.</summary>
    public static Vector3d Convert3d(this Vector2d vector) => new(vector.X, vector.Y, 0.0);
}
