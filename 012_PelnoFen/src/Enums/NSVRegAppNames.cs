namespace PelnoFen.Enums
{
    /// <summary>
    /// Registered application names, by their ToString(), under which the NSV parts keep XData.
    /// </summary>
    public enum NSVRegAppNames
    {
        NSV_XDATA_3,
        NSVRobot,
        PIPE
    }
}
