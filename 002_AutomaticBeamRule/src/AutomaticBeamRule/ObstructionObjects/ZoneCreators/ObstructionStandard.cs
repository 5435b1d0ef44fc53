/*
 * Holds the numeric limits that size obstruction zones, set in the constructor from InputData. The
 * unit picks the imperial or the metric set, and the sprinkler type picks the main-zone
 * multiplier. Zone creators and the second-law offset creator obtain it through GetInstance.
 */
using PelnoFen.Enums;
using GardaVik.Objects;

namespace AutomaticBeamRule.ObstructionObjects.ZoneCreators
{
    internal class ObstructionStandard
    {
        static ObstructionStandard _Instance;
        public double ObjectSecondExceptionZone { get; protected set; }
        public int DeflectorDifferance { get; private set; }
        public double MainZoneZerib { get; protected set; }
        public double MaximumClearZone { get; protected set; }
        public double ApprovableShadow { get; internal set; }
        public double AllowablePipe;
        private ObstructionStandard()
        {
            if (InputData.Unit == Unit.Metric)
                SetMetricData();
            else
                SetImperialData();

            // The multiplier is 3 for standard sprinklers and 4 for any other type, whichever unit
            // is active.
            MainZoneZerib = InputData.SprinklerType == SprinklerType.Standard ? 3 : 4;
        }

        private void SetImperialData()
        {
            ObjectSecondExceptionZone = 48;
            DeflectorDifferance = 18;
            MaximumClearZone = 24;
            ApprovableShadow = 20;
            AllowablePipe = 3;
        }

        private void SetMetricData()
        {
            ObjectSecondExceptionZone = 1200;
            DeflectorDifferance = 450;
            // The metric clear zone totals 600, so a twenty-four rule gap of 450 gives an offset
            // of sqrt(600² + 450²) = 750.
            MaximumClearZone = 300 + 300;
            // Same value as the imperial set; SecondLawOfssetCreator compares it against a
            // leftover shadow area.
            ApprovableShadow = 20;
            AllowablePipe = 76.2;
        }

        public static ObstructionStandard GetInstance()
        {
            if (_Instance != null)
                return _Instance;
            return new ObstructionStandard();
        }
    }
}
