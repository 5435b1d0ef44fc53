/*
 * Works out the rotation, in radians, for a sprinkler placed along a base line. Parallel
 * orientation gives 0. Otherwise the code takes a test point one unit off the line's midpoint and
 * checks whether it lies inside a region, then picks between two angles half a turn apart. When
 * the tuple's bool is set, the region is its Region item; otherwise it is the room walls region.
 * The two cases read inside and outside the opposite way.
 */
using NSVLibUtils;
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using PelnoFen.Enums;

namespace Design_Assistant
{
    public static class SprinklerRotation
    {
        public static double Find(RoomWalls roomWalls, (Line, bool, Region?) baseLine, SprinklerOrientation orientation)
        {
            if (orientation == SprinklerOrientation.Parallel)
                return 0;

            Vector3d normalVector = baseLine.Item1.StartPoint.GetVectorTo(baseLine.Item1.EndPoint).GetNormal();
            // Horizontal lines test one unit up. For a line from (0,0) to (10,0) in the room case,
            // (5,1) inside the room gives 0 and outside gives PI.
            if (normalVector == Vector3d.XAxis || normalVector == -Vector3d.XAxis)
            {
                if (baseLine.Item2)
                {
                    Point3d p11 = baseLine.Item1.GetPointAtParameter(0.5);
                    Point3d p12 = p11 + Vector3d.YAxis;
                    return !Check.IsPointInside(baseLine.Item3!, p12) ? 0 : Math.PI;
                }
                else
                {
                    Point3d p11 = baseLine.Item1.GetPointAtParameter(0.5);
                    Point3d p12 = p11 + Vector3d.YAxis;
                    return !Check.IsPointInside(roomWalls.Region, p12) ? Math.PI : 0;
                }
            }

            // Vertical lines test one unit along +X and choose between PI/2 and 3PI/2 in the same
            // manner.
            if (normalVector == Vector3d.YAxis || normalVector == -Vector3d.YAxis)
            {
                if (baseLine.Item2)
                {
                    Point3d p11 = baseLine.Item1.GetPointAtParameter(0.5);
                    Point3d p12 = p11 + Vector3d.XAxis;
                    return !Check.IsPointInside(baseLine.Item3!, p12) ? 3 * Math.PI / 2 : Math.PI / 2;
                }
                else
                {
                    Point3d p11 = baseLine.Item1.GetPointAtParameter(0.5);
                    Point3d p12 = p11 + Vector3d.XAxis;
                    return !Check.IsPointInside(roomWalls.Region, p12) ? Math.PI / 2 : 3 * Math.PI / 2;
                }
            }
            else
            {
                double diffAngle = baseLine.Item1.Angle;
                Point3d comparePoint = baseLine.Item1.GetPointAtDist(baseLine.Item1.Length / 2);
                // The direction is turned a quarter turn about the line's normal so the test point
                // lands off the line, and the result is based on the line's own Angle.
                normalVector = baseLine.Item1.StartPoint.GetVectorTo(baseLine.Item1.EndPoint)
                .TransformBy(Matrix3d.Rotation(Math.PI / 2, (Vector3d)baseLine.Item1.Normal, comparePoint)).GetNormal();
                Point3d point = comparePoint + normalVector;
                if (baseLine.Item2)
                {
                    return !Check.IsPointInside(baseLine.Item3!, point) ? diffAngle : diffAngle + Math.PI;
                }
                else
                {
                    return !Check.IsPointInside(roomWalls.Region, point) ? diffAngle + Math.PI : diffAngle;
                }
            }
        }
    }
}
