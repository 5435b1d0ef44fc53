/*
 * Builds a closed seven-vertex region in front of the side of an obstacle polyline closest to its
 * wall. FindPointsOnWall picks the two vertices nearest the wall (or the soffit's wall),
 * FindPerpendicularVector gets the obstacle's depth, and CreateTrapezoid widens that side by the
 * base length and extends the shape past the depth by the height length. The wall is read from
 * Structures, so it must be set first.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using PelnoFen.Enums;
using NSVLibUtils;
using NSVLibUtils.Welmebex;
using System;

namespace GardaVik.Objects
{
    internal class TrapizoidCreator
    {

        public static Region CreateTrapezoid(Polyline obstaclePl, int baseLength, int heightLength, Unit unit)
        {
            var doc = Application.DocumentManager.MdiActiveDocument;
            var db = doc.Database;
            // Sets the drawing's point display mode as a side effect.
            db.Pdmode = 34;
            var (pointOnWall, pointOnSoffit) = FindPointsOnWall(obstaclePl, unit);

            var vectorOnWall = pointOnWall.GetVectorTo(pointOnSoffit);
            var edgeVector = vectorOnWall.GetNormal() * baseLength;
            var heightVector = FindPerpendicularVector(obstaclePl, pointOnWall, vectorOnWall);
            var heightVectorNormal = heightVector.GetNormal() * heightLength;

            // Example: side from pointOnWall (0,0) to pointOnSoffit (100,0), depth (0,30), base
            // 50, height 20 gives (-50,0), (50,0), (150,0), (150,30), (100,50), (0,50), (-50,30);
            // vertex 1 lies on the line between vertices 0 and 2.
            var pl = new Polyline();

            var point = pointOnWall - edgeVector;
            pl.AddVertexAt(0, point.Convert2d(), 0d, 0d, 0d);

            var middlePoint = new Point3d((pointOnWall.X + pointOnSoffit.X) / 2, (pointOnWall.Y + pointOnSoffit.Y) / 2, (pointOnWall.Z + pointOnSoffit.Z) / 2);
            pl.AddVertexAt(1, middlePoint.Convert2d(), 0d, 0d, 0d);

            point = pointOnSoffit + edgeVector;
            pl.AddVertexAt(2, point.Convert2d(), 0d, 0d, 0d);
            point = point + heightVector;
            pl.AddVertexAt(3, point.Convert2d(), 0d, 0d, 0d);
            point = point + heightVectorNormal - edgeVector;
            pl.AddVertexAt(4, point.Convert2d(), 0d, 0d, 0d);
            point = point - vectorOnWall;
            pl.AddVertexAt(5, point.Convert2d(), 0d, 0d, 0d);
            point = point - (edgeVector + heightVectorNormal);
            pl.AddVertexAt(6, point.Convert2d(), 0, 0, 0);
            pl.Closed = true;

            return pl.ToRegion();
        }

        
        private static Vector3d FindPerpendicularVector(Polyline obstaclePl, Point3d pointOnWall, Vector3d vectorOnWall)
        {
            // Returns the first vector from pointOnWall to a vertex that is perpendicular to the
            // side within the global tolerance; for a rectangle that is the adjacent corner off
            // the side, whose length is the obstacle depth. A polyline with no such vertex throws.
            for (int i = 0; i < obstaclePl.NumberOfVertices; i++)
            {
                var point = obstaclePl.GetPoint3dAt(i);
                if (point.IsEqualTo(pointOnWall, Tolerance.Global))
                    continue;
                var res = pointOnWall.GetVectorTo(point);
                if (res.IsPerpendicularTo(vectorOnWall))
                    return res;
            }
            throw new Exception("Couldn't find V2 perpendicular vector");
        }

        private static (Point3d pointOnWall, Point3d pointOnSoffit) FindPointsOnWall(Polyline obstaclePl, Unit unit)
        {
            (Point3d point, double distance) closePoint = (Point3d.Origin, double.MaxValue), farPoint = (Point3d.Origin, double.MaxValue);

            for (int i = 0; i < obstaclePl.NumberOfVertices; i++)
            {
                var point = obstaclePl.GetPoint3dAt(i);
                var currDistance = 0d;
                if (NSVDBResidentObjCreator.IsDiffuserOnWall(obstaclePl))
                    currDistance = point.GetDistanceToPl(Structures.Wall);
                else if (NSVDBResidentObjCreator.IsDiffuserOnSoffit(obstaclePl, out var nSVWall))
                    currDistance = point.GetDistanceToPl(nSVWall);

                // Keeps the two smallest distances, with a new minimum pushing the old one into
                // farPoint. If the obstacle is neither on the wall nor on a soffit, every distance
                // is 0 and the last two vertices win.
                if (currDistance <= closePoint.distance)
                {
                    farPoint = (closePoint.point, closePoint.distance);
                    closePoint = (point, currDistance);
                }
                else if (currDistance <= farPoint.distance)
                    farPoint = (point, currDistance);
            }

            // pointOnWall is the closer point when it has the greater X or the smaller Y,
            // otherwise the farther one, so the side's direction follows position instead of which
            // vertex was nearer.
            if (closePoint.point.X > farPoint.point.X || (closePoint.point.Y < farPoint.point.Y))
                return (closePoint.point, farPoint.point);
            else
                return (farPoint.point, closePoint.point);
        }

    }
}
