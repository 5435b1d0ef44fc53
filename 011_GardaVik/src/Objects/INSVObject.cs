/*
 * Read-only view that lets code query a placed object's zone, 3D position, message and type
 * without knowing its class.
 */
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using PelnoFen.Enums;
using PelnoFen.Enums.BRAVOTRAObjects;
using StandardUtils.NSVObjects;

namespace GardaVik.Objects
{
    public interface INSVObject
    {
        Zone Zone { get; }
        Point3d Position { get; }
        ObjectMessage Message { get; }
        ObjectType ObjectType { get; }
    }
}
