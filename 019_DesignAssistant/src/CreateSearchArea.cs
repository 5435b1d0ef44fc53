using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;

namespace Design_Assistant
{
    /// <summary>
    /// The area a soffit strip would cover: from the shoot point along the split line to its end,
    /// across to the target line and back. Boundary lines inside it may cut the strip short.
    /// </summary>
    public static class CreateSearchArea
    {
        public static Polyline Result(Line targetLine, Line lineToSplit, Point3d pointToShoot, Document doc)
        {
            var end = lineToSplit.EndPoint;
            var area = new Polyline();
            area.AddVertexAt(0, pointToShoot.Convert2d(), 0, 0, 0);
            area.AddVertexAt(1, end.Convert2d(), 0, 0, 0);
            area.AddVertexAt(2, targetLine.GetClosestPointTo(end, true).Convert2d(), 0, 0, 0);
            area.AddVertexAt(3, targetLine.GetClosestPointTo(pointToShoot, true).Convert2d(), 0, 0, 0);
            area.Closed = true;
            return area;
        }
    }
}
