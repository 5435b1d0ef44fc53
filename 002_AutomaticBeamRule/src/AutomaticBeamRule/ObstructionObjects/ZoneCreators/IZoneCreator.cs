/*
 * Both zone creators implement this contract. Each call takes an obstruction's dimensions and
 * entity and returns one zone; the second-law zone also needs an ID and a sprinkler.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace AutomaticBeamRule.ObstructionObjects.ZoneCreators
{
    internal interface IZoneCreator
    {
        IZone GetMainZone(IObjectDimension dimensions, Entity objectEntity);
        IZone GetSecondLawZone(IObjectDimension dimensions, Entity objectEntity, int ID, IObjectSprinkler sprinkler);
        IZone GetTwentyFourRuleZone(IObjectDimension dimensions, Entity objectEntity, double deflectorHeight, double objectHeightFromCeiling);
    }
}
