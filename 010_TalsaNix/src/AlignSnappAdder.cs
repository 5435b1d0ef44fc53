/*
 * Snaps the picked point onto the reference polyline when within tolerance, then squares it
 * horizontally or vertically against the previous vertex.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using PelnoFen.Enums;

namespace TalsaNix {
    public class AlignSnappAdder : IAddVertex {
        public Point2d Add(Point3d previousVertex, Point3d newPoint, Unit unit, Polyline plToSnapTo = null) {
            return PointAligner.Align(PointSnapper.Snap(newPoint, plToSnapTo, unit), previousVertex).Convert2d();
        }
    }
}
