namespace NSVLibUtils;

public static class BuldgeUtils
{
    /// <summary>
    /// The bulge of the shorter arc of the given radius whose chord is d long: the tangent of a
    /// quarter of its included angle. It is positive (counter-clockwise); callers negate it for a
    /// clockwise arc.
    /// </summary>
    public static double GetBuldge(double radius, double d) => Math.Tan(Math.Asin(d / (2 * radius)) / 2);
}
