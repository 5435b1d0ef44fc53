using System.Globalization;
using System.Text.RegularExpressions;
using sprinklerArrange;
using Xunit;

namespace NSV.Tests;

/// <summary>017_sprinklerArrange: NSLG lists the sprinkler grids of a room and draws the one chosen.</summary>
public class SprinklerArrangeTests
{
    // A 10 m x 7 m room and a pendent head (scale 2, K factor K8.0) to copy, beside it.
    private const string Room = """
        BLOCK "Pendent" origin=0,0,0
          CIRCLE layer="0" center=0,0,0 radius=50
          ATTDEF layer="0" text="K5.6" at=60,0,0 height=25 rotation=0 tag="K" prompt="K factor"
        ENDBLOCK
        LWPOLYLINE #A1 layer="0" closed v=0,0 v=10000,0 v=10000,7000 v=0,7000
        INSERT #B1 layer="0" block="Pendent" at=-2000,0,0 rotation=0 scale=2,2,2
          ATTRIB #B2 layer="0" text="K8.0" at=-1880,0,0 height=50 rotation=0 tag="K"
        """;

    [Fact]
    public void NslgListsGridsWithinTheLimitsAndDrawsTheChosenInPlaceOfThePreviousOne()
    {
        // Standard spray, 4.6 m spacing and 12.1 m² coverage; option 1 is drawn, then option 2 in its place.
        var output = HostSession.Run("DIALOG click okButton\nDIALOG click closeButton\nDUMP\nNSLG\n0,0\n10000,7000\n-2000,0\n" +
            "DIALOG unitComboBox Meters\nDIALOG typeComboBox Standard\nDIALOG spacingComboBox 4.6\nDIALOG coverageComboBox 12.1\n" +
            "DIALOG click okButton\n1\n2\n\nDUMP\n", Room);

        var options = Regex.Matches(output, @"\n(\d+): (\d+) x (\d+) = \d+ sprinklers, spacing ([\d.]+) x ([\d.]+), coverage ([\d.]+), from walls ([\d.]+) x ([\d.]+)")
            .Cast<Match>().Select(m => m.Groups.Cast<Group>().Skip(2).Select(g => double.Parse(g.Value, CultureInfo.InvariantCulture)).ToArray()).ToList();
        // The X and Y searches find 3 x 2 at 3333.33 x 3500 both (listed once); the rounded search steps down by 0.1 m.
        Assert.True(options.Count > 10, output);
        Assert.Single(options, o => o[0] == 3 && o[1] == 2 && o[2] == 3333.33);
        Assert.Contains(options, o => o[2] == 3900 && o[3] == 3100);
        Assert.Equal(options.Count, options.Select(o => string.Join(",", o)).Distinct().Count());
        foreach (var (nx, ny, sx, sy, coverage, wx, wy) in options.Select(o => (o[0], o[1], o[2], o[3], o[4], o[5], o[6])))
        {
            Assert.InRange(sx, 1828.8, 4600);
            Assert.InRange(sy, 1828.8, 4600);
            Assert.True(coverage <= 12.1, $"{sx} x {sy}");
            Assert.Equal(10000, (nx - 1) * sx + 2 * wx, 0);
            Assert.Equal(7000, (ny - 1) * sy + 2 * wy, 0);
        }

        var dumps = output.Split(["Command: DUMP"], StringSplitOptions.None);
        Assert.DoesNotContain("layer=\"Pendents\"", dumps[1]);
        // Option 2 is 4 x 2 at 2500 x 3500 from 1250, 1750: option 1's heads (from 1666.67) are erased.
        var heads = Regex.Matches(dumps[2], @"INSERT #\w+ layer=""Pendents"" block=""Pendent"" at=([\d.]+),([\d.]+),0 rotation=0 scale=2,2,2\n\s+ATTRIB .*text=""K8.0""")
            .Cast<Match>().Select(m => (m.Groups[1].Value, m.Groups[2].Value)).ToList();
        Assert.Equal([("1250", "1750"), ("3750", "1750"), ("6250", "1750"), ("8750", "1750"),
            ("1250", "5250"), ("3750", "5250"), ("6250", "5250"), ("8750", "5250")], heads);
        Assert.Equal(9, Regex.Matches(dumps[2], "INSERT ").Count);
        Assert.Contains("kind=aligned p1=1250,1750,0 p2=3750,1750,0 dimline=2500,1750,0 text=\"2500\"", dumps[2]);
        Assert.Contains("kind=aligned p1=1250,1750,0 p2=1250,5250,0 dimline=1250,3500,0 text=\"3500\"", dumps[2]);
        Assert.Equal(2, Regex.Matches(dumps[2], "DIMENSION ").Count);
    }

    [Fact]
    public void ThreeEqualOptionsLeaveTheFirst()
    {
        LayoutOptions Grid(double x, double y, int n) => new() { sprDistInXAxis = x, sprDistinYAxis = y, TotalSprinklers = n };
        var first = Grid(3000, 3500, 6);
        var other = Grid(2500, 3500, 8);
        var options = new List<LayoutOptions> { first, Grid(3000, 3500, 6), other, Grid(3000, 3500, 6) };

        var left = new RemoveDuplicateOptions(options).Options;

        Assert.Equal([first, other], left);
    }
}
