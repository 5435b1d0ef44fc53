/*
 * Nine names numbered from 0; Error is 0, the value of an unset field.
 */
namespace PelnoFen.Enums
{
    public enum BRAVOTRARegAppNames
    {
        Error,
        BRAVOTRASprinklerHeads,
        BRAVOTRABeamRule,
        BeamRuleApp,
        LayoutApp,
        BRAVOTRAPipe,
        BRAVOTRACleanBlocks,
        BRAVOTRARetrieveEntity,
        BRAVOTRA
    }
}
