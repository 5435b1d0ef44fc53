/*
 * Chooses, from several polylines, the one whose vertex at index 1 lies farthest from a reference
 * point.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;

namespace ShadowCalculator
{
    class ClosestPolylineFinder
    {
        /// <summary>
        /// An empty list returns a new empty Polyline; when distances are equal, the first polyline
        /// found is kept because the comparison is strict.
        /// </summary>
        internal static Polyline FindfarthestPLOnColumn(List<Polyline> plList, Point3d referencePoint)
        {
            Polyline res = new Polyline();
            double distance = double.MinValue;
            foreach (Polyline pl in plList)
            {
                double newdistance = pl.GetPoint3dAt(1).DistanceTo(referencePoint);
                if (newdistance > distance)
                {
                    res = pl;
                    distance = newdistance;
                }
            }

            return res;
        }
    }
}
