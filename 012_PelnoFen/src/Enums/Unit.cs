namespace PelnoFen.Enums

{
    /// <summary>
    /// metric is value 0 and the default; data lookups treat anything non-imperial as metric.
    /// </summary>
    public enum Unit
    {
        metric,
        imperial,

        // The spellings the parts use for the same two systems: each compares equal to metric or
        // imperial. Nim, CENT and Centi are the imperial case: their callers scale by 25.4 or use
        // a 10-unit symbol where metric uses 250 mm.
        Metric = metric, METRIC = metric, SI = metric, Si = metric, mm = metric, MM = metric,
        Millimeter = metric, Millimeters = metric, millimeter = metric, Milimeter = metric,
        MILLIMETER = metric, Mili = metric, Meter = metric, Meters = metric, m_mm = metric,
        Imperial = imperial, English = imperial, Us = imperial, US_Customary = imperial,
        Inch = imperial, inch = imperial, Feet = imperial, feet = imperial, Ft = imperial,
        FT = imperial, FEETINCH = imperial, ft_in = imperial, Nim = imperial, CENT = imperial,
        Centi = imperial
    }
}
