using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace NSVLibUtils;

/// <summary>Lines and outlines beside a centre line.</summary>
public static class CreateOffset
{
    /// <summary>The two edges of a strip the given width wide along the line: the left edge first, then the right.</summary>
    public static Line[] AsLine(Line line, double width) => [Beside(line, width / 2), Beside(line, -width / 2)];

    /// <summary>The closed outline that lies the given distance on either side of the line.</summary>
    public static Polyline AsPolylineAroundLine(Line line, double distance)
    {
        var left = Beside(line, distance);
        var right = Beside(line, -distance);
        var outline = new Polyline();
        foreach (var p in new[] { left.StartPoint, left.EndPoint, right.EndPoint, right.StartPoint })
            outline.AddVertexAt(outline.NumberOfVertices, new Point2d(p.X, p.Y), 0, 0, 0);
        outline.Closed = true;
        return outline;
    }

    /// <summary>The edges of the polyline drawn the given width wide: both edges of each of its segments.</summary>
    public static IEnumerable<Line> AsLineAroundPolyline(Polyline polyline, double width)
    {
        int segments = polyline.Closed ? polyline.NumberOfVertices : polyline.NumberOfVertices - 1;
        for (int i = 0; i < segments; i++)
        {
            var segment = polyline.GetLineSegmentAt(i);
            foreach (var edge in AsLine(new Line(segment.StartPoint, segment.EndPoint), width)) yield return edge;
        }
    }

    /// <summary>The line moved the distance to its left (a negative distance moves it right).</summary>
    private static Line Beside(Line line, double distance)
    {
        var left = Vector3d.ZAxis.CrossProduct(line.Delta).GetNormal() * distance;
        return new Line(line.StartPoint + left, line.EndPoint + left);
    }
}
