/*
 * Grows obstruction outlines by a fixed distance. A circle becomes a concentric circle, and a
 * four-corner polyline becomes a closed eight-vertex outline whose sides are pushed outward and
 * whose corners are arcs.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;

namespace AutomaticBeamRule.ObstructionObjects.ZoneCreators
{
    internal class ZoneOffset
    {
        internal static Circle Circular(Circle circle, double circleOffset)
        {
            // A radius of 5 with an offset of 9 gives radius 14; the normal is always the Z axis.
            return new Circle(circle.Center, Vector3d.ZAxis, circle.Radius + circleOffset);
        }
        
        internal static Polyline Rectangular(Polyline pl, double offset)
        {
            // Vertices 0 to 3 are treated as bottom-left, bottom-right, top-right and top-left of
            // an axis-aligned rectangle. Each corner becomes two points, one pushed out along each
            // axis.
            Point2d cornerStart = pl.GetPoint2dAt(1).Add(-Vector2d.YAxis * offset);
            // The chord between those two points is offset times √2, about 14.14 for an offset of
            // 10, and it is reused at every corner.
            double chord = cornerStart.GetDistanceTo(pl.GetPoint2dAt(1).Add(Vector2d.XAxis * offset));
            double bulge = BuldgeUtils.GetBuldge(offset, chord);
            Polyline pline = new Polyline();
            pline.SetDatabaseDefaults();
            pline.ColorIndex = 1;
            pline.AddVertexAt(0, pl.GetPoint2dAt(0).Add(-Vector2d.YAxis * offset), 0, 0, 0);
            // The bulge on vertices 1, 3, 5 and 7 makes the segment leaving each of them an arc
            // around a corner; the other segments stay straight.
            pline.AddVertexAt(1, pl.GetPoint2dAt(1).Add(-Vector2d.YAxis * offset), bulge, 0, 0);
            pline.AddVertexAt(2, pl.GetPoint2dAt(1).Add(Vector2d.XAxis * offset), 0, 0, 0);
            pline.AddVertexAt(3, pl.GetPoint2dAt(2).Add(Vector2d.XAxis * offset), bulge, 0, 0);
            pline.AddVertexAt(4, pl.GetPoint2dAt(2).Add(Vector2d.YAxis * offset), 0, 0, 0);
            pline.AddVertexAt(5, pl.GetPoint2dAt(3).Add(Vector2d.YAxis * offset), bulge, 0, 0);
            pline.AddVertexAt(6, pl.GetPoint2dAt(3).Add(-Vector2d.XAxis * offset), 0, 0, 0);
            pline.AddVertexAt(7, pl.GetPoint2dAt(0).Add(-Vector2d.XAxis * offset), bulge, 0, 0);
            pline.Closed = true;
            return pline;
        }
    }
}
