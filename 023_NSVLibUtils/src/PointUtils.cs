using Autodesk.AutoCAD.Geometry;

namespace NSVLibUtils;

public static class PointUtils
{
    /// <summary>Whether the points are no farther apart than the tolerance.</summary>
    public static bool IsTheSamePoint(this Point3d point1, Point3d point2, double tolerance) => point1.DistanceTo(point2) <= tolerance;
}
