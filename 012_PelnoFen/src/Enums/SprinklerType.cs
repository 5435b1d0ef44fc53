namespace PelnoFen.Enums

{
    /// <summary>
    /// The default value is Extended; ESFR and CMSA exist only in pendent tables.
    /// </summary>
    public enum SprinklerType
    {
        Extended,
        Residential,
        Standard,
        ESFR,
        CMSA,

    }
}
