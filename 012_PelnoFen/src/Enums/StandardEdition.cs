namespace PelnoFen.Enums
{
    /// <summary>
    /// Order matches the FormPopulator.StandardEditions strings index for index.
    /// </summary>
    public enum StandardEdition
    {
        Year2013,
        Year2016,
        Year2019,
        Year2022,
        Year2025,

        // Other codes, each tested on its own.
        International, Domestic, Iranian21, NFPA_20_23, UL,

        // The same five editions as the rule library and the object tables spell them.
        _2013 = Year2013, _2016 = Year2016, _2019 = Year2019, _2022 = Year2022, _2025 = Year2025,
        Ed2013 = Year2013, Ed2016 = Year2016, Ed2019 = Year2019, Ed2022 = Year2022, Ed2025 = Year2025
    }
}
