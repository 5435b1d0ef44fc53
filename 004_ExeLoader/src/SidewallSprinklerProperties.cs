namespace ExeLoader
{
    /// <summary>
    /// This class contains following properties for each type of Sidewall sprinkler:
    /// (a)ProtectionArea
    /// (b)MaxSpacing
    /// (c)MinSpacing
    /// (d)MaxRoomWidth
    /// (e)TemperatureRating
    /// (f)MaxDistAlongWall
    /// (g)Spacing
    /// </summary>
    public class SidewallSprinklerProperties
    {
        /// <summary>
        /// Same reference-text fields as the upright class, plus MaxRoomWidth and MaxDistAlongWall,
        /// which only standard spray entries fill.
        /// </summary>
        public string ProtectionArea { get; set; }
        public string MaxSpacing { get; set; }
        public string MinSpacing { get; set; }
        public string MaxRoomWidth { get; set; }
        /// <summary>
        /// The spelling matches UprightSprinklerProperties, so code that reads either class uses
        /// the same name.
        /// </summary>
        public string TempratureRating { get; set; }
        public string MaxDistAlongWall { get; set; }
        public string Spacing { get; set; }
    }
}
