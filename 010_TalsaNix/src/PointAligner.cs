/*
 * Squares a picked point to a reference point. A dominant horizontal offset keeps the picked X
 * with the reference Y; otherwise, ties included, it keeps the reference X with the picked Y. For
 * example, picked (10,3) with reference (0,0) gives (10,0).
 */
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace TalsaNix {
    public class PointAligner {
        public static Point3d Align(Point3d pickedPoint, Point3d referencePoint) {
            var line = new Line(pickedPoint, referencePoint);
            if (Math.Abs(line.Delta.X) > Math.Abs(line.Delta.Y))
                return new Point3d(pickedPoint.X, referencePoint.Y, 0);
            return new Point3d(referencePoint.X, pickedPoint.Y, 0);
        }
    }
}
