/*
 * Keeps the picked point as it is, dropping Z and ignoring the previous vertex, the units and the
 * snap polyline.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using PelnoFen.Enums;

namespace TalsaNix {
    public class SimpleAdder : IAddVertex {
        public Point2d Add(Point3d previousVertex, Point3d newPoint, Unit unit, Polyline plToSnapTo = null) {
            return newPoint.Convert2d();
        }
    }
}
