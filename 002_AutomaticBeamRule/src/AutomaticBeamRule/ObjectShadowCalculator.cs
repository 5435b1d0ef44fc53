/*
 * Computes the shadow region an obstruction casts from a sprinkler position, bounded by the
 * polyline passed as pca. Circles are handled through their two tangent points as seen from the
 * position; other entities go to ShadowUtils as polylines. The obstruction's own area is
 * subtracted from the result, and an empty region stands for no shadow.
 */
using NSVLibUtils;
using NSVLibUtils.Bahrani;
using ShadowCalculator;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;
using Gile.AutoCAD.R20.Geometry;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;

namespace AutomaticBeamRule
{
    class ObjectShadowCalculator
    {

        internal static Region GetObjectShadow(Entity obj, Point3d position, Polyline pca, bool isCircle)
        {
            Region res;
            if (isCircle)
                res = GetCircleShadow(position, obj as Circle, pca);
            else
                res = ShadowUtils.Calculate(obj as Polyline, position, pca, false);
            // A null shadow becomes an empty region, so callers never receive null.
            if (res == null)
            {
                return new Region();
            }
            var objReg = (obj as Entity).ToRegion();
            res.BooleanOperation(BooleanOperationType.BoolSubtract, objReg);

            objReg?.Dispose();
            return res;
        }
        static Region GetCircleShadow(Point3d position, Circle circle, Polyline pca)
        {
            var res = new Region();
            CalculateTangentPointOfCircularArc(circle, position, out var tangentP1, out var tangentP2);
            if (!tangentP1.HasValue || !tangentP2.HasValue)
                return res;
            return ShadowUtils.Calculate(tangentP1.Value, tangentP2.Value, position, pca);
        }
        static void CalculateTangentPointOfCircularArc(Circle circle, Point3d point, out Point3d? tangent1, out Point3d? tangent2)
        {
            tangent1 = null;
            tangent2 = null;
            var distance = point.DistanceTo(circle.Center);
            // A position inside the circle has no tangents. Both outputs stay null, and the caller
            // returns an empty region.
            if (distance < circle.Radius)
                return;

            // alfa is the angle at the centre between the direction to the point and each tangent
            // radius. For example, radius 1 at distance 2 gives 60°, so a point at angle 0 yields
            // tangent angles 60° and 300°.
            var alfa = Math.Acos(circle.Radius / distance);
            using (var tempLn = new Line(circle.Center, point))
            {
                var angle1 = (tempLn.Angle + alfa) % (2 * Math.PI);
                var angle2 = (tempLn.Angle - alfa + 2 * Math.PI) % (2 * Math.PI);
                using (var tempArc = new Circle(circle.Center, circle.Normal, circle.Radius))
                {
                    // The angle is turned into arc length from the circle's start point, e.g. 60°
                    // on radius 1 is about 1.047.
                    var param = angle1 * tempArc.Radius;
                    var pt = ((Curve)circle).GetPointAtDist(param);
                    if (tempArc.IsPointOnCurve(pt))
                    {
                        tangent1 = pt;
                    }

                    param = angle2 * circle.Radius;
                    pt = ((Curve)circle).GetPointAtDist(param);
                    if (tempArc.IsPointOnCurve(pt))
                    {
                        tangent2 = pt;
                    }
                }
            }
        }
    }
}
