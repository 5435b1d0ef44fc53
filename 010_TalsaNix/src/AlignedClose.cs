/*
 * Closes a squared outline so that its closing edge meets the last segment at a right angle.
 * Vertex 0 is projected onto the unbounded line through the last segment, the last vertex is moved
 * to that foot, and the polyline is closed. For example, with (0,0),(10,0),(10,5),(1,5), the point
 * (0,0) projects to (0,5), the last vertex becomes (0,5), and the closing edge is vertical. At
 * least three vertices are needed.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using NSVLibUtils;

namespace TalsaNix {
    public class AlignedClose : IClose {
        public void Close(Polyline currentPolyline) {
            var lastLineSegment = currentPolyline.GetLineSegmentAt(currentPolyline.NumberOfVertices - 2);
            var previousLine = new Line(lastLineSegment.StartPoint, lastLineSegment.EndPoint);
            var firstLineSegment = currentPolyline.GetLineSegmentAt(0);
            var firstLine = new Line(firstLineSegment.StartPoint, firstLineSegment.EndPoint);
            var point0 = currentPolyline.GetPoint3dAt(0);
            var projectedPoint0 = previousLine.GetClosestPointTo(point0, true);
            // When Check.IsPointOnLine puts the projection on the first segment, as when the last
            // segment's line runs through vertex 0, the segment before it is used instead.
            if (Check.IsPointOnLine(projectedPoint0, firstLine)) {
                lastLineSegment = currentPolyline.GetLineSegmentAt(currentPolyline.NumberOfVertices - 3);
                projectedPoint0 = new Line(lastLineSegment.StartPoint, lastLineSegment.EndPoint)
                    .GetClosestPointTo(point0, true);
            }

            currentPolyline.SetPointAt(currentPolyline.NumberOfVertices - 1, projectedPoint0.Convert2d());
            currentPolyline.Closed = true;
        }
    }
}
