/*
 * Builds enlarged outline regions around a rectangular column polyline or a circle, pushed outward
 * by a fixed offset.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using NSVLibUtils.Welmebex;

namespace GardaVik.Objects
{
    internal class OffsetCreator
    {
        public static Region Rectangular(Polyline columnPolyline, int offset)
        {
            // d is the chord between the two offset points at a corner; for offset 10 they sit 10
            // below and 10 right of vertex 1, so d = 10·√2 ≈ 14.14, and since all corners match,
            // one bulge serves all four arcs.
            double d = columnPolyline.GetPoint2dAt(1).Add(new Vector2d(0, -offset)).GetDistanceTo(columnPolyline.GetPoint2dAt(1).Add(new Vector2d(offset, 0))), buldge = BuldgeUtils.GetBuldge(offset, d);

            var pl = new Polyline();
            pl.SetDatabaseDefaults();
            pl.ColorIndex = 1;
            // The offset directions assume an axis-aligned rectangle with vertex 0 at bottom left
            // and the rest counter-clockwise; each vertex yields two points joined by an arc, and
            // the straight segments between them are the shifted sides.
            pl.AddVertexAt(0, columnPolyline.GetPoint2dAt(0).Add(new Vector2d(0, -offset)), 0, 0, 0);
            pl.AddVertexAt(1, columnPolyline.GetPoint2dAt(1).Add(new Vector2d(0, -offset)), buldge, 0, 0);
            pl.AddVertexAt(2, columnPolyline.GetPoint2dAt(1).Add(new Vector2d(offset, 0)), 0, 0, 0);
            pl.AddVertexAt(3, columnPolyline.GetPoint2dAt(2).Add(new Vector2d(offset, 0)), buldge, 0, 0);
            pl.AddVertexAt(4, columnPolyline.GetPoint2dAt(2).Add(new Vector2d(0, offset)), 0, 0, 0);
            pl.AddVertexAt(5, columnPolyline.GetPoint2dAt(3).Add(new Vector2d(0, offset)), buldge, 0, 0);
            pl.AddVertexAt(6, columnPolyline.GetPoint2dAt(3).Add(new Vector2d(-offset, 0)), 0, 0, 0);
            pl.AddVertexAt(7, columnPolyline.GetPoint2dAt(0).Add(new Vector2d(-offset, 0)), buldge, 0, 0);
            pl.Closed = true;

            return pl.ToRegion();
        }

        public static Region Circular(Circle circle, int offset)
        {
            using (var cir =new Circle())
            {
                cir.Center = circle.Center;
                cir.Radius = circle.Radius + offset;
                return cir.ToRegion();
            }
        }
    }
}
