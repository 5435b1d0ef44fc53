namespace PelnoFen.Enums
{
    /// <summary>
    /// Lists the NFPA sprinkler standards a design can follow.
    /// </summary>
    public enum StandardName
    {
        NFPA13,
        NFPA13D,
        NFPA13R
    }
}
