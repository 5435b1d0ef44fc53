/*
 * Finds the spacing between two soffit edge lines, but only when Check.Orientation reports the
 * same value for both.
 */
using NSVLibUtils;
using Autodesk.AutoCAD.DatabaseServices;
using static System.Windows.Forms.VisualStyles.VisualStyleElement;
using static Autodesk.AutoCAD.DatabaseServices.TransactionManager;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Colors;

namespace Design_Assistant
{
    public static class SoffitWidth 
    {
        public static bool Calculate(Line l1, Line l2, out double width)
        {
            width = 0;
            
            if (Check.Orientation(l1) == Check.Orientation(l2))
            {
                // Passing true extends l1 infinitely, so the distance is measured perpendicular to
                // l1's line even past its ends.
                width = l2.StartPoint.DistanceTo(l1.GetClosestPointTo(l2.StartPoint, true));

                return true;
            }

            // width stays 0 on this path.
            return false;            
        }
    }
}
