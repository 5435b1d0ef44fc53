/*
 * Holds two points and two radius-10 circles at the origin as static entities shared across the
 * program.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace AutomaticBeamRule
{
    public static class BeamRuleDebugger
    {
        public static DBPoint pt1 = new();
        public static DBPoint pt2 = new();
        public static Circle circ1 = new(Point3d.Origin, Vector3d.ZAxis, 10);
        public static Circle circ2 = new(Point3d.Origin, Vector3d.ZAxis, 10);
    }
}
