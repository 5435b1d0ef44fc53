using Xunit;

namespace NSV.Tests;

/// <summary>014_PipeScheduling and 022_PipeApp: NPS sizes a tree of pipes, NIC places connections, NBP the break
/// marks, NASE cleans an AutoSprink import, NPG redraws pipe lines as a pipe graph.</summary>
public class PipeTests
{
    // On load the licence manager refuses: its two forms are closed first.
    private const string Load = "DIALOG click okButton\nDIALOG click closeButton\n";

    // A supply at 0,0 feeding four sprinklers (the bundled head "Pendent") through seven pipes.
    private const string Tree = """
        LAYER "Hydraulic_Before"
        LINE layer="Hydraulic_Before" from=0,0,0 to=100,0,0
        LINE layer="Hydraulic_Before" from=100,0,0 to=100,50,0
        LINE layer="Hydraulic_Before" from=100,0,0 to=200,0,0
        LINE layer="Hydraulic_Before" from=200,50,0 to=200,0,0
        LINE layer="Hydraulic_Before" from=200,0,0 to=300,0,0
        LINE layer="Hydraulic_Before" from=300,0,0 to=300,50,0
        LINE layer="Hydraulic_Before" from=300,0,0 to=400,0,0
        INSERT layer="0" block="Pendent" at=100,50,0
        INSERT layer="0" block="Pendent" at=200,50,0
        INSERT layer="0" block="Pendent" at=300,50,0
        INSERT layer="0" block="Pendent" at=400,0,0
        """;

    /// <summary>The drawing with the sprinkler library's head defined (as INSERT in the drawing text needs it).</summary>
    private static string WithHead(string drawing) => "BLOCK \"Pendent\" origin=0,0,0\nCIRCLE layer=\"0\" center=0,0,0 radius=5\nENDBLOCK\n" + drawing;

    /// <summary>The DUMP line of the line from a to b.</summary>
    private static string LineFrom(string output, string a, string b) =>
        output.Split('\n').Single(l => l.StartsWith("LINE ") && l.Contains($"from={a},0 to={b},0"));

    [Fact]
    public void NpsSizesEachPipeByTheSprinklersItFeeds()
    {
        var output = HostSession.Run(Load + "NPS\nImperial\n0,0\nDUMP\n", WithHead(Tree));

        Assert.Contains("x1000=\"dia:1.5\"", LineFrom(output, "0,0", "100,0"));   // 4 sprinklers
        Assert.Contains("x1000=\"dia:1.25\"", LineFrom(output, "100,0", "200,0")); // 3
        Assert.Contains("x1000=\"dia:1\"", LineFrom(output, "200,0", "300,0"));    // 2
        Assert.Contains("x1000=\"dia:1\"", LineFrom(output, "100,0", "100,50"));   // 1
        Assert.Contains("x1000=\"dia:1\"", LineFrom(output, "200,50", "200,0"));
        Assert.Contains("x1000=\"dia:1\"", LineFrom(output, "300,0", "400,0"));
        Assert.Equal(7, output.Split('\n').Count(l => l.Contains("xapp=\"NSVPipe\"")));
    }

    [Fact]
    public void NpsJoinsPipeEndsThatMeetWithinThePointTolerance()
    {
        // The first joint moved to 100.0005, where the branch starts 0.00002 off the run's ends, across a step
        // of the third decimal. The last sprinkler sits 0.05 past its pipe's end and the supply is picked 0.05
        // off the start, both within the 0.1 point tolerance: missing that sprinkler would size the first pipe
        // for three (1.25).
        var joint = Tree.Replace("to=100,0,0", "to=100.00049,0,0").Replace("from=100,0,0 to=200", "from=100.00049,0,0 to=200")
            .Replace("from=100,0,0 to=100,50,0", "from=100.00051,0,0 to=100,50,0").Replace("at=400,0,0", "at=400.05,0,0");
        var output = HostSession.Run(Load + "NPS\nImperial\n0.05,0\nDUMP\n", WithHead(joint));

        Assert.Contains("x1000=\"dia:1.5\"", LineFrom(output, "0,0", "100.00049,0"));
        Assert.Equal(7, output.Split('\n').Count(l => l.Contains("xapp=\"NSVPipe\"")));
    }

    [Fact]
    public void NpsRefusesALoopedNetworkAndAPointOffThePipes()
    {
        var looped = WithHead(Tree + "\nLINE layer=\"Hydraulic_Before\" from=100,50,0 to=200,50,0\n");
        var output = HostSession.Run(Load + "NPS\nMetric\n0,0\nNPS\nMetric\n50,50\nDUMP\n", looped);

        Assert.Contains("ERROR: pipe scheduling only works for tree pipe systems!", output);
        Assert.Contains("ERROR: selected Point not on a pipe system !", output);
        Assert.DoesNotContain("NSVPipe", output);
    }

    // Four pipes meeting at 0,0 with their pretty pipes (width 2), and a pipe ending at a sprinkler at 60,0.
    private const string Junction = """
        LAYER "PIPE"
        LAYER "NSVPrettyPipe"
        LINE layer="PIPE" from=-40,0,0 to=0,0,0
        LINE layer="PIPE" from=0,0,0 to=40,0,0
        LINE layer="PIPE" from=0,-40,0 to=0,0,0
        LINE layer="PIPE" from=0,0,0 to=0,40,0
        LINE layer="PIPE" from=40,0,0 to=60,0,0
        LWPOLYLINE layer="NSVPrettyPipe" width=2 v=-40,0 v=0,0
        LWPOLYLINE layer="NSVPrettyPipe" width=2 v=0,0 v=40,0
        LWPOLYLINE layer="NSVPrettyPipe" width=2 v=0,-40 v=0,0
        LWPOLYLINE layer="NSVPrettyPipe" width=2 v=0,0 v=0,40
        INSERT layer="0" block="Pendent" at=60,0,0
        """;

    private const string RiserNippleForm = """
        DIALOG imperialRadioButton True
        DIALOG riserNippleRadioButton True
        DIALOG riserLenghtTextBox 12
        DIALOG diameterComboBox 1"
        DIALOG rotationAngleUpDown 0
        DIALOG TextHeightTxtBox 5
        DIALOG click btnDrawMain
        """;

    [Fact]
    public void NicPlacesARiserNippleAtAJunctionAndASprigAtASprinklerWithTheirLabels()
    {
        // The riser nipple at the junction asks the top pipe (the horizontal run), the sprig goes on the
        // pipe's end inside the sprinkler.
        var output = HostSession.Run(Load + "NIC\n" + RiserNippleForm + "\n0,0\n-20,0\n\nNIC\nDIALOG sprigRadioButton True\nDIALOG click btnDrawMain\n60,0\n\nDUMP\n", WithHead(Junction));

        var lines = output.Replace("\r", "").Split('\n');
        // The nipple sits on the vertical pipe, scaled by the pipe width, its opening set; the pipes under it are cut.
        Assert.Contains(lines, l => l.StartsWith("INSERT ") && l.Contains("layer=\"NSVConnections\" block=\"Nipple\" at=0,0,0 rotation=4.71") && l.Contains("scale=3,3,3 dyn=\"Distance1=4.5\""));
        Assert.Contains("ATTRIB", lines.SkipWhile(l => !l.Contains("block=\"Nipple\"")).ElementAt(1));
        Assert.Contains("layer=\"SPMNoPlot3Dues\" text=\"RN - 1\\\" - 12\"", output);
        Assert.Contains("LWPOLYLINE", lines.Single(l => l.Contains("v=0,-40 v=0,-6")));
        Assert.Contains("LWPOLYLINE", lines.Single(l => l.Contains("v=0,6 v=0,40")));
        Assert.DoesNotContain(lines, l => l.Contains("v=0,-40 v=0,0"));
        // The sprig at the sprinkler, labelled.
        Assert.Contains(lines, l => l.Contains("layer=\"NSVConnections\" block=\"Sprig_Drop_FH\" at=60,0,0"));
        Assert.Contains("text=\"SPRIG - 1\\\" - 12\" at=60,0,0", output);
        Assert.DoesNotContain("No sprinkler", output);
    }

    [Fact]
    public void NicMakesATeeOfABranchEndingPartwayAlongAPipe()
    {
        // Two pipes: the branch ends on the middle of the run. Before it was taken as a tee, any two pipes got a
        // look-down elbow at the first pipe's far end (40,0).
        const string tee = """
            LAYER "PIPE"
            LAYER "NSVPrettyPipe"
            LINE layer="PIPE" from=-40,0,0 to=40,0,0
            LINE layer="PIPE" from=0,0,0 to=0,40,0
            LWPOLYLINE layer="NSVPrettyPipe" width=2 v=-40,0 v=40,0
            LWPOLYLINE layer="NSVPrettyPipe" width=2 v=0,0 v=0,40
            """;
        var output = HostSession.Run(Load + "NIC\n" + RiserNippleForm + "\n0,0\n0,20\n\nDUMP\n", tee);

        Assert.Contains("block=\"Nipple\" at=0,0,0", output);
        Assert.DoesNotContain("ElbowLookDown", output);
    }

    [Fact]
    public void NicJoinsTheDiagonalRunsOfAFourWayDrawnInOppositeDirections()
    {
        // Each run's two halves point away from each other; they must still join into one run a side.
        const string cross = """
            LAYER "PIPE"
            LINE layer="PIPE" from=-30,-30,0 to=0,0,0
            LINE layer="PIPE" from=30,30,0 to=0,0,0
            LINE layer="PIPE" from=-30,30,0 to=0,0,0
            LINE layer="PIPE" from=0,0,0 to=30,-30,0
            """;
        var output = HostSession.Run(Load + "NIC\n" + RiserNippleForm + "\n0,0\n-15,-15\n\nDUMP\n", cross);

        Assert.Contains("block=\"Nipple\" at=0,0,0 rotation=2.356", output);
        Assert.DoesNotContain("don't collide", output);
    }

    [Fact]
    public void NbpPlacesTheTwoBreakMarksAtTheDistanceFittedToTheViewOrAtTheScaleGiven()
    {
        const string pipe = "LAYER \"NSVPrettyPipe\"\nLWPOLYLINE #A1 layer=\"NSVPrettyPipe\" width=2 v=-40,0 v=40,0\n";
        var output = HostSession.Run(Load + "NBP\nA1\nDistance\n20\n10,5\nNBP\nA1\nDistance\n20\nScale\n3\n-20,5\nDUMP\n", pipe);

        // Centred on the cursor's nearest point of the pipe (10,0), 20 apart along it; with no Scale typed, the
        // mark (1 wide) is a 40th of the view (160 wide).
        Assert.Contains("block=\"Break Pipe\" at=20,0,0 rotation=0 scale=4,4,4", output);
        Assert.Contains("block=\"Break Pipe\" at=0,0,0 rotation=0 scale=4,4,4", output);
        Assert.Contains("block=\"Break Pipe\" at=-30,0,0 rotation=0 scale=3,3,3", output);
    }

    [Fact]
    public void NaseTurnsPipeBlocksIntoPipeLinesAndRemovesThePickedFittings()
    {
        const string import = """
            BLOCK "AS_Pipe_1" origin=0,0,0
              LINE layer="0" from=0,0,0 to=50,0,0
              LINE layer="0" from=0,-1,0 to=0,1,0
            ENDBLOCK
            BLOCK "AS_Elbow" origin=0,0,0
              CIRCLE layer="0" center=0,0,0 radius=1
            ENDBLOCK
            INSERT layer="0" block="AS_Pipe_1" at=-50,0,0
              ATTRIB layer="0" text="Pipe" at=0,0,0 height=1 tag="Category"
              ATTRIB layer="0" text="1½\"" at=0,0,0 height=1 tag="Size"
            INSERT layer="0" block="AS_Pipe_1" at=0,0,0 rotation=1.5707963268
              ATTRIB layer="0" text="Pipe" at=0,0,0 height=1 tag="Category"
              ATTRIB layer="0" text="2\"" at=0,0,0 height=1 tag="Size"
            INSERT #B1 layer="0" block="AS_Elbow" at=0,0,0
              ATTRIB layer="0" text="Fitting" at=0,0,0 height=1 tag="Category"
            INSERT layer="0" block="AS_Elbow" at=-50,0,0
              ATTRIB layer="0" text="Fitting" at=0,0,0 height=1 tag="Category"
            """;
        var output = HostSession.Run(Load + "NASE\nB1\nYes\n\nDUMP\n", import);

        var dump = output.Substring(output.LastIndexOf("Command: DUMP"));
        // Each pipe block leaves its centre line (the short end line dropped), tagged with its size.
        Assert.Contains("layer=\"PIPE\" from=-50,0,0 to=0,0,0 xapp=\"NSVRobot\" x1000=\"type:pipe\" x1000=\"ismain:True\" x1000=\"dia:1.5\"", dump);
        Assert.Contains("x1000=\"dia:2\"", dump);
        Assert.Equal(2, dump.Split('\n').Count(l => l.StartsWith("LINE ")));
        // "Select similar" erased both elbows with the picked one.
        Assert.DoesNotContain("INSERT", dump);
    }

    [Fact]
    public void NaseLeavesThePipeBlocksAndDrawsNoLineWhenASizeIsNotANumber()
    {
        // The second pipe block's size cannot be read: the run is undone and says why, and the first block,
        // kept, gets no pipe line beside it.
        const string import = """
            BLOCK "AS_Pipe_1" origin=0,0,0
              LINE layer="0" from=0,0,0 to=50,0,0
            ENDBLOCK
            INSERT layer="0" block="AS_Pipe_1" at=-50,0,0
              ATTRIB layer="0" text="Pipe" at=0,0,0 height=1 tag="Category"
              ATTRIB layer="0" text="1" at=0,0,0 height=1 tag="Size"
            INSERT layer="0" block="AS_Pipe_1" at=0,0,0
              ATTRIB layer="0" text="Pipe" at=0,0,0 height=1 tag="Category"
              ATTRIB layer="0" text="abc" at=0,0,0 height=1 tag="Size"
            """;
        var output = HostSession.Run(Load + "NASE\n\nDUMP\n", import);

        var dump = output.Substring(output.LastIndexOf("Command: DUMP"));
        Assert.Contains("Invalid pipe size: abc", output);
        Assert.DoesNotContain("layer=\"PIPE\"", dump);
        Assert.Equal(2, dump.Split('\n').Count(l => l.StartsWith("INSERT ")));
    }

    [Fact]
    public void NpgRedrawsThePipeLinesAsAPipeGraphWithTheirData()
    {
        const string pipes = """
            LAYER "PIPE"
            LINE layer="PIPE" from=0,0,0 to=50,0,0 xapp="NSVRobot" x1000="type:pipe" x1000="ismain:True" x1000="dia:1.5"
            LINE layer="PIPE" from=50,0,0 to=50,30,0 xapp="NSVRobot" x1000="type:pipe" x1000="ismain:False" x1000="dia:1"
            """;
        var output = HostSession.Run(Load + "NPG\nALL\n\nDUMP\n", pipes);

        var dump = output.Substring(output.LastIndexOf("Command: DUMP"));
        Assert.Contains("layer=\"MULTILINE3D\" from=0,0,0 to=50,0,0 xapp=\"PIPE\" x1000=\"type:pipe\" x1000=\"size:Not Set\" x1000=\"dia:1.5\" x1000=\"cFactor:Not Set\" x1000=\"ismain:True\"", dump);
        Assert.Contains("from=50,0,0 to=50,30,0 xapp=\"PIPE\" x1000=\"type:pipe\" x1000=\"size:Not Set\" x1000=\"dia:1\" x1000=\"cFactor:Not Set\" x1000=\"ismain:False\"", dump);
        Assert.DoesNotContain("layer=\"PIPE\"", dump);
    }
}
