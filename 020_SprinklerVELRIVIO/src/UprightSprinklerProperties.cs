/*
 * Holds one upright sprinkler's listing values; it matches the sidewall class but has no
 * wall-distance or room-width fields, and measurements are kept as strings.
 */
using OccupancyReqirements.Enums;

namespace SprinklerVELRIVIO
{
    public class UprightSprinklerProperties
    {
        public SprinklerType Type { get; set; }

        public SprinklerOrientation Orientation { get; set; }

        public string ProtectionArea { get; set; }

        public string MaxSpacing { get; set; }

        public string MinSpacing { get; set; }

        public string TempratureRating { get; set; }

        public string Spacing { get; set; }
    }
}
