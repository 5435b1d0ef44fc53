namespace PelnoFen.Enums
{
    /// <summary>
    /// Layer names, by their ToString(), of the layers the NSV parts draw on and read from.
    /// </summary>
    public enum NSVLayers
    {
        Beam,
        Column,
        Objects,
        Debug,
        Design,
        Construction,
        Hydraulic_Before,
        Hydraulic_After,
        PIPE,
        MULTILINE3D,
        SPMNoPlot3Dues,
        fire_SPRINKLERS,
        fire_SPRINKLER_HEADER
    }
}
