using Autodesk.AutoCAD.DatabaseServices;

namespace NSVLibUtils.Welmebex;

public static class Utilities
{
    /// <summary>The region that the closed curve (polyline, circle, ...) encloses.</summary>
    public static Region ToRegion(this Entity curve) => RegionUtils.CreateRegionFromCurve((Curve)curve);
    /// <summary>The region as a solid hatch of the colour, transparency in percent (019's Design_Assistant.Extensions).</summary>
    public static Hatch ToHatch(this Region region, int colorIndex, int transparency) => Design_Assistant.Extensions.ToHatch(region, colorIndex, transparency);
    /// <summary>The region's boundaries as closed polylines (019's Design_Assistant.Extensions).</summary>
    public static DBObjectCollection ToPolyline(this Region region) => Design_Assistant.Extensions.ToPolyline(region);
}
