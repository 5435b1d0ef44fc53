/*
 * Squares the picked point against the previous vertex, so each new segment is horizontal or
 * vertical; units and the snap polyline are ignored.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using PelnoFen.Enums;

namespace TalsaNix {
    public class AlignedAdder : IAddVertex {
        public Point2d Add(Point3d previousVertex, Point3d newPoint, Unit unit, Polyline plToSnapTo = null) {
            return PointAligner.Align(newPoint, previousVertex).Convert2d();
        }
    }
}
