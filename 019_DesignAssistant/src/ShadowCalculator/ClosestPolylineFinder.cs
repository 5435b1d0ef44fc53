/*
 * Picks, from a list of polylines, the one whose second vertex lies farthest from a reference
 * point.
 */
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using PelnoFen;

namespace ShadowCalculator
{
    class ClosestPolylineFinder
    {
        /// <summary>
        /// Starting from double.MinValue makes the first polyline always taken; a later one
        /// replaces it only when strictly farther, so ties keep the earlier one. An empty list
        /// returns a new empty Polyline, and each listed polyline needs at least two vertices.
        /// </summary>
        internal static Polyline FindfarthestPLOnColumn(List<Polyline> plList, Point3d referencePoint)
        {
            Polyline smallestPL = new Polyline();
            double smallestDistance = double.MinValue;
            foreach (Polyline pl in plList)
            {
                double currentDistance = pl.GetPoint3dAt(1).DistanceTo(referencePoint);
                if (currentDistance > smallestDistance)
                {
                    smallestPL = pl;
                    smallestDistance = currentDistance;
                }
            }
            return smallestPL;
        }
    }
}
