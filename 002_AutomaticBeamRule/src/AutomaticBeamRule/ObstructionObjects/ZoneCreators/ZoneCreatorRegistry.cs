/*
 * Picks the zone creator for an obstruction type. Circular cooling towers and chimneys get a
 * CircleZoneCreator. Rectangular cooling towers, air conditioning, ducts, both anchor types and
 * machines get a RectangularZoneCreator. A new creator is made on every call.
 */
using PelnoFen.Enums;
using System;

namespace AutomaticBeamRule.ObstructionObjects.ZoneCreators
{
    internal class ZoneCreatorRegistry
    {
        internal static IZoneCreator GetCreator(PelnoFen.Enums.BRAVOTRAObjects.ObjectType objectType)
        {
            switch (objectType)
            {
                case PelnoFen.Enums.BRAVOTRAObjects.ObjectType.CircularHighCapacityCoolingTower:
                case PelnoFen.Enums.BRAVOTRAObjects.ObjectType.CircularLowCapacityCoolingTower:
                    return new CircleZoneCreator();

                case PelnoFen.Enums.BRAVOTRAObjects.ObjectType.Chimney:
                    return new CircleZoneCreator();

                case PelnoFen.Enums.BRAVOTRAObjects.ObjectType.RectangularLowCapacityCoolingTower:
                case PelnoFen.Enums.BRAVOTRAObjects.ObjectType.RectangularHighCapacityCoolingTower:
                    return new RectangularZoneCreator();

                case PelnoFen.Enums.BRAVOTRAObjects.ObjectType.RectangularAirConditiong:
                    return new RectangularZoneCreator();

                case PelnoFen.Enums.BRAVOTRAObjects.ObjectType.ReactangularDuct:
                    return new RectangularZoneCreator();

                case PelnoFen.Enums.BRAVOTRAObjects.ObjectType.RectangularAnchor:
                    return new RectangularZoneCreator();

                // Circular anchors are mapped to the rectangular creator, like rectangular
                // anchors.
                case PelnoFen.Enums.BRAVOTRAObjects.ObjectType.CircularAnchor:
                    return new RectangularZoneCreator();

                case PelnoFen.Enums.BRAVOTRAObjects.ObjectType.Machine:
                    return new RectangularZoneCreator();
                // Any other type, Undefined included, throws NotSupportedException, so callers
                // must pass only the types listed above.
                default:
                    throw new NotSupportedException();
            }
        }
    }
}
