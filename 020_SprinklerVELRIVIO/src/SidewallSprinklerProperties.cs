/*
 * Holds one sidewall sprinkler's listing values; type and orientation are enums, while area,
 * spacings, temperature rating, wall distance and room width are kept as strings.
 */
using OccupancyReqirements.Enums;

namespace SprinklerVELRIVIO
{
    public class SidewallSprinklerProperties
    {
        public SprinklerType Type { get; set; }

        public SprinklerOrientation Orientation { get; set; }

        public string ProtectionArea { get; set; }

        public string MaxSpacing { get; set; }

        public string MinSpacing { get; set; }

        public string TempratureRating { get; set; }

        public string MaxDistAlongWall { get; set; }

        public string MaxRoomWidth { get; set; }

        public string Spacing { get; set; }

    }
}
