/*
 * Classifies a sprinkler block as pendent by where its insertion point sits. If it lies within
 * tolerance of any soffit outline or of the wall polyline, it is not pendent; otherwise it is.
 */
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Design_Assistant.ShadowRuleApp
{
    internal static class SprinklerOrientationFinder
    {
        public static bool IsSprinklerPendent(BlockReference sprinklerBlkRef, Polyline wallPolyline,
            List<SoffitStructure> soffitStructures, double tolerance = 0.001)
        {
            var position = sprinklerBlkRef.Position;
            foreach (var soffitStructure in soffitStructures)
            {
                if (position.GetDistanceToPl(soffitStructure.SoffitPolyline) < tolerance)
                    return false;
            }

            if (position.GetDistanceToPl(wallPolyline) < tolerance)
                return false;

            return true;
        }
    }
}
