using Autodesk.AutoCAD.DatabaseServices;

namespace NSVLibUtils;

public static class RegionUtils
{
    /// <summary>The region that the closed curve encloses (the first one, when the curve crosses itself into several).</summary>
    public static Region CreateRegionFromCurve(Curve curve) => (Region)CreateRegions(curve)[0];

    /// <summary>Every region that the closed curve encloses.</summary>
    internal static DBObjectCollection CreateRegions(Curve curve) => Region.CreateFromCurves(new DBObjectCollection { curve });

    /// <summary>Whether the two regions cover the same area (their union is no larger than their overlap).</summary>
    public static bool AreTheSame(this Region region1, Region region2)
    {
        using var union = (Region)region1.Clone();
        using var overlap = (Region)region1.Clone();
        union.BooleanOperation(BooleanOperationType.BoolUnite, (Region)region2.Clone());
        overlap.BooleanOperation(BooleanOperationType.BoolIntersect, (Region)region2.Clone());
        return union.Area - overlap.Area <= 1e-6 * Math.Max(union.Area, 1.0);
    }

    /// <summary>The curves of the region's boundary (new objects, not in the drawing).</summary>
    internal static List<Curve> BoundaryCurves(Region region)
    {
        var pieces = new DBObjectCollection();
        region.Explode(pieces);
        var curves = new List<Curve>();
        foreach (DBObject piece in pieces)
        {
            if (piece is Region face) curves.AddRange(BoundaryCurves(face));
            else if (piece is Curve curve) curves.Add(curve);
        }
        return curves;
    }
}
