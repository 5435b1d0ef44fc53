/*
 * Contract pairing a per-vertex step, turning two 3D points and a Unit into a 2D point, with a
 * whole-polyline operation.
 */
using PelnoFen.Enums;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;

namespace TalsaNix
{
    public interface IPolylineDrawer
    {
        /// <summary>
        /// plToSnapTo defaults to null, so callers may omit it.
        /// </summary>
        Point2d AddVertex(Point3d previousVertex, Point3d newPoint, Unit unit, Polyline plToSnapTo = null);
        void Close(Polyline currentPolyline);
    }
}
