using Xunit;

namespace NSV.Tests;

/// <summary>005_GeneralEngineering (NLOM, the lists of material; NCV, the unit converter) and 020_SprinklerVELRIVIO
/// (NSLOM, the list of sprinklers).</summary>
public class GeneralEngineeringTests
{
    // The licence manager refuses on load: its two forms are closed first.
    private const string LicenceForms = "DIALOG click okButton\nDIALOG click closeButton\n";

    // Three sprinklers and a valve of the block libraries (bin/dwgFiles), two hangers, and wet and dry pipes with
    // their pipe data; the line on layer 0 is no pipe.
    private const string Drawing = """
        LAYER "WetPipe"
        LAYER "DryPipe"
        REGAPP "PIPE"
        BLOCK "Pendent" origin=0,0,0
          CIRCLE layer="0" center=0,0,0 radius=75
        ENDBLOCK
        BLOCK "Gate Valve" origin=0,0,0
          LWPOLYLINE layer="0" closed v=-100,-50 v=100,50 v=100,-50 v=-100,50
        ENDBLOCK
        BLOCK "Hanger" origin=0,0,0
          LINE layer="0" from=-50,0,0 to=50,0,0
        ENDBLOCK
        INSERT #A1 layer="0" block="Pendent" at=1000,1000,0
        INSERT #A2 layer="0" block="Pendent" at=4000,1000,0
        INSERT #A3 layer="0" block="Pendent" at=7000,1000,0
        INSERT #B1 layer="0" block="Gate Valve" at=0,3000,0
        INSERT #C1 layer="0" block="Hanger" at=2000,3000,0
        INSERT #C2 layer="0" block="Hanger" at=5000,3000,0
        LINE #D1 layer="WetPipe" from=0,3000,0 to=3000,3000,0 xapp="PIPE" x1000="dia:25" x1000="material:Black_Steel" x1000="cFactor:120"
        LINE #D2 layer="WetPipe" from=3000,3000,0 to=5000,3000,0 xapp="PIPE" x1000="dia:25" x1000="material:Black_Steel" x1000="cFactor:120"
        LINE #D3 layer="WetPipe" from=5000,3000,0 to=9000,3000,0 xapp="PIPE" x1000="dia:32" x1000="material:Black_Steel" x1000="cFactor:120"
        LINE #D4 layer="DryPipe" from=0,5000,0 to=1500,5000,0 xapp="PIPE" x1000="dia:25" x1000="material:Galvanized_Steel" x1000="cFactor:100"
        LINE #D5 layer="0" from=0,6000,0 to=8000,6000,0
        """;

    /// <summary>The sprinklers carry the specification the heads library defines, in its order.</summary>
    private static string WithSpecification(string drawing)
    {
        string[] tags = ["Make", "Temperature", "Size", "K Factor", "Finish", "Response"], values = ["TYCO", "68", "15", "80", "White", "Quick"];
        foreach (var handle in new[] { "A1", "A2", "A3" })
        {
            var insert = drawing.Split('\n').First(l => l.StartsWith($"INSERT #{handle} "));
            drawing = drawing.Replace(insert, insert + string.Concat(tags.Select((t, i) => $"\n  ATTRIB layer=\"0\" text=\"{values[i]}\" at=0,0,0 height=25 tag=\"{t}\" invisible")));
        }
        return drawing;
    }

    private static string[] Tables(string output) => output.Split('\n').Where(l => l.StartsWith("TABLE ")).ToArray();
    /// <summary>The grid's lines that DIALOG show printed after the given click.</summary>
    private static string[] Grid(string output, string button) =>
        output.Substring(output.IndexOf($"DIALOG click {button}\n")).Split('\n').Skip(2).TakeWhile(l => !l.StartsWith("DIALOG") && !l.StartsWith("(") && !l.StartsWith("Command:")).ToArray();

    [Fact]
    public void NlomCountsSprinklersValvesAndPickedBlocksAndSumsThePipesIntoTablesAndForms()
    {
        // Window round everything, the hangers picked, then a sign on the window's edge (none of its kind lies
        // wholly inside, so the pick is asked again and the hangers stay picked), Enter; both exports at text
        // height 100; each form opened.
        const string sign = "\nBLOCK \"Sign\" origin=0,0,0\n  LINE layer=\"0\" from=-50,0,0 to=50,0,0\nENDBLOCK\nINSERT #E1 layer=\"0\" block=\"Sign\" at=10000,3000,0\n";
        var output = HostSession.Run(LicenceForms + "NLOM\n-500,-500\n10000,7000\nC1\nE1\n\nBoth\n100\n" +
            string.Concat(new[] { "sprinklersButton", "devicesButton", "blocksButton", "pipesButton" }.Select(b => $"DIALOG click {b}\nDIALOG show tableGridView\n")) +
            "DUMP\n", WithSpecification(Drawing + sign).Replace("\r", ""));

        Assert.Contains("Pendent | Pendent | 3 | TYCO | 68 | 15 | 80 | White | Quick", Grid(output, "sprinklersButton"));
        Assert.Contains("Gate Valve | Gate Valve | 1", Grid(output, "devicesButton"));
        Assert.Contains("Hanger | Hanger | 2", Grid(output, "blocksButton"));
        Assert.Equal(["Material | Size | Length", "Black_Steel | 25 | 5000", "Black_Steel | 32 | 4000", "Galvanized_Steel | 25 | 1500"], Grid(output, "pipesButton"));

        var tables = Tables(output);
        Assert.Equal(4, tables.Length);
        Assert.All(tables, t => Assert.Contains("layer=\"VELRIVIO\"", t));
        var sprinklers = tables.Single(t => t.Contains("Sprinklers\""));
        Assert.Contains("r0c0=\"\\\\H100;Sprinklers\" r1c0=\"\\\\H100;Symbol\"", sprinklers);
        Assert.Contains("r2c0block=\"Pendent\" r2c1=\"Pendent\" r2c2=\"3\" r2c3=\"TYCO\"", sprinklers);
        Assert.Contains("heights=200,200,200 ", sprinklers);
        Assert.Contains("r2c0block=\"Gate Valve\" r2c1=\"Gate Valve\" r2c2=\"1\"", tables.Single(t => t.Contains("Devices\"")));
        Assert.Contains("r2c0block=\"Hanger\" r2c1=\"Hanger\" r2c2=\"2\"", tables.Single(t => t.Contains("Blocks\"")));
        Assert.Contains("r2c0=\"Black_Steel\" r2c1=\"25\" r2c2=\"5000\" r3c0=\"Black_Steel\" r3c1=\"32\" r3c2=\"4000\" r4c0=\"Galvanized_Steel\" r4c1=\"25\" r4c2=\"1500\"",
            tables.Single(t => t.Contains("Pipes\"")));
    }

    [Fact]
    public void NslomListsTheSprinklersInATablePlacedAtTheDraggedPoint()
    {
        // The first sprinkler lies on a locked layer: the list only reads it.
        var drawing = "LAYER \"Heads\" locked\n" + WithSpecification(Drawing).Replace("INSERT #A1 layer=\"0\"", "INSERT #A1 layer=\"Heads\"");
        var output = HostSession.Run(LicenceForms + "NSLOM\n-500,-500\n10000,7000\nTable\n100\n2000,-1000\nDUMP\n", drawing.Replace("\r", ""));

        var table = Assert.Single(Tables(output));
        Assert.Contains("at=2000,-1000,0 heights=200,200,200 ", table);
        Assert.Contains("r0c0=\"\\\\H100;List of Sprinklers\"", table);
        Assert.Contains("r2c0block=\"Pendent\" r2c1=\"\\\\H100; Pendent\" r2c2=\" 3\" r2c3=\"\\\\H100;TYCO\" r2c4=\"\\\\H100;68\" r2c5=\"\\\\H100;15\" "
            + "r2c6=\"\\\\H100;80\" r2c7=\"\\\\H100;White\" r2c8=\"\\\\H100;Quick\"", table);
        // The valve and the hangers are no sprinklers, and the measuring texts are gone.
        Assert.DoesNotContain("Gate Valve\"", table);
        Assert.DoesNotContain("MTEXT", output);
    }

    [Fact]
    public void NcvConverts1500MillimetresToFeetAndInchesAnd10SquareMetresToSquareFeet()
    {
        var output = HostSession.Run(LicenceForms + "NCV\n" +
            "DIALOG metricUnitComboBox mm\nDIALOG imperialUnitComboBox ft-in\nDIALOG metricTextBox 1500\nDIALOG show imperialTextBox\nDIALOG show inchTextBox\n" +
            "DIALOG metricUnitComboBox m²\nDIALOG imperialUnitComboBox ft²\nDIALOG metricTextBox 10\nDIALOG show imperialTextBox\n").Replace("\r", "");

        Assert.Contains("DIALOG show imperialTextBox\n4\nDIALOG show inchTextBox\n11\n", output);
        Assert.Contains("DIALOG metricTextBox 10\nDIALOG show imperialTextBox\n107.64\n", output);
    }

    /// <summary>"Insert To Form" shows the form alone; "Table on CAD" asks the text height and shows no form.</summary>
    [Fact]
    public void TheExportChoiceGivesTheFormOrTheTable()
    {
        var form = HostSession.Run(LicenceForms + "NSLOM\n-500,-500\n10000,7000\nInsert\nDIALOG show tableGridView\nDUMP\n", WithSpecification(Drawing).Replace("\r", ""));
        Assert.Contains("Pendent | Pendent | 3 | TYCO | 68 | 15 | 80 | White | Quick", form);
        Assert.Empty(Tables(form));

        var table = HostSession.Run(LicenceForms + "NLOM\n-500,-500\n10000,7000\n\nTable\n50\nDIALOG show tableGridView\nDUMP\n", Drawing);
        Assert.Contains("Enter the text height of the table: 50", table);
        Assert.Contains("DIALOG show tableGridView\n(no dialog is open)", table.Replace("\r", ""));
        Assert.Equal(3, Tables(table).Length);
        Assert.All(Tables(table), t => Assert.Contains("heights=100,100,100", t));
    }

    /// <summary>Metric to imperial (i = 1) and back (i = 2): feet, feet and inches (0.03937 in a mm), inches and squares.</summary>
    [Theory]
    [InlineData("2", "m", "ft", 1, "6.56", "")]
    [InlineData("1080", "mm", "ft-in", 1, "3", "7")]
    [InlineData("2", "m", "ft-in", 1, "6", "7")]
    [InlineData("100", "mm", "in", 1, "3.94", "")]
    [InlineData("1", "m²", "ft²", 1, "10.76", "")]
    [InlineData("10", "m", "ft", 2, "3.05", "")]
    [InlineData("2", "ft-in", "m", 2, "6", "7")]
    [InlineData("30", "mm", "ft-in", 2, "762", "")]
    [InlineData("144", "m²", "in²", 2, "0.09290304", "")]
    public void ConvertUnitConvertsBetweenMetricAndImperial(string input, string metric, string imperial, int direction, string value, string inches)
    {
        Assert.Equal((value, inches), GeneralEngineering.convertUnit.Convert(input, metric, imperial, imperial, direction));
    }
}
