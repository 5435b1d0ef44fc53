namespace PelnoFen.Enums
{
    /// <summary>
    /// FormPopulator sends Sidewall to sidewall tables and everything else to pendent.
    /// </summary>
    public enum SprinklerOrientation
    {
        Pendent,
        Sidewall
    }
}
