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
        Year2025
    }
}
