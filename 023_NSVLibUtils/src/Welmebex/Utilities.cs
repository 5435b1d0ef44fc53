using Autodesk.AutoCAD.DatabaseServices;

namespace NSVLibUtils.Welmebex;

public static class Utilities
{
    /// <summary>The region that the closed curve (polyline, circle, ...) encloses.</summary>
    public static Region ToRegion(this Entity curve) => RegionUtils.CreateRegionFromCurve((Curve)curve);
}
