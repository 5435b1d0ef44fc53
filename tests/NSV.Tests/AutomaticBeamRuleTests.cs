using System.Globalization;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using ShadowCalculator;
using Xunit;

namespace NSV.Tests;

/// <summary>002_AutomaticBeamRule: NBC places pendent sprinklers whose coverage the beams and columns
/// shadow, BeamSpec reports a beam, CheckNBC redraws a placed sprinkler's coverage; 016's shadows.</summary>
public class AutomaticBeamRuleTests
{
    // A 10 x 7 m room; a beam 800 wide and 600 deep down its middle (x = 5000), drawn 300 wide; a
    // 400 mm column near the right wall; a light as NLD leaves it (hidden, on Objects), which casts no
    // shadow here; the sprinkler block.
    private const string Drawing =
        "LAYER \"BRAVOTRAWall\"\nLAYER \"Beam\"\nLAYER \"Column\"\nLAYER \"Objects\"\nREGAPP \"BeamRuleApp\"\nREGAPP \"NSV_XDATA_3\"\n" +
        "BLOCK \"SPK\" origin=0,0,0\n  CIRCLE #100 layer=\"0\" center=0,0,0 radius=100\nENDBLOCK\n" +
        "LWPOLYLINE #20 layer=\"BRAVOTRAWall\" closed v=0,0 v=10000,0 v=10000,7000 v=0,7000\n" +
        "LWPOLYLINE #21 layer=\"Beam\" width=300 v=5000,0 v=5000,7000 xapp=\"BeamRuleApp\" x1000=\"type:StandardBeam\" x1000=\"width:800\" x1000=\"depth:600\"\n" +
        "LWPOLYLINE #22 layer=\"Column\" closed v=8000,5000 v=8400,5000 v=8400,5400 v=8000,5400 xapp=\"BeamRuleApp\" x1000=\"type:Column\"\n" +
        "CIRCLE #23 layer=\"Objects\" hidden center=2000,5000,0 radius=300 xapp=\"NSV_XDATA_3\" x1000=\"type:LOW_WATTAGE_MED_EXHAUST\" x1000=\"ToCeiling:100\" x1000=\"Thickness:100\"\n";

    // The licence forms shown on load are closed first. Standard spray, 4.6 m spacing, 20.9 m²; the
    // deflector 100 mm below the ceiling.
    private static string Form(string command) =>
        "DIALOG click okButton\nDIALOG click closeButton\n" + command + "\nDIALOG rbMetric 1\nDIALOG cmbStandard NFPA13\n" +
        "DIALOG cmbEdition 2022\nDIALOG cmbSprinklerType Standard Spray\nDIALOG cmbSpacing 4.6\nDIALOG cmbCoverage 20.9\n" +
        "DIALOG txtCeilingHeight 3000\nDIALOG txtDeflectorHeight 2900\nDIALOG txtMaxDeflector 600\nDIALOG txtBlockName SPK\n" +
        "DIALOG txtScale 1\nDIALOG click btnOK\n";

    private static List<string> Lines(string output, string kind) =>
        output.Replace("\r", "").Split('\n').Where(l => l.StartsWith(kind + " #")).ToList();

    private static double Area(string hatch) =>
        double.Parse(hatch.Split(["area="], 2, StringSplitOptions.None)[1].Split(' ')[0], CultureInfo.InvariantCulture);

    private static List<Point2d> Loop(string hatch) =>
        hatch.Split(["loop="], StringSplitOptions.None).Skip(1).SelectMany(l => l.Split(' ')[0].Split(';'))
            .Select(p => p.Split(',').Select(v => double.Parse(v, CultureInfo.InvariantCulture)).ToArray())
            .Select(v => new Point2d(v[0], v[1])).ToList();

    // One sprinkler clear of the beam (its coverage stops 200 short of the beam's face, and the face is
    // further than the beam's A of 1800), one 1400 from the face: its coverage loses what lies beyond
    // the beam's centre line, and the wedge behind the column.
    [Fact]
    public void NbcPlacesASprinklerClearOfTheBeamAndOneInItsShadow()
    {
        var output = HostSession.Run(Form("NBC") + "2500,3500\n6800,4200\n*Cancel*\nDUMP\n", Drawing);

        Assert.DoesNotContain("Unhandled exception", output);
        // The beam's rule is written on it, and its drawn width follows the stored one.
        Assert.Contains("layer=\"Beam\" width=800 v=5000,0 v=5000,7000 xapp=\"BeamRuleApp\" x1000=\"type:StandardBeam\" x1000=\"avalue:1800\"", output);
        Assert.Contains("x1000=\"type:Column\" x1000=\"shadowoffset:1600\"", output);

        var inserts = Lines(output, "INSERT");
        Assert.Equal(2, inserts.Count);
        Assert.Contains("layer=\"BRAVOTRALayout\" block=\"SPK\" at=2500,3500,0", inserts[0]);
        Assert.Contains("layer=\"BRAVOTRALayout\" block=\"SPK\" at=6800,4200,0", inserts[1]);
        Assert.All(inserts, i => Assert.EndsWith("x1000=\"spacing:4.6\" x1000=\"coverage:20.9\" x1000=\"deftoceiling:100\" x1000=\"IsUnderBeam:False\"", i));

        var hatches = Lines(output, "HATCH");
        Assert.Equal(2, hatches.Count);
        Assert.All(hatches, h => Assert.Contains("layer=\"BRAVOTRALayout\" color=150", h));
        var clear = Loop(hatches[0]);
        Assert.Equal(200, clear.Min(p => p.X), 6);
        Assert.Equal(4800, clear.Max(p => p.X), 6);
        var shadowed = Loop(hatches[1]);
        Assert.Equal(5000, shadowed.Min(p => p.X), 6);
        // The column's corners nearest the sprinkler bound the cut behind it.
        Assert.Contains(new Point2d(8400, 5000), shadowed);
        Assert.Contains(new Point2d(8000, 5400), shadowed);
        Assert.True(Area(hatches[1]) < Area(hatches[0]) - 500 * 4600);
    }

    // The beam's XData strings, then A less half the width.
    [Fact]
    public void BeamSpecPrintsTheBeamsValuesAndItsAValue()
    {
        var drawing = Drawing.Replace("x1000=\"type:StandardBeam\" x1000=\"width:800\"",
            "x1000=\"type:StandardBeam\" x1000=\"avalue:1800\" x1000=\"NFPA Reference:Table 10.2.7.2(b)\" x1000=\"width:800\"");
        var output = HostSession.Run("DIALOG click okButton\nDIALOG click closeButton\nBeamSpec\n21\n\n", drawing).Replace("\r", "");

        Assert.Contains("\ntype:StandardBeam\nNFPA Reference:Table 10.2.7.2(b)\nwidth:800\ndepth:600\nA value:1400", output);
        Assert.DoesNotContain("avalue", output);
    }

    // A sprinkler placed beside the beam: its coverage is drawn again, cut by the beam and the column.
    [Fact]
    public void CheckNbcRedrawsAPlacedSprinklersCoverage()
    {
        var drawing = Drawing + "INSERT #30 layer=\"0\" block=\"SPK\" at=6800,4200,0 xapp=\"BeamRuleApp\" x1000=\"type:Standard\" " +
            "x1000=\"spacing:4.6\" x1000=\"coverage:20.9\" x1000=\"deftoceiling:100\" x1000=\"IsUnderBeam:False\"\n";
        var output = HostSession.Run(Form("CheckNBC") + "30\n\nNo\nDUMP\n", drawing);

        Assert.DoesNotContain("Error", output);
        var hatch = Assert.Single(Lines(output, "HATCH"));
        var loop = Loop(hatch);
        Assert.Equal(5000, loop.Min(p => p.X), 6);
        Assert.Equal(9100, loop.Max(p => p.X), 6);
        Assert.Equal(1900, loop.Min(p => p.Y), 6);
        Assert.Contains(new Point2d(8400, 5000), loop);
    }

    // A sprinkler 400 from one light (inside its intermediate zone) and 350 from a later one (inside its
    // restricted zone) is refused: only the later light's zones are drawn, no coverage. The objects are
    // read in the room that NLD's object form was opened for.
    [Fact]
    public void CheckNbcRefusesASprinklerInALaterObjectsRestrictedZone()
    {
        var light = Drawing.Split('\n').Single(l => l.StartsWith("CIRCLE #23"));
        var drawing = Drawing.Replace(Drawing.Split('\n').Single(l => l.StartsWith("LWPOLYLINE #20")) + "\n", "")
            .Replace("center=2000,5000,0", "center=2000,4950,0") + light.Replace("#23", "#24").Replace("center=2000,5000,0", "center=2000,5700,0") + "\n" +
            "INSERT #30 layer=\"0\" block=\"SPK\" at=2000,5350,0 xapp=\"BeamRuleApp\" x1000=\"type:Standard\" " +
            "x1000=\"spacing:4.6\" x1000=\"coverage:20.9\" x1000=\"deftoceiling:100\" x1000=\"IsUnderBeam:False\"\n";
        var output = HostSession.Run(Form("NLD\nDIALOG rdnMetric 1\nDIALOG click btnWallsAndSoffit\nRectangle\n0,0\n10000,7000\nNext\n" +
            "Show\nDIALOG click btnSelectObjects\n2000,2000\nDIALOG close\nDIALOG key Escape\nCheckNBC") + "30\n\nNo\nDUMP\n", drawing);

        var hatches = Lines(output, "HATCH");
        Assert.Equal(2, hatches.Count);
        Assert.All(hatches, h => Assert.DoesNotContain("color=150", h));
        Assert.All(hatches, h => Assert.Equal(5700, Loop(h).Average(p => p.Y), 0));
    }

    private static Polyline Outline(bool closed, params double[] xy)
    {
        var pl = new Polyline();
        for (int i = 0; i < xy.Length; i += 2) pl.AddVertexAt(i / 2, new Point2d(xy[i], xy[i + 1]), 0, 0, 0);
        pl.Closed = closed;
        return pl;
    }

    private static double CentroidX(Region region)
    {
        var (origin, x, y) = (Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis);
        return region.AreaProperties(ref origin, ref x, ref y).Centroid.X;
    }

    // A 4 x 4 m coverage area, the sprinkler at (1000,2000). A beam crossing it at x = 3000 shades the
    // strip beyond; a column 400 square at 1500 from the sprinkler shades what lies between the rays
    // past its near corners, from its face to the area's edge (200 wide there, 400 at the edge).
    [Fact]
    public void ABeamAndAColumnShadeWhatLiesBehindThemSeenFromTheSprinkler()
    {
        var pca = Outline(true, 0, 0, 4000, 0, 4000, 4000, 0, 4000);
        var sprinkler = new Point3d(1000, 2000, 0);

        var beam = ShadowUtils.Calculate(Outline(false, 3000, -1000, 3000, 5000), sprinkler, pca);
        Assert.Equal(1000 * 4000, beam.Area, 3);
        Assert.Equal(3500, CentroidX(beam), 3);

        var column = ShadowUtils.Calculate(Outline(true, 2500, 1800, 2900, 1800, 2900, 2200, 2500, 2200), sprinkler, pca);
        Assert.Equal((400 + 800) / 2.0 * 1500, column.Area, 3);
        Assert.True(CentroidX(column) > 2500);

        // Nothing is shaded by a beam outside the area.
        Assert.Null(ShadowUtils.Calculate(Outline(false, 5000, -1000, 5000, 5000), sprinkler, pca));
    }

    // A round column 1000 from the sprinkler, seen from its right (one tangent lies below the 0 angle) and from
    // above: the same shadow, turned.
    [Fact]
    public void ARoundColumnCastsTheSameShadowSeenFromTheRightAsFromAbove()
    {
        var pca = Outline(true, -2000, -2000, 6000, -2000, 6000, 6000, -2000, 6000);
        using var column = new Circle(new Point3d(2000, 2000, 0), Vector3d.ZAxis, 300);

        var right = AutomaticBeamRule.ObjectShadowCalculator.GetObjectShadow(column, new Point3d(3000, 2000, 0), pca, true);
        var above = AutomaticBeamRule.ObjectShadowCalculator.GetObjectShadow(column, new Point3d(2000, 3000, 0), pca, true);
        Assert.True(above.Area > 0);
        Assert.Equal(above.Area, right.Area, 3);
    }
}
