/*
 * Projects points outward from a sprinkler or detector position onto the PCA boundary polyline,
 * along the ray from that position, and returns the boundary point the ray hits. The Line overload
 * does this for both end points of a line, giving the pair of boundary points that bound that
 * line's shadow.
 */
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace ShadowCalculator
{
    public static class PointShooter
    {
        /// <summary>
        /// One crossing is returned as is. With two, a first crossing equal to the sprinkler within
        /// 0.0001 means the ray starts on the boundary, so the second is used. Zero or more than
        /// two crossings throw.
        /// </summary>
        public static Point3d ExtendToPCA(Polyline pcaPolyline, Point3d sprinklerPlacement, Point3d pointInPCA)
        {
            Vector3d direction = sprinklerPlacement.GetVectorTo(pointInPCA);

            Point3dCollection pntCollection = new Point3dCollection();
            using(Ray shootingRay = new Ray() { BasePoint = sprinklerPlacement, UnitDir = direction})
            {
                pcaPolyline.IntersectWith(shootingRay, Intersect.OnBothOperands, pntCollection, IntPtr.Zero, IntPtr.Zero);
            }
            switch (pntCollection.Count)
            {
                case 0:
                    throw new ArgumentNullException("PCA and shooted Point are intersected");
                case 1:
                    return pntCollection[0];
                case 2:
                    if (pntCollection[0].IsEqualTo(sprinklerPlacement, new Tolerance(0.0001, 0.0001)))
                    {
                        //Sprinkler/detector position is always the first point
                        return pntCollection[1];
                    }
                    else
                    {
                        return pntCollection[0];
                    }
                default:
                    throw new Exception("detector/sprinkler is not in PCA center");
            }
        }

        /// <summary>
        /// Returns the start point's projection first and the end point's second.
        /// </summary>
        public static (Point3d, Point3d) ExtendToPCA(Polyline pcaPolyline, Point3d sprinklerPlacement, Line line)
        {
            return (ExtendToPCA(pcaPolyline, sprinklerPlacement, line.StartPoint),
                ExtendToPCA(pcaPolyline, sprinklerPlacement, line.EndPoint));
        }
    }
}
