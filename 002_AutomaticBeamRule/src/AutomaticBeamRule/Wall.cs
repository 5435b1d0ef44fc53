/*
 * Wraps a polyline as a wall barrier, stored as CenterPolyline.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace AutomaticBeamRule;
public class Wall : IPhysicalBarrier
{
    public Polyline CenterPolyline { get; }

    public Wall(Polyline pl)
    {
        CenterPolyline = pl;
    }
}
