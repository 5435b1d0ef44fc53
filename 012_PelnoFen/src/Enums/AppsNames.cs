/*
 * Thirteen names numbered from 0, so AlarmCabling is 0 and VELRIVIO is 12.
 */
namespace PelnoFen.Enums
{
    public enum AppsNames
    {
        AlarmCabling,
        Other,
        NOR,
        GruddNivLibV2,
        NGN,
        BRAVOTRALuid,
        NSVTools_Commands,
        DefineLayout,
        PlanPrep,
        BRAVOTRACoverageVisualizer,
        Design_Assistant,
        NSV,
        VELRIVIO
    }
}
