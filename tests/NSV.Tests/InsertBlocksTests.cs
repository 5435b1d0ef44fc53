using Xunit;

namespace NSV.Tests;

/// <summary>007_InsertBlocks: NIS, NRSB and NID place the blocks of the heads and valves libraries.</summary>
public class InsertBlocksTests
{
    private const string Drawing = "LAYER \"0\" color=7\n";
    // The licence manager refuses on load: its two forms are closed first.
    private const string LicenceForms = "DIALOG click okButton\nDIALOG click closeButton\n";

    /// <summary>The lines that pick a block of a category on the block form.</summary>
    private static string Choose(string category, string block) =>
        $"DIALOG click btnCategory\nDIALOG comboBox1 {category}\nDIALOG click button1\nDIALOG listBlocks {block}\n";

    /// <summary>Each INSERT printed by DUMP with the ATTRIB lines that follow it.</summary>
    private static List<(string Insert, string[] Attributes)> Inserts(string output)
    {
        var lines = output.Split('\n');
        return lines.Select((l, i) => (l, i)).Where(x => x.l.StartsWith("INSERT "))
            .Select(x => (x.l, lines.Skip(x.i + 1).TakeWhile(a => a.StartsWith("  ATTRIB ")).ToArray())).ToList();
    }

    [Fact]
    public void NisPlacesTheChosenHeadAgainAndAgainWithItsSpecification()
    {
        var output = HostSession.Run(LicenceForms + "NIS\n" + Choose("Standard Spray", "Pendent") +
            "DIALOG txtMake Tyco\nDIALOG txtKFactor 5.6\nDIALOG click btnInsert\n1000,1000\nLeft\n2000,1000\n3000,1000\n*Cancel*\nDUMP\n", Drawing);

        var inserts = Inserts(output);
        Assert.Equal(3, inserts.Count);
        Assert.All(inserts, i => Assert.Contains("layer=\"BRAVOTRALayout\" block=\"Pendent\"", i.Insert));
        Assert.Contains("at=1000,1000,0 rotation=0", inserts[0].Insert);
        Assert.Contains("at=2000,1000,0 rotation=1.5707963268", inserts[1].Insert);
        Assert.Contains("at=3000,1000,0 rotation=0", inserts[2].Insert);
        foreach (var (_, attributes) in inserts)
        {
            Assert.Equal(6, attributes.Length);
            Assert.Contains(attributes, a => a.Contains("text=\"Tyco\"") && a.Contains("tag=\"Make\""));
            Assert.Contains(attributes, a => a.Contains("text=\"5.6\"") && a.Contains("tag=\"K Factor\""));
        }
    }

    [Fact]
    public void NrsbReplacesTheSelectedHeadsInPlaceAtTheirSize()
    {
        // Two heads of 75 mm radius, the second turned a quarter; the line is no block and stays.
        var drawing = Drawing + "BLOCK \"Pendent\" origin=0,0,0\n  CIRCLE layer=\"0\" center=0,0,0 radius=75\nENDBLOCK\n" +
            "INSERT #A1 layer=\"0\" block=\"Pendent\" at=1000,1000,0 rotation=0 scale=1,1,1\n" +
            "INSERT #A2 layer=\"0\" block=\"Pendent\" at=3000,1000,0 rotation=1.5707963268 scale=1,1,1\n" +
            "LINE #B1 layer=\"0\" from=0,0,0 to=4000,0,0\n";
        var output = HostSession.Run(LicenceForms + "NRSB\nALL\n" + Choose("Extended Coverage", "EC Pendent") +
            "DIALOG txtMake Viking\nDIALOG click btnInsert\n*Cancel*\nDUMP\n", drawing);

        var inserts = Inserts(output);
        Assert.Equal(2, inserts.Count);
        // The new head's circle has a 100 mm radius: scaled to the old one's extents.
        Assert.Contains("block=\"EC Pendent\" at=1000,1000,0 rotation=0 scale=0.75,0.75,0.75", inserts[0].Insert);
        Assert.Contains("block=\"EC Pendent\" at=3000,1000,0 rotation=1.5707963268 scale=0.75,0.75,0.75", inserts[1].Insert);
        Assert.All(inserts, i => Assert.Contains(i.Attributes, a => a.Contains("text=\"Viking\"") && a.Contains("tag=\"Make\"")));
        Assert.Contains("LINE #B1", output);
    }

    [Fact]
    public void NidPlacesTheChosenValveTurnedAsAsked()
    {
        var output = HostSession.Run(LicenceForms + "NID\n" + Choose("Valves & Equipments", "Gate Valve") +
            "DIALOG click btnInsert\nRight\n500,2000\n*Cancel*\nDUMP\n", Drawing);

        var (insert, attributes) = Assert.Single(Inserts(output));
        Assert.Contains("layer=\"BRAVOTRALayout\" block=\"Gate Valve\" at=500,2000,0 rotation=-1.5707963268", insert);
        Assert.Empty(attributes);
    }
}
