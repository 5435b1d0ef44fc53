/*
 * Closes the polyline as drawn, adding a straight edge back to vertex 0.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace TalsaNix {
    public class SimpleClose : IClose {
        public void Close(Polyline currentPolyline) {
            currentPolyline.Closed = true;
        }
    }
}
