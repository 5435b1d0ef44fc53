/*
 * Snaps the picked point onto the reference polyline within the unit tolerance, without squaring
 * it to the previous vertex.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using PelnoFen.Enums;

namespace TalsaNix {
    public class SnappedAdder : IAddVertex {
        public Point2d Add(Point3d previousVertex, Point3d newPoint, Unit unit, Polyline plToSnapTo = null) {
            return PointSnapper.Snap(newPoint, plToSnapTo, unit).Convert2d();
        }
    }
}
