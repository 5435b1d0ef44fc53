using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.BoundaryRepresentation;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace NSVLibUtils;

/// <summary>
/// Geometric tests in the drawing's XY plane. A point within PointTolerance of a curve lies on it, and a
/// point on a boundary counts as inside.
/// </summary>
public static class Check
{
    /// <summary>Distance, in drawing units, within which a point lies on a curve.</summary>
    internal const double PointTolerance = 1e-4;

    /// <summary>Whether the point lies inside the area the closed curve encloses, or on the curve.</summary>
    public static bool IsPointInside(this Curve curve, Point3d point) => Area(curve).IsPointInside(point);

    /// <summary>Whether the point lies inside the region or on its boundary.</summary>
    public static bool IsPointInside(this Region region, Point3d point)
    {
        using var brep = new Brep(region);
        using var at = brep.GetPointContainment(point, out PointContainment where);
        return where != PointContainment.Outside;
    }

    /// <summary>Whether the point lies on the line, between its ends.</summary>
    public static bool IsPointOnLine(this Point3d point, Line line) => line.IsPointOnCurve(point);

    public static bool IsPointOnPolyline(Polyline polyline, Point3d point) => polyline.IsPointOnCurve(point);

    public static bool IsPointOnCurve(this Curve curve, Point3d point) => curve.GetClosestPointTo(point, false).DistanceTo(point) <= PointTolerance;

    public static bool IsParallel(Line line1, Line line2) => line1.Delta.IsParallelTo(line2.Delta);

    public static bool IsPerpendicular(Line line1, Line line2) => line1.Delta.IsPerpendicularTo(line2.Delta);

    /// <summary>Whether both lines join the same two points, in either direction.</summary>
    public static bool AreTheSameLine(Line line1, Line line2) =>
        (PointUtils.IsTheSamePoint(line1.StartPoint, line2.StartPoint, PointTolerance) && PointUtils.IsTheSamePoint(line1.EndPoint, line2.EndPoint, PointTolerance)) ||
        (PointUtils.IsTheSamePoint(line1.StartPoint, line2.EndPoint, PointTolerance) && PointUtils.IsTheSamePoint(line1.EndPoint, line2.StartPoint, PointTolerance));

    /// <summary>Whether the point lies within the block reference's extents.</summary>
    public static bool IsPointInBlockRef(BlockReference blockReference, Point3d point)
    {
        var box = blockReference.GeometricExtents;
        return point.X >= box.MinPoint.X - PointTolerance && point.X <= box.MaxPoint.X + PointTolerance &&
               point.Y >= box.MinPoint.Y - PointTolerance && point.Y <= box.MaxPoint.Y + PointTolerance;
    }

    /// <summary>Whether the active drawing has a layer of that name.</summary>
    public static bool LayerExist(string layerName)
    {
        var db = Application.DocumentManager.MdiActiveDocument.Database;
        using var tr = db.TransactionManager.StartOpenCloseTransaction();
        return ((LayerTable)tr.GetObject(db.LayerTableId, OpenMode.ForRead)).Has(layerName);
    }

    /// <summary>Whether no part of the line lies outside the region.</summary>
    public static bool IsLineCompletelyInside(this Line line, Region region) => PiecesInside(line, region).All(inside => inside);

    /// <summary>Whether no part of the line lies outside the area the closed curve encloses.</summary>
    public static bool IsLineCompletelyInside(this Line line, Curve boundary) => line.IsLineCompletelyInside(Area(boundary));

    /// <summary>Whether some part of the line lies inside the region.</summary>
    public static bool IsLineInside(Line line, Region region) => PiecesInside(line, region).Any(inside => inside);

    /// <summary>Whether some part of the line lies inside the area the closed curve encloses.</summary>
    public static bool IsLineInside(Line line, Curve boundary) => IsLineInside(line, Area(boundary));

    /// <summary>
    /// The direction of the line as an angle from 0 up to (not including) pi, so lines running
    /// either way along one direction have the same orientation.
    /// </summary>
    public static double Orientation(Line line)
    {
        double angle = Math.Round(line.Angle % Math.PI, 6);
        return angle >= Math.Round(Math.PI, 6) ? 0 : angle;
    }

    /// <summary>The area the closed curve encloses, an open polyline being closed through its first vertex.</summary>
    private static Region Area(Curve curve)
    {
        if (curve is Polyline { Closed: false } open)
        {
            curve = (Polyline)open.Clone();
            curve.Closed = true;
        }
        var regions = RegionUtils.CreateRegions(curve);
        var area = new Region();
        foreach (Region region in regions) area.BooleanOperation(BooleanOperationType.BoolUnite, region);
        return area;
    }

    /// <summary>For each piece of the line between its crossings with the region's boundary: whether it lies inside.</summary>
    private static IEnumerable<bool> PiecesInside(Line line, Region region)
    {
        var cuts = new List<double> { 0, 1 };
        foreach (var edge in RegionUtils.BoundaryCurves(region))
        {
            var points = new Point3dCollection();
            line.IntersectWith(edge, Intersect.OnBothOperands, points, IntPtr.Zero, IntPtr.Zero);
            foreach (Point3d p in points) cuts.Add(line.StartPoint.DistanceTo(p) / line.Length);
            edge.Dispose();
        }
        cuts.Sort();
        for (int i = 0; i + 1 < cuts.Count; i++)
        {
            if (cuts[i + 1] - cuts[i] < 1e-9) continue;
            yield return region.IsPointInside(line.GetPointAtParameter(0) + line.Delta * ((cuts[i] + cuts[i + 1]) / 2));
        }
    }
}
