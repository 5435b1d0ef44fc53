/*
 * Holds a planar region as a zone, or a null-zone marker with no region. IntersectZones yields a
 * null zone if either side is one; otherwise it intersects clones, so neither input region is
 * changed.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;


namespace AutomaticBeamRule.ObstructionObjects;

internal class MainZone : IZone
{
    public Region ZoneRegion { get; }
    public bool IsNullZone { get; }


    public MainZone(Region? Zone, bool isNullZone)
    {
        ZoneRegion = Zone;
        IsNullZone = isNullZone;
    }
    public IZone IntersectZones(IZone zone2)
    {
        if (zone2.IsNullZone || this.IsNullZone)
        {
            return new MainZone(null,true);
        }

        Region res = ZoneRegion.Clone() as Region ;
        Region reg = zone2.ZoneRegion.Clone()as Region ;
        res.BooleanOperation(BooleanOperationType.BoolIntersect, reg);
        // The clone of the second region is only an operand, so it is disposed here.
        reg?.Dispose();
        return new MainZone(res, false);
    }


}
