/*
 * Adds an extension returning the middle of an entity's geometric extents, e.g. extents
 * (0,0,0)–(4,2,0) give (2,1,0).
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace AutomaticBeamRule
{
    static class EntityUtils
    {
        public static Point3d GetEntityCenter(this Entity entity)
        {
            Point3d minPoint = entity.GeometricExtents.MinPoint;
            Point3d maxPoint = entity.GeometricExtents.MaxPoint;
            using var tempLine = new LineSegment3d(minPoint, maxPoint);
            return tempLine.MidPoint;
        }
    }
}
