/*
 * Builds rounded-rectangle zones around a rectangular polyline obstruction with
 * ZoneOffset.Rectangular. It uses the same distance formulas as the circular creator but offers no
 * second-law zone.
 */
using Autodesk.AutoCAD.DatabaseServices;
using NSVLibUtils.Welmebex;
using System;
using System.Linq;

namespace AutomaticBeamRule.ObstructionObjects.ZoneCreators
{
    internal class RectangularZoneCreator : IZoneCreator
    {
        ObstructionStandard _standard;
        public RectangularZoneCreator()
        {
            _standard = ObstructionStandard.GetInstance();
        }
        public IZone GetMainZone(IObjectDimension dimensions, Entity objectEntity)
        {
            // The offset is MainZoneZerib times max(Z, min(Y, X)), the same rule used for circles.
            double maxDimension = Math.Max(dimensions.Z, Math.Min(dimensions.Y, dimensions.X));
            return new MainZone(ZoneOffset.Rectangular(objectEntity as Polyline, _standard.MainZoneZerib * maxDimension).ToRegion(), false);
        }
        public IZone GetSecondLawZone(IObjectDimension dimensions, Entity objectEntity, int ID, IObjectSprinkler sprinkler)
        {
            // Every call throws, so callers must not request a second-law zone for rectangular
            // obstructions.
            throw new NotSupportedException();
        }

        public IZone GetTwentyFourRuleZone(IObjectDimension dimensions, Entity objectEntity, double deflectorHeight, double objectHeightFromCeiling)
        {
            double offset = Math.Sqrt(Math.Pow(_standard.MaximumClearZone, 2) + Math.Pow((deflectorHeight - objectHeightFromCeiling), 2));
            return new MainZone(ZoneOffset.Rectangular(objectEntity as Polyline, offset).ToRegion(), false);
        }
    }
}
