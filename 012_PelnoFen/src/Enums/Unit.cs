namespace PelnoFen.Enums

{
    /// <summary>
    /// metric is value 0 and the default; data lookups treat anything non-imperial as metric.
    /// </summary>
    public enum Unit
    {
        metric,
        imperial
    }
}
