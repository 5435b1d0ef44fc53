/*
 * Pulls a picked point onto the nearest point of a polyline, without extending it, when that point
 * is within the unit tolerance. For example, with the metric tolerance of 50, a point 40 away
 * snaps and one 60 away is returned unchanged, as it is when there is no polyline.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;

namespace TalsaNix {
    public class PointSnapper {
        public static Point3d Snap(Point3d pickedPoint, Polyline plToSnap, Unit unit) {
            if (plToSnap == null) return pickedPoint;
            double tolerance = unit == Unit.Metric ? CONSTANTS.METRIC_TOLERANCE : CONSTANTS.IMPERIAL_TOLERANCE;
            var closestPointOnPoliline = plToSnap.GetClosestPointTo(pickedPoint, false);
            if (closestPointOnPoliline.DistanceTo(pickedPoint) > tolerance) return pickedPoint;
            return closestPointOnPoliline;
        }
    }
}
