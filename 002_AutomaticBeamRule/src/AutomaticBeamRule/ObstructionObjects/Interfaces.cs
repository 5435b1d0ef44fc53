using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

using System.Diagnostics.CodeAnalysis;

namespace AutomaticBeamRule.ObstructionObjects
{
    /// <summary>
    /// The sprinkler data that shadow and zone calculations read: position, deflector height and
    /// coverage.
    /// </summary>
    internal interface IObjectSprinkler
    {
        Region CoveredRegion { get; }
        double DeflectorFromCeiling { get; }
        Region UncoveredRegion { get; }
        Point3d Position { get; }

        abstract Region CalculateShadow(Entity objectEntity);
    }

    /// <summary>
    /// Object sizes along three axes, used to build obstruction zones.
    /// </summary>
    public interface IObjectDimension
    {
        double X { get; }
        double Y { get; }
        double Z { get; }
    }

    internal interface IZone
    {
        /// <summary>
        /// This Region is The main Region that the object shadow is calculated based on.
        /// </summary>
        Region ZoneRegion { get; }

        /// <summary>
        /// Determines if the <see cref="ZoneRegion"/> has any area or not
        /// </summary>
        bool IsNullZone { get; }

        /// <summary>
        /// Finds intersecting region in two different zones
        /// </summary>
        /// <param name="zone2">the other zone that want to intersect with this zone</param>
        IZone IntersectZones(IZone zone2);
    }
}

namespace AutomaticBeamRule.ObstructionObjects.ZoneCreators
{
    internal interface IZoneCreator
    {
        IZone GetMainZone(IObjectDimension dimensions, Entity objectPl);
        /// <summary>
        /// Builds the zone from the deflector height and the object's distance below the ceiling.
        /// </summary>
        IZone GetTwentyFourRuleZone(IObjectDimension dimensions, Entity objectPl, double deflectorHeight, double objectFromCeilingHeight);
        /// <summary>
        /// The zone also depends on the given sprinkler and the object identifier.
        /// </summary>
        IZone GetSecondLawZone(IObjectDimension dimensions, Entity objectPl, int iD, IObjectSprinkler sprinkler);
    }
}
