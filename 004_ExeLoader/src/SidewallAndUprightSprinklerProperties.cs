/*
 * Property holders for a sidewall or an upright sprinkler: type and orientation as enums, with
 * protection area, spacing limits and temperature rating held as strings. The sidewall class adds
 * a maximum distance along the wall and a maximum room width. Neither class validates or converts
 * its values.
 */
using ExeLoader.Enums;


namespace ExeLoader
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
