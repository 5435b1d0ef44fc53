using Xunit;

namespace NSV.Tests;

/// <summary>015_PlanPrep: the commands that clean up an architect's plan, on a small plan with blocks, a nested
/// block, hatches and lines at several elevations.</summary>
public class PlanPrepTests
{
    // The licence manager refuses on load: its two forms are closed first.
    private const string LicenceForms = "DIALOG click okButton\nDIALOG click closeButton\n";
    // Two rooms (a solid and an ANSI31 ceiling hatch), walls at 300, 500-700 and 200 above the floor, a desk
    // block holding a chair block (twice), a chair of its own, a circle 100 high, a grid line with its bubble block, and a line on the
    // app's own layer Design. The grid layer is locked.
    private const string Plan = """
        LAYER "0" color=7
        LAYER "Walls" color=1
        LAYER "Furniture" color=3
        LAYER "Grid" color=8 locked
        LAYER "Ceiling" color=5
        LAYER "Design" color=2
        BLOCK "Chair" origin=0,0,0
          CIRCLE #C1 layer="0" center=0,0,0 radius=200
          HATCH #C2 layer="0" pattern="SOLID" loop=-100,-100;100,-100;100,100;-100,100
        ENDBLOCK
        BLOCK "Desk" origin=0,0,0
          LWPOLYLINE #D1 layer="0" closed v=0,0 v=1200,0 v=1200,600 v=0,600
          INSERT #D2 layer="0" block="Chair" at=600,900,0
        ENDBLOCK
        BLOCK "Bubble" origin=0,0,0
          CIRCLE #E1 layer="0" center=0,0,0 radius=300
          LINE #E2 layer="0" from=0,-300,0 to=0,-1300,0
        ENDBLOCK
        LWPOLYLINE #A0 layer="Walls" lineweight=50 closed elevation=300 width=20 v=0,0 v=10000,0 v=10000,7000 v=0,7000
        LINE #A1 layer="Walls" lineweight=35 from=5000,0,500 to=5000,7000,700
        POLYLINE2D #A2 layer="Walls" v=0,3500,200,0 v=4000,3500,200,0
        CIRCLE #A3 layer="Furniture" center=8000,5000,50 radius=300 thickness=100
        INSERT #A4 layer="Furniture" block="Desk" at=1000,4000,100
        INSERT #A5 layer="Furniture" block="Desk" at=6000,4000,0
        HATCH #A6 layer="Ceiling" pattern="SOLID" loop=0,0;5000,0;5000,3000;0,3000
        HATCH #A7 layer="Ceiling" pattern="ANSI31" loop=5000,0;10000,0;10000,3000;5000,3000
        LINE #A8 layer="Grid" from=2500,-2000,0 to=2500,8000,0
        INSERT #A9 layer="Grid" block="Bubble" at=2500,9300,0
        LINE #B0 layer="Design" from=0,8000,0 to=1000,8000,0
        INSERT #AA layer="Furniture" block="Chair" at=9000,6000,0
        """;

    private static string Run(string script) => HostSession.Run(LicenceForms + script, Plan);

    /// <summary>The last DUMP line of the entity with the handle.</summary>
    private static string Entity(string output, string handle) =>
        output.Split('\n').Last(l => l.Contains(" #" + handle + " "));

    /// <summary>The last DUMP line of the layer.</summary>
    private static string Layer(string output, string name) => output.Split('\n').Last(l => l.StartsWith($"LAYER \"{name}\""));

    [Fact]
    public void NcbKeepsThePickedObjectsAndHidesTheRest()
    {
        var output = Run("NCB\nA3 A4\nYes\nDUMP ALL\n");

        Assert.DoesNotContain(" hidden", Entity(output, "A3"));
        Assert.DoesNotContain(" hidden", Entity(output, "A4"));
        foreach (var handle in new[] { "A0", "A1", "A5", "A6", "A8", "A9", "B0" }) Assert.Contains(" hidden", Entity(output, handle));
        Assert.Contains(" locked", Layer(output, "Grid"));
    }

    // The chair as a plain block, and as a dynamic block whose references were never changed.
    [Theory]
    [InlineData("")]
    [InlineData(" param=\"Width=400\"")]
    public void NcnbHidesANestedBlockAndNrnbShowsItAgain_AfterSaveAndOpen(string chair)
    {
        var output = HostSession.Run(LicenceForms + "NCNB\nDIALOG checkedListBox1 Chair\nDIALOG click buttHide\nDUMP ALL\nSAVE hidden.dwg\nOPEN hidden.dwg\n" +
            "NRNB\nDIALOG checkedListBox1 Chair\nDIALOG click buttShow\nDIALOG close\nDUMP ALL\n", Plan.Replace("BLOCK \"Chair\" origin=0,0,0", "BLOCK \"Chair\" origin=0,0,0" + chair));

        var dumps = output.Split(["Command: DUMP ALL"], StringSplitOptions.None);
        Assert.Contains("layer=\"NSVCleanBlocks\" block=\"Chair\"", Entity(dumps[1], "D2"));
        Assert.Contains(" frozen", Layer(dumps[1], "NSVCleanBlocks"));
        // The desks themselves, which hold the chair, stay as they were.
        Assert.Contains("layer=\"Furniture\" block=\"Desk\"", Entity(dumps[1], "A4"));
        Assert.Contains("layer=\"0\" block=\"Chair\"", Entity(dumps[2], "D2"));
        // The chair placed on its own was never hidden and keeps its layer.
        Assert.Contains("layer=\"Furniture\" block=\"Chair\"", Entity(dumps[2], "AA"));
    }

    [Fact]
    public void NenbErasesThePickedEntitiesFromTheirBlockDefinitions()
    {
        // The chair's circle (inside the chair inside the first desk) and the first desk's outline.
        var output = Run("NENB\n1800,4900\n2200,4000\n\nDUMP ALL\n");

        Assert.DoesNotContain("#C1 ", output);
        Assert.DoesNotContain("#D1 ", output);
        Assert.Contains("#C2 ", output);
        Assert.Contains("#A4 ", output);
    }

    [Fact]
    public void NfbcRecoloursTheVisibleLayersAndNrbBringsADeskBack()
    {
        var output = Run("NFBC\nDIALOG colorName 8\nDIALOG click OK\nYes\nDIALOG colorName 5\nDIALOG click OK\nDUMP ALL\n" +
            "INSERT\nDesk\n3000,1000\n\n\nNRB\nDIALOG click buttSelect\n1800,4900\nDIALOG treeView1 Desk\nDIALOG checkBoxColor 1\nDIALOG checkBoxLayer 1\nDIALOG click buttApply\nDIALOG close\nDUMP ALL\n");

        var dumps = output.Split(["Command: DUMP ALL"], StringSplitOptions.None);
        Assert.Contains("color=8", Entity(dumps[1], "A1"));
        Assert.Contains("color=8", Entity(dumps[1], "A4"));
        Assert.Contains("color=8", Entity(dumps[1], "D1"));
        Assert.Contains("layer=\"Ceiling\" color=5", Entity(dumps[1], "A6"));
        Assert.Contains("layer=\"0\" color=5", Entity(dumps[1], "C2"));
        Assert.Contains("x1000=\"prevColor:256\" x1000=\"prevLayer:Furniture\"", Entity(dumps[1], "A4"));
        // The app's own layer Design is left out, and comes back thawed and on.
        Assert.DoesNotContain("color=", Entity(dumps[1], "B0"));
        Assert.DoesNotContain("frozen", Layer(dumps[1], "Design"));
        // NRB: the desks and the desk's outline are back to their earlier colour (by layer).
        Assert.DoesNotContain("color=", Entity(dumps[2], "A4"));
        Assert.DoesNotContain("color=", Entity(dumps[2], "D1"));
        Assert.Contains("color=8", Entity(dumps[2], "A1"));
        Assert.Contains(" locked", Layer(dumps[2], "Grid"));
        // A desk placed after NFBC has nothing stored and keeps its own layer and colour.
        Assert.Contains("layer=\"0\" block=\"Desk\"", dumps[2].Split('\n').Single(l => l.Contains("block=\"Desk\" at=3000,1000,0")));
    }

    // The picked desk carries a tag, which follows it.
    [Fact]
    public void NrbGivesThePickedBlockTheColourFromTheColourDialogAndTheLayer()
    {
        var tagged = Plan.Replace("block=\"Desk\" at=1000,4000,100\n", "block=\"Desk\" at=1000,4000,100\n  ATTRIB #AB layer=\"Furniture\" text=\"D-1\" at=1000,4000,100 height=100 tag=\"TAG\"\n");
        var output = HostSession.Run(LicenceForms + "NRB\nDIALOG click buttSelect\n1800,4900\nDIALOG treeView1 Desk\nDIALOG click colorpickerButton\nDIALOG colorName 3\nDIALOG click OK\n" +
            "DIALOG cBoxLayer Walls\nDIALOG click buttApply\nDIALOG close\nDUMP ALL\n", tagged);

        Assert.Contains("layer=\"Walls\" color=3 block=\"Desk\"", Entity(output, "A4"));
        Assert.Contains("layer=\"Walls\" color=3 closed", Entity(output, "D1"));
        Assert.Contains("layer=\"Walls\" color=3 ", Entity(output, "AB"));
    }

    [Fact]
    public void NfblMovesEverythingToThePickedLayersHatchesToTheirOwn()
    {
        var output = Run("NFBL\nDIALOG listBoxLayers Walls\nDIALOG click buttDone\nYes\nDIALOG listBoxLayers Ceiling\nDIALOG click buttDone\nDUMP ALL\n");

        Assert.Contains("layer=\"Walls\" block=\"Desk\"", Entity(output, "A4"));
        Assert.Contains("layer=\"Walls\" center", Entity(output, "A3"));
        Assert.Contains("layer=\"Walls\" closed", Entity(output, "D1"));
        Assert.Contains("layer=\"Ceiling\" pattern", Entity(output, "C2"));
        Assert.Contains("layer=\"Design\"", Entity(output, "B0"));
        Assert.Contains(" locked", Layer(output, "Grid"));
    }

    [Fact]
    public void NflZeroesLineWeightThicknessAndGlobalWidth()
    {
        var output = Run("NFL\nDIALOG lwCheckBox 1\nDIALOG tCheckBox 1\nDIALOG gwCheckBox 1\nDIALOG click doneButton\nDUMP\n");

        Assert.Contains("Global Width of all objects have been set to 0", output);
        Assert.Contains("lineweight=0 closed elevation=300 v=0,0", Entity(output, "A0"));
        Assert.Contains("lineweight=0", Entity(output, "A1"));
        Assert.DoesNotContain("thickness=", Entity(output, "A3"));
    }

    [Fact]
    public void NzrFlattensEverythingToZeroNestedBlocksToo()
    {
        var output = Run("NZR\nDUMP ALL\n");

        Assert.Contains("All Entities' Z Coordinates Have Been Set To 0", output);
        Assert.DoesNotContain("elevation=300", Entity(output, "A0"));
        Assert.Contains("from=5000,0,0 to=5000,7000,0", Entity(output, "A1"));
        // The 2D polyline comes down from 200, not up to 400.
        Assert.Contains("v=0,3500,0,0 v=4000,3500,0,0", Entity(output, "A2"));
        Assert.Contains("center=8000,5000,0", Entity(output, "A3"));
        Assert.Contains("at=1000,4000,0", Entity(output, "A4"));
    }

    [Fact]
    public void NhatMakesSolidHatchesTransparentNestedToo_AndACancelLocksTheLayersAgain()
    {
        var output = Run("NHAT\n50\nSolid\nDUMP ALL\nNHAT\n*Cancel*\nDUMP ALL\n");

        var dumps = output.Split(["Command: DUMP ALL"], StringSplitOptions.None);
        Assert.Contains("alpha=128", Entity(dumps[1], "A6"));
        Assert.Contains("alpha=128", Entity(dumps[1], "C2"));
        Assert.DoesNotContain("alpha=", Entity(dumps[1], "A7"));
        Assert.Contains(" locked", Layer(dumps[2], "Grid"));
    }

    [Fact]
    public void NchLabelsEachHatchWithTheCeilingHeightOfItsPattern_KeptForTheNextSession()
    {
        var folder = HostSession.NewFolder();
        const string textProperties = "DIALOG textHeight 250\nDIALOG cBoxLayer Ceiling\nDIALOG click buttOK\n";
        // SOLID's height is set on the form, ANSI31's is asked for.
        var output = HostSession.Run(LicenceForms + "NCH\nMetric\nDIALOG cBoxPattern SOLID\nDIALOG textElevation 2700\nDIALOG click buttAdd\n" +
            "DIALOG click buttDone\n" + textProperties + "A6 A7\n3000\nDUMP ALL\n", Plan, folder);

        Assert.Contains("BLOCK \"NSVCeilingCode1\"", output);
        var lines = output.Split('\n');
        var codes = lines.Select((l, i) => (l, i)).Where(x => x.l.StartsWith("INSERT ") && x.l.Contains("block=\"NSVCeilingCode1\"")).ToList();
        Assert.Equal(2, codes.Count);
        Assert.Contains("layer=\"Ceiling\" block=\"NSVCeilingCode1\" at=2500,1500,0", codes[0].l);
        Assert.Contains("text=\"2700\"", lines[codes[0].i + 1]);
        Assert.Contains("height=250", lines[codes[0].i + 1]);
        Assert.Contains("at=7500,1500,0", codes[1].l);
        Assert.Contains("text=\"3000\"", lines[codes[1].i + 1]);

        // A new session in the same user folder knows both heights.
        output = HostSession.Run(LicenceForms + "NCH\nMetric\nDIALOG click buttDone\n" + textProperties + "A7\nDUMP\n", Plan, folder);
        Assert.DoesNotContain("Ceiling height of the", output);
        var code = output.Split('\n').SkipWhile(l => !l.Contains("block=\"NSVCeilingCode1\"")).Take(2).ToArray();
        Assert.Contains("at=7500,1500,0", code[0]);
        Assert.Contains("text=\"3000\"", code[1]);
    }

    [Fact]
    public void NtgKeepsTheLongestPieceOfWhatTheLineCrosses()
    {
        var output = Run("NTG\n2000,7500\n3000,7500\nNTG\n2000,8300\n3000,8300\nNTG\n9500,-500\n9500,7500\nDUMP\n");

        var dump = output.Substring(output.LastIndexOf("Command: DUMP"));
        Assert.DoesNotContain("#A8 ", dump);
        Assert.Contains("layer=\"Grid\" from=2500,-2000,0 to=2500,7500,0", dump);
        // The bubble block is replaced by its pieces, its line cut at 8300.
        Assert.DoesNotContain("#A9 ", dump);
        Assert.Contains(dump.Split('\n'), l => l.StartsWith("CIRCLE ") && l.Contains("center=2500,9300,0"));
        Assert.Contains("from=2500,9000,0 to=2500,8300,0", dump);
        // The closed wall, cut twice, keeps its long side with its width.
        Assert.Contains("layer=\"Walls\" lineweight=50 elevation=300 width=20 v=9500,7000 v=0,7000 v=0,0 v=9500,0", dump);
        // The cutting lines are gone.
        Assert.DoesNotContain("to=3000,7500,0", dump);
        Assert.DoesNotContain("to=3000,8300,0", dump);
        Assert.DoesNotContain("to=9500,7500,0", dump);
    }
}
