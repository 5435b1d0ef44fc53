/*
 * Turns a command keyword into obstructions registered in the shared Obstructions store.
 * BasedOnKeyword builds beam, column and wall definers for the current InputData.Unit and lets the
 * chosen definer prompt or select. It then converts the resulting polylines through BeamFactory or
 * ColumnFactory, or wraps one as a Wall, and adds them to the store. CreateRectangle takes two
 * picked corners and uses IsPolylineBeam to decide what the axis-aligned rectangle becomes: a
 * beam, returned as a two-vertex polyline whose constant width is the short side, or a wall,
 * returned as the closed rectangle itself.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using AutomaticBeamRule.Models;
using GardaVik.Beam;
using GardaVik.Column;
using GardaVik.WallSoffit;
using PelnoFen.Enums;
using NorbeDor;
using static Gile.AutoCAD.R20.Geometry.Point3dExtension;

namespace AutomaticBeamRule;

public static class ObstructionCreatorFromKeywords
{
    /// <summary>
    /// This method creates obstructions (beams, columns or walls) based on the keyword given as argument
    /// </summary>
    /// <param name="keywordResult"></param>
    public static void BasedOnKeyword(string keywordResult)
    {
        // All three definers are built up front with the current unit, although each keyword uses
        // at most one of them.
        BeamDefiner beamDefiner = new BeamDefiner(InputData.Unit);
        ColumnDefiner columnDefiner = new ColumnDefiner(InputData.Unit);
        WallDefiner wallDefiner = new WallDefiner(InputData.Unit);
        Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
        Transaction tr = doc.Database.TransactionManager.TopTransaction;
        Obstructions obs = Obstructions.GetInstance();
        // Keywords are matched exactly and case-sensitively; any other value, null included, falls
        // to default and leaves the store unchanged.
        switch (keywordResult)
        {
            case "L":  //=> Drawing Beam by lines
                Polyline beamFromLLU;
                beamFromLLU = beamDefiner.DefineLinearBeam(out _);
                // A null beam means the line-based definition failed, so the message is written
                // and nothing is added.
                if (beamFromLLU is null)
                {
                    doc.Editor.WriteMessage("\nCould not create beam from selected objects");
                    break;
                }

                obs.AddBeams(BeamFactory.CreateBeams(null, null, beamFromLLU));
                break;
            case "RC":  //=> Creating Columns
                List<Polyline> column;
                column = columnDefiner.CreateColumn();
                obs.AddColumns(ColumnFactory.CreateColumns(column.ToArray()));
                break;
            case "RB":  //=> Creating Rectangular beams
                Polyline beamFromR;
                beamFromR = beamDefiner.DefineRectangularBeam(out _);
                obs.AddBeams(BeamFactory.CreateBeams(null, null, beamFromR));
                break;
            case "B":   //=> Selecting beams
                List<Polyline> beams;
                beams = beamDefiner.SelectBeam();
                if (beams is null)
                {
                    doc.Editor.WriteMessage("Could not create beam from selected objects");
                    break;
                }
                obs.AddBeams(BeamFactory.CreateBeams(null, null, beams.ToArray()));
                break;
            case "C":   //=> Selecting columns
                List<Polyline> columns;
                columns = columnDefiner.SelectColumns();
                if (columns is null)
                {
                    doc.Editor.WriteMessage("\nCould not select columns from drawing");
                    break;
                }
                obs.AddColumns(ColumnFactory.CreateColumns(columns.ToArray()));
                break;
            case "W":   //=> Drawing Wall
                Polyline wall;
                wall = wallDefiner.DefineUnAlignedWall(false);
                if (wall is null)
                {
                    doc.Editor.WriteMessage("Wall Couldn't be created");
                    break;
                }
                obs.AddWalls([new Wall(wall)]);
                // Runs after AddWalls, over every stored beam rather than only new ones, calling
                // SetBeamOverWallProperties on each beam whose IsBeamOverWall is true.
                foreach (Beam obstruction in obs.Beams)
                {
                    if (obstruction.IsBeamOverWall)
                    {
                        obstruction.SetBeamOverWallProperties();
                    }
                }
                break;
            default:
                break;
        }
    }

    /// <summary>
    /// This method checks whether the size of a rectangle's sides are appropriate for the beam or not
    /// </summary>
    /// <param name="polyline"></param>
    /// <returns>
    /// True if width of polyline is in datum range
    /// </returns>
    private static bool IsPolylineBeam(Polyline polyline) //Method of determining whether the polylines are beams or not based on their lenght aspect ratio
    {
        // l1 is the shorter and l2 the longer of the first two segments, which for a rectangle are
        // two adjacent sides.
        double l1 = polyline.GetLineSegmentAt(0).Length > polyline.GetLineSegmentAt(1).Length ? polyline.GetLineSegmentAt(1).Length : polyline.GetLineSegmentAt(0).Length;
        double l2 = polyline.GetLineSegmentAt(0).Length > polyline.GetLineSegmentAt(1).Length ? polyline.GetLineSegmentAt(0).Length : polyline.GetLineSegmentAt(1).Length;
        bool IsWidthInRange = true;
        // In millimetres a long side of at least 1000 counts as a beam outright, and in feet at
        // least 40; for any other unit the flag stays true and every rectangle is a beam.
        switch (InputData.Unit)
        {
            case Unit.MM:
                if (l2 < 1000)
                    IsWidthInRange = false;
                break;
            case Unit.Feet:
                if (l2 < 40)
                    IsWidthInRange = false;
                break;
        }
        int ratioValue = 3;
        // Below the size threshold the aspect ratio decides: 200 by 800 mm gives l2 = 800 < 1000,
        // but 800 / 200 = 4 ≥ 3, so it is a beam, while 300 by 600 gives 2 and is not.
        if (IsWidthInRange)
            return true;
        else if (l2 / l1 < ratioValue)
            return false;
        else
            return true;
    }

    private static Polyline CreateRectangle(Transaction tr, Editor ed, out ObstructionType type)
    {
        // type starts as Obstruction and stays so when either prompt is cancelled and null is
        // returned.
        type = ObstructionType.Obstruction;
        PromptPointResult pr1 =
            ed.GetPoint("\nEnter first corner: ");

        if (pr1.Status != PromptStatus.OK)
            return null;

        Point3d p1 = pr1.Value;

        PromptCornerOptions pco =
            new PromptCornerOptions("\nEnter second corner: ", p1);
        pco.UseDashedLine = true;

        PromptPointResult pr2 = ed.GetCorner(pco);
        if (pr2.Status != PromptStatus.OK)
            return null;

        Point3d p2 = pr2.Value;

        // Sorting the coordinates makes topLeft the minimum-X, minimum-Y corner and bottomRight
        // the maximum one, whatever order the two corners were picked in.
        Point2d topLeft = new Point2d(p1.X < p2.X ? p1.X : p2.X, p1.Y < p2.Y ? p1.Y : p2.Y);  //Determining polyline is faced on which location
        Point2d bottomRight = new Point2d(p1.X > p2.X ? p1.X : p2.X, p1.Y > p2.Y ? p1.Y : p2.Y);

        Polyline pl = new Polyline();   //Generating polyline from screen points
        // Vertices go counter-clockwise from the minimum corner, so segments 0 and 2 are
        // horizontal and segments 1 and 3 are vertical.
        pl.AddVertexAt(0, topLeft, 0, 0, 0);
        pl.AddVertexAt(1, new Point2d(bottomRight.X, topLeft.Y), 0, 0, 0);
        pl.AddVertexAt(2, bottomRight, 0, 0, 0);
        pl.AddVertexAt(3, new Point2d(topLeft.X, bottomRight.Y), 0, 0, 0);
        pl.Closed = true;

        if (IsPolylineBeam(pl))
        {
            // Parameter index + 0.5 is the midpoint of the short side and 2 + index + 0.5 the
            // midpoint of the opposite side; for corners (0,0) and (1200,300), index is 1, giving
            // endpoints (1200,150) and (0,150) and width 300.
            int index = pl.GetLineSegmentAt(0).Length < pl.GetLineSegmentAt(1).Length ? 0 : 1;  //Index of the shorter side of the rectangle
            double length = pl.GetLineSegmentAt(index).Length;
            Point3d minp = pl.GetPointAtParameter(index + 0.5);   //Determine the midpoint of the shorter side of the rectangle.
            Point3d maxp = pl.GetPointAtParameter(2 + index + 0.5);
            Polyline retPl = new Polyline();    //Create new polyline with dynamicly
            retPl.AddVertexAt(0, minp.Convert2d(), 0, 0, 0);
            retPl.AddVertexAt(1, maxp.Convert2d(), 0, 0, 0);
            retPl.ConstantWidth = (double)length;
            type = ObstructionType.Beam;
            return retPl;
        }
        else
        {
            // A rectangle that fails IsPolylineBeam is returned unchanged as a closed outline
            // typed as a wall.
            type = ObstructionType.Wall;
            return pl;
        }
    }
}
