/*
 * Strategy that turns a picked point into the next 2D vertex, given the previous vertex.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;

namespace TalsaNix {
    public interface IAddVertex {
        Point2d Add(Point3d previousVertex, Point3d newPoint, Unit unit, Polyline plToSnapTo = null);
    }
}
