using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using PelnoFen.Enums;

namespace Design_Assistant.ShadowRuleApp
{
    /// <summary>
    /// The outlines a sprinkler may move within, and the point it starts at, for each way it is
    /// placed: a pendent anywhere in the room, a pendent under the soffits, a pendent under the base
    /// soffit of a sidewall, and a sidewall along its base line.
    /// </summary>
    public static class DeterminePolylineBounds
    {
        /// <summary>The whole room; the head starts at the room's centroid.</summary>
        public static (List<Polyline>, Point3d) ForPendent(WallsAndSoffits wallsAndSoffits)
        {
            var room = wallsAndSoffits.RoomWalls.Polyline;
            return (new List<Polyline> { room }, room.Centroid());
        }

        /// <summary>The soffits' outlines; the head starts at the centroid of the first.</summary>
        public static (List<Polyline>, Point3d) ForCeilingPocket(WallsAndSoffits wallsAndSoffits)
        {
            var soffits = wallsAndSoffits.SoffitStructures.Select(s => s.CompletePolyline).ToList();
            if (soffits.Count == 0)
                throw new System.Exception("the room has no soffit to place the sprinkler under");
            return (soffits, soffits[0].Centroid());
        }

        /// <summary>
        /// The base soffits' outlines; the head starts at the centroid of the one nearest to the
        /// given point (the sidewall's position or its base line).
        /// </summary>
        public static (List<Polyline>, Point3d) ForPendentBaseSoffit(WallsAndSoffits wallsAndSoffits, Point3d point)
        {
            var bases = wallsAndSoffits.SoffitStructures.SelectMany(s => s.Soffits)
                .Where(s => s.Type == ObstructionType.BaseSoffit).Select(s => s.Polyline).ToList();
            if (bases.Count == 0)
                throw new System.Exception("the sidewall's soffit has no base soffit");
            var nearest = bases.OrderBy(pl => pl.GetClosestPointTo(point, false).DistanceTo(point)).First();
            return (bases, nearest.Centroid());
        }

        /// <summary>The sidewall's base line; the head starts at its midpoint.</summary>
        public static (Polyline, Point3d) ForSidewall(WallsAndSoffits wallsAndSoffits)
        {
            var line = wallsAndSoffits.BaseLine.Line;
            var boundary = new Polyline();
            boundary.AddVertexAt(0, line.StartPoint.Convert2d(), 0, 0, 0);
            boundary.AddVertexAt(1, line.EndPoint.Convert2d(), 0, 0, 0);
            return (boundary, line.GetPointAtDist(line.Length / 2));
        }
    }
}
