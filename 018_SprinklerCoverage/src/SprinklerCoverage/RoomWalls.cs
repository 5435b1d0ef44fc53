/*
 * Holds a room's wall outline both as the polyline and as a region built from it. Create lets the
 * user draw a new outline with an interactive wall jig and adds the result to the active drawing.
 * SprinklerFactory falls back to Create when no walls are found around a picked sprinkler.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;

namespace SprinklerCoverage;

public class RoomWalls
{
    public Polyline WallPolyline { get; private set; }
    public Region WallRegion { get; private set; }

    public RoomWalls(Polyline wallPolyline)
    {
        this.WallPolyline = wallPolyline;
        try
        {
            WallRegion = NSVLibUtils.Bahrani.Utilities.ToRegion(WallPolyline);
        }
        catch (System.Exception)
        {

            throw new System.Exception("could not create wall region from NSVWall polyline");
        }
    }

    public static Polyline? Create(Autodesk.AutoCAD.Geometry.Point3d? fixFirstPoint = null)
    {
        Database dwg = Application.DocumentManager.MdiActiveDocument.Database;
        try
        {
            Polyline wallLine;
            var jigger = new TalsaNix.CreateUnAlignedWall(InputData.Unit, true);

            if (fixFirstPoint != null)
                jigger.FixStartPoint((Autodesk.AutoCAD.Geometry.Point3d)fixFirstPoint);

            wallLine = jigger.Move();
            // A null result or a one-vertex outline counts as cancelled, so null is returned and
            // nothing is drawn.
            if (wallLine == null || wallLine.NumberOfVertices == 1)
                return null;
            NSVLibUtils.ObjectsUtils.DrawObjects(dwg, new Entity[] { wallLine });
            return wallLine;
        }
        catch (System.Exception)
        {
            throw;
        }

    }
}
