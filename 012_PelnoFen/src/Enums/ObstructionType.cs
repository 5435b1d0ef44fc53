namespace PelnoFen.Enums
{
    /// <summary>
    /// Value 4 is skipped: Beam is 5, WideBeam 6, BeamOnWall 7, Column 8.
    /// </summary>
    public enum ObstructionType
    {
        None,
        BaseSoffit,
        FrontSoffit,
        AdjacentSoffit,
        Beam=5,
        WideBeam,
        BeamOnWall,
        Column
    }
}
