namespace ExeLoader
{
    /// <summary>
    /// This class contains following properties for each type of Upright sprinkler:
    /// (a)ProtectionArea
    /// (b)MaxSpacing
    /// (c)MinSpacing
    /// (d)TemperatureRating
    /// (e)Spacing
    /// </summary>
    public class UprightSprinklerProperties
    {
        /// <summary>
        /// Every property holds clause or table references as display text, not numeric values, and
        /// stays null when no case matches.
        /// </summary>
        public string ProtectionArea { get; set; }
        public string MaxSpacing { get; set; }
        public string MinSpacing { get; set; }
        /// <summary>
        /// The misspelled name is shared with the sidewall class, so callers that read either class
        /// use it the same way.
        /// </summary>
        public string TempratureRating { get; set; }
        public string Spacing { get; set; }
    }
}
