using System.Text.RegularExpressions;
using ClosedXML.Excel;
using Xunit;

namespace NSV.Tests;

/// <summary>008_InsertNodeNumbering: NIN places numbered nodes, sums the pipes between them into its table,
/// and the table's "Export To Excel" writes the rows to an .xlsx.</summary>
public class InsertNodeNumberingTests
{
    private const string Pipes = """
        LINE #A1 layer="0" from=1000,1000,0 to=4000,1000,0
        LINE #A2 layer="0" from=4000,1000,0 to=4000,3000,0
        LINE #A3 layer="0" from=4000,3000,0 to=7000,3000,0
        """;

    /// <summary>Runs NIN with the answers given, exports the table and returns what the host printed and the sheet's rows.</summary>
    private static (string output, List<string[]> rows) Nin(string answers, string drawing)
    {
        var folder = HostSession.NewFolder();
        var xlsx = Path.Combine(folder, "nodes.xlsx");
        // On load the licence manager refuses: its two forms are closed first.
        var output = HostSession.Run($"DIALOG click okButton\nDIALOG click closeButton\nNIN\n{answers}\nDIALOG click ExportButtons\nDIALOG file {xlsx}\n*Cancel*\nDIALOG click Yes\nDUMP\n", drawing, folder);
        Assert.True(File.Exists(xlsx), output);
        using var book = new XLWorkbook(xlsx);
        var sheet = book.Worksheet(1);
        var rows = sheet.RowsUsed().Select(r => Enumerable.Range(1, 3).Select(c => r.Cell(c).GetString()).ToArray()).ToList();
        return (output, rows);
    }

    [Fact]
    public void NinPlacesThreeNodesAndExportsTheSummedPipeLengths()
    {
        var (output, rows) = Nin("Metric\nN1\n1000,1000\n4000,3000\nA1\nA2\n\n7000,3000\nA3\n", Pipes);

        Assert.Contains("block=\"SingleNode\" at=1000,1000,0", output);
        Assert.Contains("block=\"SingleNode\" at=4000,3000,0", output);
        Assert.Contains("block=\"SingleNode\" at=7000,3000,0", output);
        Assert.Contains("text=\"N3\"", output);
        Assert.Equal(["Start Node", "End Node", "Pipe Lenght (mm)"], rows[0]);
        Assert.Equal(["N1", "N2", "5000"], rows[1]);
        Assert.Equal(["N2", "N3", "3000"], rows[2]);
        Assert.Equal(3, rows.Count);
    }

    [Fact]
    public void ACancelledScalePromptKeepsTheScale()
    {
        // SC at the first node is cancelled; the node id is asked again and the node placed.
        var (output, rows) = Nin("Metric\nN1\nSC\n*Cancel*\nN1\n1000,1000\n4000,1000\nA1\n", Pipes);

        Assert.Contains("block=\"SingleNode\" at=1000,1000,0 rotation=0 scale=1,1,1", output);
        Assert.DoesNotContain("Operation failed", output);
        Assert.Equal(["N1", "N2", "3000"], rows[1]);
    }

    [Fact]
    public void ImperialLengthsAreConvertedFromInchesToFeet()
    {
        var (_, rows) = Nin("Imperial\n1\n1000,1000\n4000,1000\nA1\n", Pipes);

        Assert.Equal(["Start Node", "End Node", "Pipe Lenght (ft)"], rows[0]);
        Assert.Equal(["1", "2", "250"], rows[1]);
    }

    // D at the first node's prompt turns to double nodes: an empty bottom id asks both ids again, and the node takes
    // the two last entered; Esc at the bottom id ends the command with no node.
    [Theory]
    [InlineData("T0\n\nT1\nB1\n1000,1000\n*Cancel*\n", "T1 B1")]
    [InlineData("T0\n*Cancel*\n", "")]
    public void ADoubleNodeTakesTheTopAndBottomIdsLastEntered(string ids, string texts)
    {
        var output = HostSession.Run("DIALOG click okButton\nDIALOG click closeButton\nNIN\nMetric\nN1\nD\n" + ids + "DUMP\n", Pipes);

        Assert.DoesNotContain("Operation failed", output);
        Assert.Contains("Command: DUMP", output);
        var dump = output.Substring(output.LastIndexOf("Command: DUMP", StringComparison.Ordinal));
        Assert.Equal(texts, string.Join(" ", Regex.Matches(dump, "ATTRIB .*? text=\"([^\"]*)\"").Cast<Match>().Select(m => m.Groups[1].Value)));
    }
}
