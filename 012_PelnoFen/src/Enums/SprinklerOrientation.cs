namespace PelnoFen.Enums
{
    /// <summary>
    /// FormPopulator sends Sidewall to sidewall tables and everything else to pendent.
    /// </summary>
    public enum SprinklerOrientation
    {
        Pendent,
        Sidewall,

        // Parallel gives a head no rotation; DontRotate asks for exactly that. Horizontal and
        // SideLong are states of their own in 019.
        Parallel, DontRotate = Parallel, Horizontal, SideLong,

        // Pendant, k_Pendent, Vertical (018's pendent head), Standard and Downward (019 sets it
        // while it runs the pendent jig) are the pendent orientation; k_Sidewall the sidewall one.
        Pendant = Pendent, k_Pendent = Pendent, Vertical = Pendent, Standard = Pendent,
        Downward = Pendent, k_Sidewall = Sidewall
    }
}
