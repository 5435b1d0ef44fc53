using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using GardaVik.Objects;
using PelnoFen.Enums;
using PelnoFen.Enums.BRAVOTRAObjects;
using Xunit;

namespace NSV.Tests;

/// <summary>009_DefineLayout: NLD draws a room's walls and soffits (010 TalsaNix's jigs through 011 GardaVik),
/// beams, columns and obstacle objects; 011's zones round an obstacle.</summary>
public class DefineLayoutTests
{
    // On load the licence manager refuses: its two forms are closed first. Then NLD's form, metric, walls:
    // a 10 x 7 m room drawn corner by corner and closed by the keyword.
    private const string Room = "DIALOG click okButton\nDIALOG click closeButton\nNLD\nDIALOG rdnMetric 1\nDIALOG click btnWallsAndSoffit\n" +
        "0,0\n10000,0\n10000,7000\n0,7000\nClose\n";
    // A soffit from the bottom wall to the left wall, cutting off the room's 3 x 2 m corner.
    private const string Soffit = "Add\n3000,0\n3000,2000\n0,2000\n";

    private static string Entity(string output, string layer) =>
        output.Split('\n').SingleOrDefault(l => l.Contains($"layer=\"{layer}\""));

    [Fact]
    public void NldDrawsWallsSoffitBeamColumnAndObjectsUntilEsc()
    {
        var output = HostSession.Run(Room + Soffit + "Yes\nNext\n" +
            // The wall prompt's "Show form": beams, then columns, then objects from the form.
            "Show\nDIALOG click btnDrawBeams\n5000,1000\n5000,6000\n300\n600\n" +
            "Show\nDIALOG click btnDrawColumn\n8000,5000\n8400,5400\n" +
            "Show\nDIALOG click btnSelectObjects\n5000,5000\n" +
            "DIALOG Wattage_Numeric 100\nDIALOG click btnDraw\n2000,5000\n2300,5000\n" +
            "DIALOG rdn_Joist 1\nDIALOG click btnDraw\nLine\n1000,6000\n4000,6000\n200\nDIALOG key Escape\n" +
            // Esc at the next beam's first point ends the command.
            "DIALOG click btnDrawBeams\n*Cancel*\nDUMP\n");

        Assert.DoesNotContain("Unhandled exception", output);
        Assert.Contains("*Cancel*\n\nCould not add beam!Command: DUMP", output.Replace("\r", ""));
        Assert.Contains("LWPOLYLINE #21 layer=\"BRAVOTRAWall\" closed v=0,0 v=10000,0 v=10000,7000 v=0,7000", output);
        Assert.Contains("layer=\"BRAVOTRASoffit\" v=3000,0 v=3000,2000 v=0,2000 xapp=\"Layout App\" x1000=\"smaller area\"", output);
        Assert.Contains("layer=\"Beam\" alpha=70 width=300 v=5000,1000 v=5000,6000 xapp=\"BeamRuleApp\" x1000=\"width:300\" x1000=\"depth:600\"", output);
        Assert.Contains("layer=\"Column\" alpha=70 closed width=13 v=8000,5000 v=8400,5000 v=8400,5400 v=8000,5400 xapp=\"BeamRuleApp\" x1000=\"type:Column\"", output);

        // Obstacles are hidden on Objects, typed in NSV_XDATA_3 as the object collection reads them back.
        var objects = output.Split('\n').Where(l => l.Contains("layer=\"Objects\" hidden")).ToList();
        Assert.Equal(2, objects.Count);
        Assert.Contains("CIRCLE", objects[0]);
        Assert.Contains("center=2000,5000,0 radius=300 xapp=\"NSV_XDATA_3\"", objects[0]);
        Assert.Contains("v=999.9,5899.9 v=4000.1,5899.9 v=4000.1,6100.1 v=999.9,6100.1 xapp=\"NSV_XDATA_3\"", objects[1]);
        ObjectType TypeOf(string line) => (ObjectType)Enum.Parse(typeof(ObjectType), line.Split(["type:"], 2, StringSplitOptions.None)[1].Split('"')[0]);
        Assert.Equal(ObjectType.LOW_WATTAGE_MED_EXHAUST, TypeOf(objects[0]));
        Assert.Equal(ObjectType.TEE_JOIST, TypeOf(objects[1]));
    }

    // "Accept soffit?" shows the smaller side first; Invert offers the other side; the choice is kept on the soffit.
    // No erases the soffit and the command asks for the next step. A soffit inside the room is closed by the keyword.
    [Theory]
    [InlineData(Soffit, "Yes", "v=3000,0 v=3000,2000 v=0,2000 xapp=\"Layout App\" x1000=\"smaller area\"")]
    [InlineData(Soffit, "Invert\nYes", "v=3000,0 v=3000,2000 v=0,2000 xapp=\"Layout App\" x1000=\"larger area\"")]
    [InlineData(Soffit, "No", null)]
    [InlineData("Add\n4000,3000\n6000,3000\n6000,5000\n4000,5000\nClose\n", "Yes",
        "closed v=4000,3000 v=6000,3000 v=6000,5000 v=4000,5000 xapp=\"Layout App\" x1000=\"smaller area\"")]
    public void TheSoffitSideChosenIsKeptOnTheSoffit(string soffit, string answers, string kept)
    {
        var output = HostSession.Run(Room + soffit + answers + "\n*Cancel*\nDUMP\n").Replace("\r", "");

        Assert.DoesNotContain("Unhandled exception", output);
        Assert.DoesNotContain("error while defining which side is soffit", output);
        Assert.Contains(answers.Split('\n').Last() + "\n\nChoose option", output);
        // The hatch shown while asking is gone.
        Assert.DoesNotContain("HATCH", output.Substring(output.IndexOf("Command: DUMP")));
        if (kept == null) Assert.Null(Entity(output, "BRAVOTRASoffit"));
        else Assert.EndsWith(kept, Entity(output, "BRAVOTRASoffit"));
    }

    // The room is drawn from a point of its bottom wall, and the soffit ends at that first vertex.
    [Fact]
    public void ASoffitEndingAtTheWallsFirstVertexIsKept()
    {
        var output = HostSession.Run(Room.Replace("0,0\n10000,0\n10000,7000\n0,7000\n", "3000,0\n10000,0\n10000,7000\n0,7000\n0,0\n") +
            "Add\n0,2000\n3000,2000\n3000,0\nYes\n\n*Cancel*\nDUMP\n").Replace("\r", "");

        Assert.DoesNotContain("Define Layout Error", output);
        Assert.EndsWith("v=0,2000 v=3000,2000 v=3000,0 xapp=\"Layout App\" x1000=\"smaller area\"", Entity(output, "BRAVOTRASoffit"));
    }

    // Esc at a rectangle's first corner ends with no wall: the point picked next is no second corner.
    [Fact]
    public void EscAtARectanglesFirstCornerDrawsNoWall()
    {
        var output = HostSession.Run("DIALOG click okButton\nDIALOG click closeButton\nNLD\nDIALOG rdnMetric 1\nDIALOG click btnWallsAndSoffit\n" +
            "Rectangle\n*Cancel*\n10000,7000\n*Cancel*\nDUMP\n");

        Assert.Contains("Command: DUMP", output);
        Assert.Null(Entity(output, "BRAVOTRAWall"));
    }

    // Select similar on a picked column block finds its references on locked layers too.
    [Fact]
    public void SimilarColumnBlocksOnALockedLayerAreDrawnAsColumns()
    {
        const string drawing = """
            LAYER "Structure" locked
            BLOCK "Col" origin=0,0,0
              LWPOLYLINE layer="0" closed v=-200,-200 v=200,-200 v=200,200 v=-200,200
            ENDBLOCK
            INSERT #C1 layer="0" block="Col" at=3000,3000,0
            INSERT #C2 layer="Structure" block="Col" at=6000,3000,0
            """;
        var output = HostSession.Run("DIALOG click okButton\nDIALOG click closeButton\nNLD\nDIALOG rdnMetric 1\nDIALOG click btnWallsAndSoffit\n" +
            "Rectangle\n0,0\n10000,7000\nNext\nShow\nDIALOG click btnSelectColumn\n3200,3000\nDIALOG click buttonConfirm\nYes\n*Cancel*\nDUMP\n", drawing);

        Assert.DoesNotContain("eOnLockedLayer", output);
        Assert.Contains("layer=\"Column\" alpha=70 closed width=13 v=2800,2800 v=3200,2800 v=3200,3200 v=2800,3200", output);
        Assert.Contains("layer=\"Column\" alpha=70 closed width=13 v=5800,2800 v=6200,2800 v=6200,3200 v=5800,3200", output);
    }

    // A room without soffits drawn as a rectangle, and the object form's rectangular ceiling diffuser about to be drawn.
    private const string Diffuser = "DIALOG click okButton\nDIALOG click closeButton\nNLD\nDIALOG rdnMetric 1\nDIALOG click btnWallsAndSoffit\n" +
        "Rectangle\n0,0\n10000,7000\nNext\nShow\nDIALOG click btnSelectObjects\n2000,2000\nDIALOG rdnDefuser 1\nDIALOG rdnRectangular 1\nDIALOG click btnDraw\n";

    // A ceiling diffuser drawn 1 mm off the wall of a room without soffits is moved onto the wall.
    [Fact]
    public void ADiffuserByTheWallOfARoomWithoutSoffitsSnapsToIt()
    {
        var output = HostSession.Run(Diffuser + "1,100\n600,700\nDIALOG close\nDIALOG key Escape\nDUMP\n");

        Assert.Contains("layer=\"BRAVOTRAWall\" closed v=0,0 v=10000,0 v=10000,7000 v=0,7000", output);
        Assert.Contains("layer=\"Objects\" hidden lineweight=60 closed v=0,100 v=599,100 v=599,700 v=0,700 xapp=\"NSV_XDATA_3\"", output);
    }

    // One away from the walls is drawn where picked, once the message that it is on no wall is answered.
    [Fact]
    public void ADiffuserAwayFromTheWallsIsDrawnAfterTheMessage()
    {
        var output = HostSession.Run(Diffuser + "3000,3000\n3600,3600\nDIALOG close\nDIALOG key Escape\nDUMP\n");

        Assert.Contains("not located on any defined wall or soffit", output);
        Assert.Contains("layer=\"Objects\" hidden lineweight=60 closed v=2999.9,2999.9 v=3600.1,2999.9 v=3600.1,3600.1 v=2999.9,3600.1", output);
    }

    // Esc at the ceiling fan's centre, or a thickness that is no number, brings the form back (or keeps it), and
    // the next object is drawn from it.
    [Theory]
    [InlineData("DIALOG rdnCeilingFan 1\nDIALOG click btnDraw\n*Cancel*\n")]
    [InlineData("DIALOG thickness_txtBox 2a\nDIALOG click btnDraw\nDIALOG thickness_txtBox 0\n")]
    public void TheObjectFormComesBackAfterACancelledCeilingFanOrAThicknessThatIsNoNumber(string failedDraw)
    {
        var output = HostSession.Run(Diffuser.Replace("DIALOG rdnDefuser", failedDraw + "DIALOG rdnDefuser") +
            "3000,3000\n3600,3600\nDIALOG close\nDIALOG key Escape\nDUMP\n");

        Assert.DoesNotContain("Unhandled exception", output);
        Assert.Contains("layer=\"Objects\" hidden lineweight=60 closed v=2999.9,2999.9 v=3600.1,2999.9 v=3600.1,3600.1 v=2999.9,3600.1", output);
    }

    // A low-wattage light of radius 300 mm: restricted within 75 mm of it, intermediate within 150 mm.
    [Fact]
    public void ACircularObjectsZonesAreRingsRoundIt()
    {
        if (Application.DocumentManager.MdiActiveDocument == null) Application.DocumentManager.Add(null);
        var light = new Circle(new Point3d(2000, 5000, 0), Vector3d.ZAxis, 300);

        var zone = new Zone(Unit.Metric, ObjectType.LOW_WATTAGE_MED_EXHAUST, light, StandardEdition.Year2022, StandardName.NFPA13);

        Assert.Equal(Math.PI * 375 * 375, zone.RestrictedRegion.Area, Math.PI * 375 * 375 * 0.005);
        Assert.Equal(Math.PI * 450 * 450, zone.IntermediateRegion.Area, Math.PI * 450 * 450 * 0.005);
        Assert.NotNull(zone.RestrictedHatch);
    }

    // A wall-mounted diffuser 600 x 200 mm on the room's bottom wall. Its trapezoid runs a base beyond each end
    // along the wall and a height further into the room: (600 + 2 base) x 200 + (600 + base) x height.
    // Restricted: base 300, height 450; intermediate: base 600, height 900; both within the room.
    [Fact]
    public void AWallMountedObjectsZonesAreTrapezoidsAlongTheWall()
    {
        if (Application.DocumentManager.MdiActiveDocument == null) Application.DocumentManager.Add(null);
        var wall = Rectangle(0, 0, 10000, 7000);
        var diffuser = Rectangle(5000, 0, 5600, 200);

        var zone = new Zone(Unit.Metric, ObjectType.DEFUSER_RECTANGULAR_WALL, diffuser, StandardEdition.Year2022, StandardName.NFPA13, wall, []);

        Assert.Equal(1200 * 200 + 900 * 450, zone.RestrictedRegion.Area, 1);
        Assert.Equal(1800 * 200 + 1200 * 900, zone.IntermediateRegion.Area, 1);
        var extents = zone.RestrictedRegion.GeometricExtents;
        Assert.Equal(new Point3d(4700, 0, 0), extents.MinPoint);
        Assert.Equal(new Point3d(5900, 650, 0), extents.MaxPoint);
    }

    private static Polyline Rectangle(double x1, double y1, double x2, double y2)
    {
        var pl = new Polyline();
        pl.AddVertexAt(0, new Point2d(x1, y1), 0, 0, 0);
        pl.AddVertexAt(1, new Point2d(x2, y1), 0, 0, 0);
        pl.AddVertexAt(2, new Point2d(x2, y2), 0, 0, 0);
        pl.AddVertexAt(3, new Point2d(x1, y2), 0, 0, 0);
        pl.Closed = true;
        return pl;
    }
}
