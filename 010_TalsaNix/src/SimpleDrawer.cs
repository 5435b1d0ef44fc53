/*
 * Base drawer that hands vertex placement to an IAddVertex and closing to an IClose. Subclass
 * constructors must set both, since each member calls its strategy directly.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;

namespace TalsaNix {
    public abstract class SimpleDrawer : IPolylineDrawer {
        protected IAddVertex _addvertex;

        protected IClose _close;

        public virtual Point2d AddVertex(Point3d previousVertex, Point3d newPoint, Unit unit, Polyline plToSnapTo = null) {
            return _addvertex.Add(previousVertex, newPoint, unit, plToSnapTo);
        }

        public virtual void Close(Polyline currentPolyline) {
            _close.Close(currentPolyline);
        }
    }
}
