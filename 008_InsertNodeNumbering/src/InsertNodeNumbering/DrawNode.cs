/*
 * Builds the outline of a node symbol as a closed regular octagon centred on the origin, scaled by
 * drawing unit. Single returns the octagon alone. Double returns the same octagon plus a
 * horizontal line through its centre. Both return newly constructed entities that belong to no
 * database yet.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;
using static System.Math;

namespace InsertNodeNumbering;

public class DrawNode
{
    public static Polyline Single(Unit unit)
    {

        // Side length of the octagon. Mili gives 250, Centi gives 10, and any other unit keeps
        // 100.
        double symbolLength = 100;

        switch (unit)
        {
            case Unit.Mili:
                symbolLength = 250;
                break;
            case Unit.Centi:
                symbolLength = 10;
                break;
            default:
                break;
        }
        // The horizontal and vertical offset of each diagonal edge. It is s·cos 45°, so a diagonal
        // has length L·√2 = s and all eight sides are equal. For example, s = 250 gives L ≈
        // 176.78, which puts B at (−301.78, 125).
        var lineLenght = symbolLength * Cos(PI / 4);

        var poly = new Polyline();
        poly.AddVertexAt(0, new Point2d(-symbolLength / 2, symbolLength / 2 + lineLenght), 0, 0, 0); //A
        poly.AddVertexAt(1, new Point2d(-symbolLength / 2 - lineLenght, symbolLength / 2), 0, 0, 0); //B
        poly.AddVertexAt(2, new Point2d(-symbolLength / 2 - lineLenght, -symbolLength / 2), 0, 0, 0); //C
        poly.AddVertexAt(3, new Point2d(-symbolLength / 2, -symbolLength / 2 - lineLenght), 0, 0, 0); //D
        poly.AddVertexAt(4, new Point2d(symbolLength / 2, -symbolLength / 2 - lineLenght), 0, 0, 0); //E
        poly.AddVertexAt(5, new Point2d(symbolLength / 2 + lineLenght, -symbolLength / 2), 0, 0, 0); //F
        poly.AddVertexAt(6, new Point2d(symbolLength / 2 + lineLenght, symbolLength / 2), 0, 0, 0); //G
        poly.AddVertexAt(7, new Point2d(symbolLength / 2, symbolLength / 2 + lineLenght), 0, 0, 0); //H
        poly.Closed = true;

        return poly;
    }

    public static (Polyline, Line) Double(Unit unit)
    {
        double symbolLength = 100;

        switch (unit)
        {
            case Unit.Mili:
                symbolLength = 250;
                break;
            case Unit.Centi:
                symbolLength = 10;
                break;
            default:
                break;
        }

        var lineLenght = symbolLength * Cos(PI / 4);
        Polyline poly = new Polyline();
        poly.AddVertexAt(0, new Point2d(-symbolLength / 2, symbolLength / 2 + lineLenght), 0, 0, 0); //A
        poly.AddVertexAt(1, new Point2d(-symbolLength / 2 - lineLenght, symbolLength / 2), 0, 0, 0); //B
        poly.AddVertexAt(2, new Point2d(-symbolLength / 2 - lineLenght, -symbolLength / 2), 0, 0, 0); //C
        poly.AddVertexAt(3, new Point2d(-symbolLength / 2, -symbolLength / 2 - lineLenght), 0, 0, 0); //D
        poly.AddVertexAt(4, new Point2d(symbolLength / 2, -symbolLength / 2 - lineLenght), 0, 0, 0); //E
        poly.AddVertexAt(5, new Point2d(symbolLength / 2 + lineLenght, -symbolLength / 2), 0, 0, 0); //F
        poly.AddVertexAt(6, new Point2d(symbolLength / 2 + lineLenght, symbolLength / 2), 0, 0, 0); //G
        poly.AddVertexAt(7, new Point2d(symbolLength / 2, symbolLength / 2 + lineLenght), 0, 0, 0); //H
        poly.Closed = true;

        //create a line between the midpoints of the BC and FG segments
        Point3d startPoint = poly.GetPointAtParameter(1.5);
        // On a polyline, vertex i sits at parameter i, so 1.5 and 5.5 fall halfway along B→C and
        // F→G. Both points lie on y = 0 at x = ∓(s/2 + L), so the line spans s + 2L (about 241.42
        // for s = 100).
        Point3d endPoint = poly.GetPointAtParameter(5.5);
        Line line = new Line(startPoint, endPoint);

        return (poly, line);
    }
}
