/*
 * Builds circular zones around a circle obstruction by enlarging its radius, for the main zone,
 * the second-law zone and the twenty-four rule zone. The distances come from ObstructionStandard
 * or from SecondLawOfssetCreator.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils.Welmebex;
using System;
using System.Linq;

namespace AutomaticBeamRule.ObstructionObjects.ZoneCreators
{
    internal class CircleZoneCreator : IZoneCreator
    {
        private ObstructionStandard _standard;
        public CircleZoneCreator()
        {
            _standard = ObstructionStandard.GetInstance();
        }

        public IZone GetMainZone(IObjectDimension dimensions, Entity objectEntity)
        {
            // For X=2, Y=5 and Z=3 this gives max(3, min(5, 2)) = 3, and with a MainZoneZerib of 3
            // the radius grows by 9.
            double maxDimension = Math.Max(dimensions.Z, Math.Min(dimensions.Y, dimensions.X));
            return new MainZone(ZoneOffset.Circular(objectEntity as Circle, _standard.MainZoneZerib * maxDimension).ToRegion(), false);
        }


        public IZone GetSecondLawZone(IObjectDimension dimensions, Entity objectEntity, int ID, IObjectSprinkler sprinkler)
        {
            SecondLawOfssetCreator secondLaw = new SecondLawOfssetCreator(sprinkler, ID);
            double sprinklerSpcaing = secondLaw.GetOffset(objectEntity);
            // GetOffset returns -1 when no neighbouring sprinkler qualifies; a MainZone with no
            // region and the flag set to true is then returned.
            if(sprinklerSpcaing == -1)
            {
                return new MainZone(null, true); // الزومی وجود ندارد
            }
            return new MainZone(ZoneOffset.Circular(objectEntity as Circle, sprinklerSpcaing).ToRegion(), false);
        }

        public IZone GetTwentyFourRuleZone(IObjectDimension dimensions, Entity objectEntity, double deflectorHeight, double objectHeightFromCeiling)
        {
            // The offset is the hypotenuse of the clear zone and the vertical gap: with the
            // imperial 24 and a gap of 10 it is sqrt(576 + 100) = 26.
            double offset = Math.Sqrt(Math.Pow(_standard.MaximumClearZone, 2) + Math.Pow((deflectorHeight - objectHeightFromCeiling), 2));
            
            return new MainZone(ZoneOffset.Circular(objectEntity as Circle, offset).ToRegion(), false);
        }
    }
}
