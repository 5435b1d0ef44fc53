/*
 * Finds sprinkler block references, either all of them or those whose insertion point lies inside
 * a room outline, and declares IPhysicalBarrier.
 */
using Autodesk.AutoCAD.DatabaseServices;
using NSVLibUtils;
using System.Collections.Generic;
using System.Linq;

namespace AutomaticBeamRule;


public static class NSVEntityFinder
{
    public static class SprinklerFinder
    {
        public static IEnumerable<BlockReference> FindAll()
        {
            return EntityFinder.FindAllSprinklers().Cast<BlockReference>();
        }

        public static IEnumerable<BlockReference> FindInRoom(Polyline room)
        {
            var sprinklers = new List<BlockReference>();
            foreach (var item in EntityFinder.FindAllSprinklers())
            {
                // The as cast gives null for a result that is not a block reference, and reading
                // Position would then throw.
                BlockReference sprinkler = item as BlockReference;
                if (Check.IsPointInside(room, sprinkler.Position))
                {
                    sprinklers.Add(sprinkler);
                }
            }

            return sprinklers;
        }
    }
}


public interface IPhysicalBarrier
{
    Polyline CenterPolyline { get; }
}
