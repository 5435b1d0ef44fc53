/*
 * Four layer-name string constants; being const, their values compile into each caller, so any
 * caller that uses them must be rebuilt after a change.
 */
namespace PelnoFen
{
    public static class BRAVOTRAAlarmLayers
    {
        public const string BRAVOTRALoop = "BRAVOTRALoopLayer";
        public const string BRAVOTRAZone = "BRAVOTRAZoneLayer";
        public const string BRAVOTRASounder = "BRAVOTRASounderLayer";
        public const string BRAVOTRAPower = "BRAVOTRAPowerLayer";

    }
}
