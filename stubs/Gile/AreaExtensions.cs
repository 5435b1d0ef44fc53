// Stand-in for the outside geometry-extension library Gile.AutoCAD.R20.Geometry: centroids of polylines
// and regions, and the boundary curves of hatches.
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Gile.AutoCAD.R20.Geometry;

public static class PolylineExtension
{
    /// <summary>The centre of the area the polyline encloses (closed through its first vertex), arcs included.</summary>
    public static Point3d Centroid(this Polyline pl)
    {
        var closed = (Polyline)pl.Clone();
        closed.Closed = true;
        var regions = Region.CreateFromCurves(new DBObjectCollection { closed });
        if (regions.Count == 0) throw new Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.DegenerateGeometry);
        var area = (Region)regions[0];
        for (int i = 1; i < regions.Count; i++) area.BooleanOperation(BooleanOperationType.BoolUnite, (Region)regions[i]);
        return area.Centroid();
    }
}

public static class RegionExtension
{
    /// <summary>The centre of the region's area, in its plane.</summary>
    public static Point3d Centroid(this Region region)
    {
        var cs = region.GetPlane().GetCoordinateSystem();
        Point3d origin = cs.Origin;
        Vector3d xAxis = cs.Xaxis, yAxis = cs.Yaxis;
        var c = region.AreaProperties(ref origin, ref xAxis, ref yAxis).Centroid;
        return origin + xAxis * c.X + yAxis * c.Y;
    }
}

public static class HatchExtension
{
    /// <summary>
    /// The hatch's boundary as new curves in WCS: one closed polyline for each polyline loop, and one
    /// curve for each edge of the other loops.
    /// </summary>
    public static List<Curve> GetBoundary(this Hatch hatch)
    {
        var plane = new Plane(Point3d.Origin, hatch.Normal);
        var lift = hatch.Normal.GetNormal() * hatch.Elevation;
        Point3d P(Point2d p) => p.Convert3d(plane) + lift;
        var curves = new List<Curve>();
        for (int i = 0; i < hatch.NumberOfLoops; i++)
        {
            var loop = hatch.GetLoopAt(i);
            if (loop.IsPolyline)
            {
                var pl = new Polyline { Normal = hatch.Normal, Elevation = hatch.Elevation };
                foreach (BulgeVertex v in loop.Polyline) pl.AddVertexAt(pl.NumberOfVertices, v.Vertex, v.Bulge, 0, 0);
                pl.Closed = true;
                curves.Add(pl);
                continue;
            }
            foreach (Curve2d edge in loop.Curves)
            {
                switch (edge)
                {
                    case LineSegment2d line:
                        curves.Add(new Line(P(line.StartPoint), P(line.EndPoint)));
                        break;
                    case CircularArc2d arc when arc.StartPoint.IsEqualTo(arc.EndPoint):
                        curves.Add(new Circle(P(arc.Center), hatch.Normal, arc.Radius));
                        break;
                    case CircularArc2d arc:
                        // An Arc runs counter-clockwise, so a clockwise edge is the same arc from its end.
                        var (from, to) = arc.IsClockWise ? (arc.EndPoint, arc.StartPoint) : (arc.StartPoint, arc.EndPoint);
                        curves.Add(new Arc(P(arc.Center), hatch.Normal, arc.Radius, (from - arc.Center).Angle, (to - arc.Center).Angle));
                        break;
                    case EllipticalArc2d ellipse:
                        var major = (ellipse.MajorAxis.GetNormal() * ellipse.MajorRadius).Convert3d(plane);
                        curves.Add(new Ellipse(P(ellipse.Center), hatch.Normal, major, ellipse.MinorRadius / ellipse.MajorRadius, ellipse.StartAngle, ellipse.EndAngle));
                        break;
                    default:
                        // A spline edge, approximated by a spline through its control points.
                        var nurb = (NurbCurve2d)edge;
                        curves.Add(new Spline(nurb.ControlPoints.Cast<Point2d>().Select(P).ToArray()));
                        break;
                }
            }
        }
        return curves;
    }
}
