using System.Globalization;
using Xunit;

namespace NSV.Tests;

/// <summary>018_SprinklerCoverage: NAC (each sprinkler's actual coverage in a room), ToggleACA (one group of its
/// results shown or hidden) and NTSC (the coverage hatches of the layout shown or hidden).</summary>
public class SprinklerCoverageTests
{
    // The licence manager refuses on load: its two forms are closed first.
    private const string LicenceForms = "DIALOG click okButton\nDIALOG click closeButton\n";

    // A 9 m by 8 m room on the wall layer with four pendent heads: their shares meet at x = 4250 and y = 4000.
    private const string Room = """
        LAYER "BRAVOTRAWall"
        LAYER "Sprinklers"
        BLOCK "Pendent" origin=0,0,0
          CIRCLE layer="0" center=0,0,0 radius=75
        ENDBLOCK
        LWPOLYLINE #A0 layer="BRAVOTRAWall" closed v=0,0 v=9000,0 v=9000,8000 v=0,8000
        INSERT #A1 layer="Sprinklers" block="Pendent" at=2000,2000,0
        INSERT #A2 layer="Sprinklers" block="Pendent" at=6500,2000,0
        INSERT #A3 layer="Sprinklers" block="Pendent" at=2000,6000,0
        INSERT #A4 layer="Sprinklers" block="Pendent" at=6500,6000,0
        """;

    /// <summary>NAC with standard spray heads at 4.6 m spacing and 20.9 m² coverage, the share, box and text
    /// shown or not, on the picked sprinkler.</summary>
    private static string Nac(bool show, string pick) => LicenceForms + $"""
        NAC
        DIALOG rbMetric
        DIALOG cbSprinklerType Standard
        DIALOG cbSpacing 4.6
        DIALOG cbCoverage 20.9
        DIALOG chkUseLineWeight 0
        DIALOG chkMergeHatches 0
        DIALOG chkShowShare {(show ? 1 : 0)}
        DIALOG chkShowBoundingBox {(show ? 1 : 0)}
        DIALOG chkShowSxL {(show ? 1 : 0)}
        DIALOG click btnOk
        {pick}

        """;

    /// <summary>The lines of each DUMP in the output, one array a DUMP.</summary>
    private static string[][] Dumps(string output) =>
        output.Split(["Command: DUMP"], StringSplitOptions.None).Skip(1).Select(d => d.Split('\n').TakeWhile(l => !l.StartsWith("Command:")).ToArray()).ToArray();
    private static string[] Tagged(string[] dump, string type) => dump.Where(l => l.Contains($"x1000=\"type:{type}\"")).ToArray();
    private static bool Hidden(string line) => line.Contains(" hidden ");
    private static double Area(string hatch) => double.Parse(hatch.Split(' ').First(w => w.StartsWith("area=")).Substring(5), CultureInfo.InvariantCulture);

    [Fact]
    public void NacDrawsEachSprinklersShareBoxCoveredAreaAndText()
    {
        var dump = Dumps(HostSession.Run(Nac(true, "A1") + "DUMP ALL\n", Room)).Single();

        // The left heads' shares (4250 x 4000) fit a centred 4500 x 4000 box, within 4.6 m and 20.9 m²: covered.
        // The right heads' (4750 x 4000) need a 5000 mm side: not covered, their shares stay red.
        var shares = Tagged(dump, "ActualArea");
        Assert.Equal([17000000, 17000000, 19000000, 19000000], shares.Select(Area).OrderBy(a => a));
        Assert.All(shares.Where(s => Area(s) == 17000000), s => Assert.Contains("color=150", s));
        Assert.All(shares.Where(s => Area(s) == 19000000), s => Assert.Contains("color=240", s));
        Assert.Equal([18000000, 18000000], Tagged(dump, "CoveredHatch").Select(Area));
        Assert.Equal(4, Tagged(dump, "BBox").Length);
        var texts = Tagged(dump, "info");
        Assert.Equal(2, texts.Count(t => t.Contains("text=\"S = 4000 mm \\\\PL = 4500 mm\\\\PA = 18 m²\"")));
        Assert.Equal(2, texts.Count(t => t.Contains("text=\"S = 4000 mm \\\\PL = 5000 mm\\\\PA = 20 m²\"")));
        Assert.Contains(texts, t => t.Contains("at=2000,1850,0"));

        // Everything was asked for, so nothing is left hidden; every head carries its spacing and coverage, and
        // the layers that NAC turned off while it worked are on again.
        Assert.DoesNotContain(dump, l => l.Contains("FindACA") && Hidden(l));
        Assert.Equal(4, dump.Count(l => l.StartsWith("INSERT") && l.Contains("x1000=\"spacing:4600\" x1000=\"coverage:20900000\"")));
        Assert.DoesNotContain(dump, l => l.StartsWith("LAYER") && l.Contains(" off"));
    }

    [Fact]
    public void ToggleAcaShowsAndHidesOneGroup()
    {
        var dumps = Dumps(HostSession.Run(Nac(false, "A1") + "ToggleACA\nBounding\nDUMP\nToggleACA\nB\nDUMP\n", Room));

        Assert.All(Tagged(dumps[0], "BBox"), b => Assert.False(Hidden(b)));
        Assert.All(Tagged(dumps[0], "ActualArea").Concat(Tagged(dumps[0], "info")), e => Assert.True(Hidden(e)));
        Assert.All(Tagged(dumps[0], "CoveredHatch"), h => Assert.False(Hidden(h)));
        Assert.All(Tagged(dumps[1], "BBox"), b => Assert.True(Hidden(b)));
        Assert.Equal(4, Tagged(dumps[1], "BBox").Length);
    }

    [Fact]
    public void NtscHidesTheLayoutHatchesWhenAnyIsShownAndShowsThemWhenAllAreHidden()
    {
        const string drawing = """
            LAYER "BRAVOTRALayout"
            LAYER "BRAVOTRAResults"
            HATCH #B1 layer="BRAVOTRALayout" color=150 pattern="Solid" loop=0,0;4000,0;4000,4000;0,4000
            HATCH #B2 layer="BRAVOTRALayout" color=150 hidden pattern="Solid" loop=4000,0;8000,0;8000,4000;4000,4000
            HATCH #B3 layer="BRAVOTRAResults" color=240 pattern="Solid" loop=0,4000;4000,4000;4000,8000;0,8000
            """;
        var dumps = Dumps(HostSession.Run(LicenceForms + "NTSC\nDUMP\nNTSC\nDUMP\n", drawing));

        Assert.All(dumps[0].Where(l => l.Contains("BRAVOTRALayout")), h => Assert.True(Hidden(h)));
        Assert.All(dumps[1].Where(l => l.Contains("BRAVOTRALayout")), h => Assert.False(Hidden(h)));
        Assert.All(dumps.Select(d => d.Single(l => l.StartsWith("HATCH #B3"))), h => Assert.False(Hidden(h)));
    }

    [Fact]
    public void TheBisectorMeetsASlantedWall()
    {
        // The bisector between the heads ends on the slanted wall: the two shares part the 54 m² room.
        const string slanted = """
            LAYER "BRAVOTRAWall"
            BLOCK "Pendent" origin=0,0,0
              CIRCLE layer="0" center=0,0,0 radius=75
            ENDBLOCK
            LWPOLYLINE #A0 layer="BRAVOTRAWall" closed v=0,0 v=9000,0 v=9000,5000 v=0,7000
            INSERT #A1 layer="0" block="Pendent" at=6700,2100,0
            INSERT #A2 layer="0" block="Pendent" at=3000,5000,0
            """;
        var dump = Dumps(HostSession.Run(Nac(false, "A1") + "DUMP\n", slanted)).Single();

        Assert.Equal([25724217, 28275783], Tagged(dump, "ActualArea").Select(h => Math.Round(Area(h))).OrderBy(a => a));
    }

    [Fact]
    public void ASprinklersShareEndsHalfwayToEachNeighbour()
    {
        // Heads at x = 2000, 6000 and 9000 in a 12 m by 4 m room: the middle one's share runs from 4000 to 7500,
        // and its box, centred on it, reaches the farther side: 4000 x 4000.
        const string row = """
            LAYER "BRAVOTRAWall"
            BLOCK "Pendent" origin=0,0,0
              CIRCLE layer="0" center=0,0,0 radius=75
            ENDBLOCK
            LWPOLYLINE #A0 layer="BRAVOTRAWall" closed v=0,0 v=12000,0 v=12000,4000 v=0,4000
            INSERT #A1 layer="0" block="Pendent" at=2000,2000,0
            INSERT #A2 layer="0" block="Pendent" at=6000,2000,0
            INSERT #A3 layer="0" block="Pendent" at=9000,2000,0
            """;
        var dump = Dumps(HostSession.Run(Nac(true, "A2") + "DUMP\n", row)).Single();

        var share = Tagged(dump, "ActualArea").Single(h => Area(h) == 14000000);
        var xs = share.Split(' ').First(w => w.StartsWith("loop=")).Substring(5).Split(';').Select(p => p.Split(',')[0]).Distinct().OrderBy(x => x);
        Assert.Equal(["4000", "7500"], xs);
        Assert.Contains(Tagged(dump, "info"), t => t.Contains("PA = 16 m²") && t.Contains("at=6000,1850,0"));
    }
}
