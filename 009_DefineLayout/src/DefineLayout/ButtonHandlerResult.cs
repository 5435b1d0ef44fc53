namespace DefineLayout
{
    /// <summary>
    /// The action button clicked on DefineLayoutForm. Cancel comes first, so an unset result (no
    /// button clicked yet) is Cancel and TakeAction returns at once.
    /// </summary>
    public enum ButtonHandlerResult
    {
        Cancel,
        WallsAndSoffit,
        DrawLineBeam,
        SelectBeams,
        DrawColumns,
        SelectColumns
    }

    /// <summary>
    /// How the next beam is drawn: by its centre line or by two corners.
    /// </summary>
    public enum BeamCreationType
    {
        Linear,
        Rectangular
    }
}
