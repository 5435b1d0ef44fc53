using System.Globalization;
using System.Text.RegularExpressions;
using Xunit;

namespace NSV.Tests;

/// <summary>019_DesignAssistant: NSL places pendent and sidewall sprinklers with their coverage, NPC draws
/// coverage areas, NSIT snaps pendents to tile centres; the small-room rule and the wall shadow they rest on;
/// CheckNSL, NSHR, NCP and DeleteNSVObjects check a placed layout.</summary>
public class DesignAssistantTests
{
    private const string Layers = """
        LAYER "BRAVOTRAWall" color=1
        LAYER "BRAVOTRASoffit" color=3
        REGAPP "Layout App"

        """;

    /// <summary>A drawing with pendents placed holds their block, as NSL leaves it there.</summary>
    private const string PendentBlock = """
        BLOCK "NSVPENDENTTEMPSPRINKLER" origin=0,0,0
          CIRCLE #B1 layer="0" center=0,0,0 radius=75
        ENDBLOCK

        """;

    private const string Room = Layers + """LWPOLYLINE #10 layer="BRAVOTRAWall" closed v=0,0 v=12000,0 v=12000,9000 v=0,9000""" + "\n";

    /// <summary>The layout form's answers: metric NFPA 13 (2019), residential 4.9 x 4.9; the blocks are the form's own.</summary>
    private static string Form(string type = "rdnResidential", string spacing = "4.9 x 4.9", string coverage = null, string maxShadow = "1") =>
        $"DIALOG rdnMetric true\nDIALOG rdnNFPA13 true\nDIALOG edition 2019\nDIALOG {type} true\nDIALOG pendentSpacing {spacing}\n" +
        (coverage == null ? "" : $"DIALOG pendentCoverage {coverage}\n") +
        "DIALOG sideWallSpacing 4.9 x 4.9\nDIALOG txtCeilingHeight 3000\nDIALOG txtSoffitHeight 2600\n" +
        $"DIALOG txtBlockScale 1\nDIALOG txtMaxShadow {maxShadow}\nDIALOG txtDimStyle Standard\n";

    /// <summary>A residential pendent as NSL places it, with its "Layout App" XData.</summary>
    private static string Pendent(string handle, string at) =>
        $"""INSERT #{handle} layer="BRAVOTRALayout" block="NSVPENDENTTEMPSPRINKLER" at={at},0 rotation=0 scale=1,1,1 xapp="Layout App" x1000="rotation:0" """ +
        """x1000="type:Residential" x1000="orientation:Pendent" x1000="deflector:3000" x1000="coverage:" x1000="spacing:4.9 x 4.9" x1000="undersoffit:False" """ + "\n";

    /// <summary>Runs the commands after closing the licence forms shown on load, and returns what DUMP printed; no form
    /// may let an exception out.</summary>
    private static string Run(string drawing, string session)
    {
        var output = HostSession.Run("DIALOG click okButton\nDIALOG click closeButton\n" + session + "DUMP\n", drawing);
        int dump = output.LastIndexOf("Command: DUMP", StringComparison.Ordinal);
        Assert.True(dump >= 0, output);
        Assert.DoesNotContain("Unhandled exception", output);
        return output.Substring(dump);
    }

    private static List<string> Lines(string dump, string kind) =>
        dump.Split('\n').Where(l => l.StartsWith(kind + " ", StringComparison.Ordinal)).ToList();

    private static double Area(string hatch) =>
        double.Parse(Regex.Match(hatch, @" area=([-0-9.E]+)").Groups[1].Value, CultureInfo.InvariantCulture);

    // Heights are read in feet; the dashed form 10'-6" is 10 ft 6 in as well.
    [Theory]
    [InlineData("10' 6\"", 10.5)]
    [InlineData("10'-6\"", 10.5)]
    public void CeilingPocketFormReadsAFeetAndInchHeight(string height, double feet) =>
        Assert.Equal(feet, Design_Assistant.CeilingPocketForm.ConvertToFeet(height));

    [Fact]
    public void NslPlacesAPendentAndASidewallInARoomWithASoffit()
    {
        var drawing = Room + """LWPOLYLINE #11 layer="BRAVOTRASoffit" v=0,1500 v=12000,1500 xapp="Layout App" x1000="smaller area" """ + "\n";
        // The room is picked inside; no soffit is drawn; the pendent moves freely and is placed; "S" shows the
        // form again for a sidewall, put on the right wall; Esc at the next wall prompt ends the command.
        var dump = Run(drawing, "NSL\n" + Form() + "DIALOG rdnPendent true\nDIALOG click btnInsert\n6000,5000\n\nFree\n4000,5000\nFree\nS\n" +
            Form() + "DIALOG rdnSideWall true\nDIALOG click btnInsert\n12000,6000\n12000,6000\n*Cancel*\n");

        var inserts = Lines(dump, "INSERT");
        Assert.Equal(2, inserts.Count);
        Assert.Contains("block=\"NSVPENDENTTEMPSPRINKLER\" at=4000,5000,0 rotation=0", inserts[0]);
        Assert.Contains("layer=\"BRAVOTRALayout\"", inserts[0]);
        Assert.Contains("xapp=\"Layout App\" x1000=\"rotation:0\"", inserts[0]);
        Assert.Contains("x1000=\"spacing:4.9 x 4.9\" x1000=\"undersoffit:False\"", inserts[0]);
        Assert.Contains("tag=\"Make\"", dump);
        // The sidewall sits on the right wall, turned a quarter to face into the room.
        Assert.Contains("block=\"NSVSIDETEMPSPRINKLER\" at=12000,6000,0 rotation=1.5707963268", inserts[1]);
        Assert.Contains("x1000=\"orientation:Sidewall\"", inserts[1]);

        var hatches = Lines(dump, "HATCH");
        Assert.Equal(2, hatches.Count);
        Assert.All(hatches, h => Assert.Contains("layer=\"BRAVOTRALayout\" color=150", h));
        Assert.Contains("loop=1550,2550;1550,7450;6450,7450;6450,2550", hatches[0]);
        // The sidewall's coverage reaches 4900 into the room from the wall, 4900 wide.
        Assert.Contains("loop=12000,8450;12000,6000;12000,3550;7100,3550;7100,8450", hatches[1]);
        Assert.Equal(4900 * 4900, Area(hatches[1]), 0);
    }

    [Fact]
    public void NpcDrawsACoverageAreaWithTheWallLineWeight()
    {
        // A new user's form: residential 3.6 x 3.6 and the temporary pendent.
        var output = HostSession.Run("DIALOG click okButton\nDIALOG click closeButton\nNPC\n" +
            "DIALOG chkUseLineWeight true\nDIALOG lineWeight LineWeight050\nDIALOG click btnInsert\n6000,4500\n3000,3000\n*Cancel*\nDUMP ALL\n", Room);

        Assert.Contains("LAYER \"BRAVOTRAWall\" color=1 lineweight=50", output);
        Assert.Contains("HATCH", output);
        Assert.Contains("area=12960000 loop=1200,1200;1200,4800;4800,4800;4800,1200", output);
        Assert.Contains("block=\"NSVPENDENTTEMPSPRINKLER\" at=3000,3000,0", output);
    }

    [Fact]
    public void NsitSnapsThePendentToTheNearestTileCentre()
    {
        // A 1200 tile from the corner: its centres lie at 600, 1800, 3000 ... on both axes, and the
        // template tile is erased.
        var dump = Run(Room, "NSIT\n" + Form() + "DIALOG rdnPendent true\nDIALOG click btnInsert\n6000,4500\n0,0\n1200,0\n1200,1200\n3100,2900\n*Cancel*\n");

        Assert.Contains("block=\"NSVPENDENTTEMPSPRINKLER\" at=3000,3000,0", dump);
        Assert.Single(Lines(dump, "LWPOLYLINE"));
    }

    [Fact]
    public void NsitWithATileOutsideTheRoomStillPlacesThePendent()
    {
        // No copy of a tile far outside lies in the room: no centres are found, and the template tile is erased all the same.
        var dump = Run(Room, "NSIT\n" + Form() + "DIALOG rdnPendent true\nDIALOG click btnInsert\n6000,4500\n20000,20000\n21200,20000\n21200,21200\n3100,2900\n*Cancel*\n");

        Assert.Single(Lines(dump, "INSERT"));
        Assert.Single(Lines(dump, "LWPOLYLINE"));
    }

    [Fact]
    public void SmallRoomRuleExtendsThePendentCoverageAndTurnsBlockAndCoverageTogether()
    {
        var smallRoom = Layers + """LWPOLYLINE #10 layer="BRAVOTRAWall" closed v=0,0 v=8000,0 v=8000,6000 v=0,6000""" + "\n";
        // Standard spray 4.6 / 20.9 in a 48 m² room: the rule applies and is accepted; two left turns, then the
        // head is moved and placed.
        var dump = Run(smallRoom, "NSL\n" + Form("rdnStandardSpray", "4.6", "20.9") +
            "DIALOG rdnPendent true\nDIALOG click btnInsert\n4000,3000\n\nDIALOG click btnApply\nL\nL\n3900,3000\n*Cancel*\n");

        var insert = Assert.Single(Lines(dump, "INSERT"));
        Assert.Contains("at=3900,3000,0 rotation=3.1415926536", insert);
        Assert.Contains("x1000=\"rotation:3.14159265358979\"", insert);
        // The coverage is 4600 wide and 400 longer on the side turned away (here upwards): 700 to 5700.
        var hatch = Assert.Single(Lines(dump, "HATCH"));
        var ys = Regex.Match(hatch, "loop=(.*)$").Groups[1].Value.Split(';').Select(p => double.Parse(p.Split(',')[1], CultureInfo.InvariantCulture)).ToList();
        Assert.Equal(700, ys.Min(), 3);
        Assert.Equal(5700, ys.Max(), 3);
    }

    [Fact]
    public void NslTakesFromTheCoverageOnlyTheCornerHiddenFromThePendent()
    {
        // An L-shaped room whose inner corner is at 6000,5000; the pendent at 7000,3000 (standard spray 4.6 x 4.6,
        // max shadow 0) covers 4700..9300 x 700..5300. The line of sight over the corner meets the coverage's top at
        // 5850,5300, so the triangle 6000,5000 / 6000,5300 / 5850,5300 (22500 mm²) is hidden behind the wall.
        var lRoom = Layers + """LWPOLYLINE #10 layer="BRAVOTRAWall" closed v=0,0 v=12000,0 v=12000,5000 v=6000,5000 v=6000,9000 v=0,9000""" + "\n";
        var dump = Run(lRoom, "NSL\n" + Form("rdnStandardSpray", "4.6", "20.9", "0") + "DIALOG rdnPendent true\nDIALOG click btnInsert\n3000,3000\n\n7000,3000\n*Cancel*\n");

        var hatch = Assert.Single(Lines(dump, "HATCH"));
        Assert.Contains("5850,5300;6000,5000", hatch);
        // The 4.6 m square with rounded corners, less what lies outside the room (3300 x 300) and the hidden triangle.
        Assert.Equal(20146298, Area(hatch), 0);
    }

    [Fact]
    public void CheckNslRedrawsThePlacedCoveragesAndMarksTheColdSolderingPair()
    {
        // Three residential pendents: the first two 2000 apart (within the 8 ft of cold soldering), the third 4500
        // from them. One is picked; "Select similar" takes every one of its block in the room.
        var drawing = PendentBlock + Room + Pendent("20", "3000,4500") + Pendent("21", "5000,4500") + Pendent("22", "9500,4500");
        var dump = Run(drawing, "CheckNSL\n" + Form() + "DIALOG rdnPendent true\nDIALOG click btnInsert\n20\nSelect\n");

        var hatches = Lines(dump, "HATCH");
        Assert.Equal(3, hatches.Count);
        Assert.All(hatches, h => Assert.Contains("layer=\"Debug\" color=150", h));
        Assert.Contains(hatches, h => h.Contains("loop=550,2050;550,6950;5450,6950;5450,2050"));
        Assert.Contains(hatches, h => h.Contains("loop=7050,2050;7050,6950;11950,6950;11950,2050"));
        var marked = Lines(dump, "CIRCLE").Select(c => Regex.Match(c, "center=[^ ]+").Value).OrderBy(c => c);
        Assert.Equal(["center=3000,4500,0", "center=5000,4500,0"], marked);
        Assert.Equal(2, Lines(dump, "TEXT").Count(t => t.Contains("text=\"CS\"")));
    }

    [Fact]
    public void NshrPrintsAndHatchesTheShadowBehindTheInnerCornerAndNoneInASquareRoom()
    {
        // An L-shaped room with a soffit; the pendent at 7000,3000 covers 4550..9450 x 550..5450. Over the inner corner
        // at 6000,4500 the line of sight meets the coverage's top at 5366.67,5450: the hidden triangle is 0.3 m².
        // Beside it a square room whose pendent's coverage stays inside its walls casts no shadow.
        var drawing = PendentBlock + Layers + """LWPOLYLINE #10 layer="BRAVOTRAWall" closed v=0,0 v=12000,0 v=12000,4500 v=6000,4500 v=6000,9000 v=0,9000""" + "\n" +
            """LWPOLYLINE #11 layer="BRAVOTRASoffit" v=0,1000 v=12000,1000 xapp="Layout App" x1000="smaller area" """ + "\n" + Pendent("20", "7000,3000") +
            """LWPOLYLINE #12 layer="BRAVOTRAWall" closed v=20000,0 v=30000,0 v=30000,9000 v=20000,9000""" + "\n" + Pendent("21", "25000,4500");
        var output = HostSession.Run("DIALOG click okButton\nDIALOG click closeButton\nNSHR\n" + Form() + "DIALOG click btnInsert\n20\nNSHR\n21\nDUMP\n", drawing);

        Assert.Contains("shadow area is: 0.3 m²", output);
        Assert.Contains("No shadow defined for the selected sprinkler", output);
        Assert.Contains("text=\"Shadow: 0.3 m²\" at=7000,3000,0 height=90", output);
        // The hatch is the coverage inside the room less the hidden triangle.
        var hatch = Assert.Single(Lines(output, "HATCH"));
        Assert.Contains("5366.6666666667,5450;6000,4500", hatch);
        Assert.Equal(4900 * 4900 - 3450 * 950 - 633.3333333 * 950 / 2, Area(hatch), 0);
    }

    [Fact]
    public void NcpPlacesTheTagOnlyWhereTheCeilingPocketRuleApplies()
    {
        // Standard spray, soffits 400 deep: the pocket of the 8 x 6 m room (36 m², 14.4 m³) is within the 28 m³ of
        // the rule, that of the 12 x 9 m room (90 m², 36 m³) is not. The second form finds the blocks the first saved.
        var drawing = Layers +
            """LWPOLYLINE #10 layer="BRAVOTRAWall" closed v=0,0 v=8000,0 v=8000,6000 v=0,6000""" + "\n" +
            """LWPOLYLINE #11 layer="BRAVOTRASoffit" v=0,1500 v=8000,1500 xapp="Layout App" x1000="smaller area" """ + "\n" +
            """LWPOLYLINE #12 layer="BRAVOTRAWall" closed v=10000,0 v=22000,0 v=22000,9000 v=10000,9000""" + "\n" +
            """LWPOLYLINE #13 layer="BRAVOTRASoffit" v=10000,1500 v=22000,1500 xapp="Layout App" x1000="smaller area" """ + "\n";
        const string form = "DIALOG rdnMetric true\nDIALOG rdnNFPA13 true\nDIALOG edition 2019\nDIALOG rdnStandardSpray true\n" +
            "DIALOG txtCeilingHeight 3000\nDIALOG txtSoffitHeight 2600\nDIALOG click btnInsert\n";
        var dump = Run(drawing, "NCP\n" + form + "16000,5000\n\nNCP\n" + form + "4000,4000\n\nDIALOG click btnApply\n4000,4000\n");

        var tag = Assert.Single(Lines(dump, "TEXT"));
        Assert.Contains("text=\"C.P.\" at=4000,4000,0 height=180", tag);
    }

    // NSL keeps a pendent block of one drawing; in a drawing without it, NCP's form still opens and goes on.
    [Fact]
    public void NcpOpensItsFormWhereTheSavedPendentBlockIsMissing()
    {
        var folder = HostSession.NewFolder();
        HostSession.Run("DIALOG click okButton\nDIALOG click closeButton\nNSL\n" + Form() + "DIALOG txtPendentBlock MyHead\nDIALOG rdnPendent true\nDIALOG click btnInsert\n*Cancel*\n",
            Room + "BLOCK \"MyHead\" origin=0,0,0\n  CIRCLE layer=\"0\" center=0,0,0 radius=75\nENDBLOCK\n", folder);
        var output = HostSession.Run("DIALOG click okButton\nDIALOG click closeButton\nNCP\nDIALOG click btnInsert\n*Cancel*\n", Room, folder);

        Assert.DoesNotContain("Unhandled exception", output);
        Assert.Contains("DIALOG click btnInsert\n\nPick a point inside a room", output.Replace("\r", ""));
    }

    [Fact]
    public void DeleteNsvObjectsErasesThePickedObstacleAndHidesTheOthersAgain()
    {
        var drawing = """
            LAYER "BRAVOTRAWall" color=1
            LAYER "Objects" color=4
            REGAPP "NSV_XDATA_3"
            LWPOLYLINE #10 layer="BRAVOTRAWall" closed v=0,0 v=12000,0 v=12000,9000 v=0,9000
            LWPOLYLINE #30 layer="Objects" hidden closed v=1000,1000 v=2000,1000 v=2000,2000 v=1000,2000 xapp="NSV_XDATA_3" x1000="type:Oven"
            LWPOLYLINE #31 layer="Objects" hidden closed v=5000,1000 v=6000,1000 v=6000,2000 v=5000,2000 xapp="NSV_XDATA_3" x1000="type:Oven"
            CIRCLE #32 layer="Objects" hidden center=8000,5000,0 radius=300 xapp="NSV_XDATA_3" x1000="type:CeilingFan"

            """;
        // The first obstacle is picked and Enter ends the picks.
        var dump = Run(drawing, "DeleteNSVObjects\n30\n\n");

        Assert.DoesNotContain("v=1000,1000", dump);
        Assert.Contains("LWPOLYLINE #31 layer=\"Objects\" hidden", dump);
        Assert.Contains("CIRCLE #32 layer=\"Objects\" hidden", dump);
        Assert.Empty(Lines(dump, "TEXT"));
    }
}
