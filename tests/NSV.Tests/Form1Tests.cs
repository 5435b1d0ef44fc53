/*
 * Drives the host through scripted sessions that fill the NGN notes form control by control, place
 * the notes at a typed point and DUMP the drawing. Each test then reads the MTEXT lines of that
 * dump. Insert supplies the shared closing steps: font, Insert button, optional JSON file and
 * point. Notes filters the printed output down to the placed notes. The checks cover text built
 * from each form page, a JSON round trip, refusal on an unsaved drawing, hazard-class sections,
 * materials-table rows and fitting types.
 */
using System.Text.RegularExpressions;
using Xunit;

namespace NSV.Tests;

/// <summary>006_Form1: NGN, the fire-protection general notes.</summary>
public class Form1Tests
{
    /// <summary>
    /// A drawing holding only layer 0; passing any drawing text makes Run write a drawing.dwg,
    /// which the unsaved-drawing test leaves out.
    /// </summary>
    private const string Drawing = "LAYER \"0\" color=7\n";
    // The licence manager refuses on load: its two forms are closed first.
    private const string LicenceForms = "DIALOG click okButton\nDIALOG click closeButton\n";
    /// <summary>
    /// The first installed family's name is picked in the font combo and expected inside the note,
    /// so the assertion holds whatever fonts the machine has.
    /// </summary>
    private static readonly string Font = new System.Drawing.Text.InstalledFontCollection().Families[0].Name;

    /// <summary>The lines that place the notes: font, Insert, the JSON file (when asked) and the insertion point.</summary>
    private static string Insert(string json, string point) =>
        $"DIALOG click settingButton\nDIALOG fontstyleComboBox {Font}\nDIALOG click insertButton\n" + (json != null ? $"DIALOG file {json}\n" : "") + point + "\n";

    /// <summary>
    /// DUMP prints each placed note as one line starting with "MTEXT ", so the array's length is
    /// the number of notes placed.
    /// </summary>
    private static string[] Notes(string output) => output.Split('\n').Where(l => l.StartsWith("MTEXT ")).ToArray();

    [Fact]
    public void NgnPlacesTheNotesOfEveryPageAndReopeningRestoresThemFromTheJson()
    {
        // The folder is kept so the notes.json that the script names, written in the session's
        // working folder, can be checked afterwards.
        var folder = HostSession.NewFolder();
        // The first NGN fills every page, saves notes.json and inserts at 1000,2000; the second
        // only opens that file and inserts at 5000,2000, so its note comes from the JSON alone.
        var output = HostSession.Run(LicenceForms +
            "NGN\n" +
            "DIALOG DesigningCheckBox on\nDIALOG wetCheckBox on\nDIALOG newBuildingRadio on\nDIALOG scopeAreaTextBox 1200\n" +
            "DIALOG click buildingButton\nDIALOG descriptionTextBox Office \"A\", tower\nDIALOG storeyTextBox 12\n" +
            "DIALOG click systemButton\nDIALOG NFPA13ComboBox 2019\nDIALOG numericUpDown2 1\nDIALOG click standardsNextButton\n" +
            "DIALOG lightHazardAreaIncludeno1TextBox Offices\nDIALOG lightHazardno11Radio on\nDIALOG lightHazardno1percentTextBox 25\n" +
            "DIALOG lightHazardno1appiedComboBox Quick Response Sprinklers\nDIALOG lightHazardno1resultTextBox 1125\n" +
            "DIALOG click waterSupplyButton\nDIALOG staticTextBox 80\nDIALOG residual11TextBox 500\nDIALOG residual12TextBox 60\n" +
            "DIALOG click materialsButton\nDIALOG systemPipingTableNumeric 1\nDIALOG materialComboSystemPiping1 Ferrous\n" +
            "DIALOG startSizeComboSystemPiping1 1\"\nDIALOG endSizeComboSystemPiping1 2\"\nDIALOG typeComboNo1SystemPiping1 Steel\n" +
            "DIALOG schComboSystemPiping1 40\nDIALOG techComboSystemPiping1 Threaded\n" +
            "DIALOG click extraNotesButton\nDIALOG extra2CheckBox on\n" +
            Insert("notes.json", "1000,2000") +
            "NGN\nDIALOG click settingButton\nDIALOG click openFileButton\nDIALOG file notes.json\nDIALOG click insertButton\n5000,2000\nDUMP\n",
            Drawing, folder);

        // That message would mean a DIALOG line named a control the form lacks and was not
        // applied.
        Assert.DoesNotContain("(no control named", output);
        Assert.True(File.Exists(Path.Combine(folder, "notes.json")), output);
        var notes = Notes(output);
        Assert.Equal(2, notes.Length);
        Assert.Contains("at=1000,2000,0", notes[0]);
        // DUMP writes the typed quotes as \", so the description Office "A", tower is expected
        // upper-cased as OFFICE \"A\", TOWER.
        foreach (var expected in new[] { "FIRE PROTECTION NOTES:", "DESIGNING A WET  SPRINKLER SYSTEM IN A NEW 1200 SQ.M", "BUILDING DESCRIPTION:   OFFICE \\\"A\\\", TOWER",
                     "BUILDING STOREY:   12", "SPRINKLER DESIGN CRITERIA - LIGHT HAZARD:", "OFFICES", "FIGURE 19.3.3.1.1:  CHOOSE 0.10 USGPM",
                     "REDUCTION OF 25%  WAS APPLIED FOR QUICK RESPONSE SPRINKLERS", "DESIGN AREA IS 1125SQ.FT", "STATIC:           80 PSI",
                     "RESIDUAL:      500 USGPM   @ 60 PSI", "1\\\" - 2\\\"           SCHEDULE-40, Threaded, Steel PIPING FOR WET  SYSTEM", "-   PAINTED  PIPING", Font })
            Assert.Contains(expected, notes[0]);
        // Stripping the leading "MTEXT #handle" and the " at=…" field leaves the rest of each
        // line, so equality means the reopened notes match except for handle and position.
        Assert.Equal(Regex.Replace(notes[0], "^MTEXT #\\w+| at=\\S+", ""), Regex.Replace(notes[1], "^MTEXT #\\w+| at=\\S+", ""));
    }

    [Fact]
    public void NgnOnADrawingNeverSavedAsksToSaveItFirstAndOpensNoForm()
    {
        // No drawing is given, so the host starts an unsaved one; OK answers the warning and the
        // later insertButton click finds no dialog.
        var output = HostSession.Run(LicenceForms + "NGN\nDIALOG click OK\nDIALOG click insertButton\nDUMP\n");
        Assert.Contains("[MessageBox] Warning: Please Save Your Layout First !", output);
        Assert.Contains("(no dialog is open)", output);
        Assert.Empty(Notes(output));
    }

    [Fact]
    public void TheNotesOfTwoHazardClassesCarryTheirDensityHoseAllowanceAndStorage()
    {
        // Each counter set to 1 is followed by fields of an ordinaryHazard1 row and an
        // extraHazard2 row, whose headings are looked up below.
        var output = HostSession.Run(LicenceForms +
            "NGN\nDIALOG click systemButton\nDIALOG numericUpDown3 1\nDIALOG numericUpDown6 1\nDIALOG click standardsNextButton\n" +
            "DIALOG ordinaryHazard1AreaIncludeno1TextBox Parking\nDIALOG ordinaryHazard1no11Radio on\nDIALOG ordinaryHazard1no1percentTextBox 25\n" +
            "DIALOG ordinaryHazard1no1appiedComboBox Quick Response Sprinklers\nDIALOG ordinaryHazard1no1resultTextBox 1125\n" +
            "DIALOG extraHazard2AreaIncludeno1TextBox Spray booth\nDIALOG extraHazard2no12Radio on\nDIALOG extraHazard2no1percentTextBox 30\n" +
            "DIALOG extraHazard2no1appiedComboBox Dry Pipe System\nDIALOG extraHazard2no1resultTextBox 3250\n" +
            Insert("notes.json", "0,0") + "DUMP\n", Drawing);

        var text = Assert.Single(Notes(output));
        int ordinary = text.IndexOf("SPRINKLER DESIGN CRITERIA - ORDINARY HAZARD I:"), extra = text.IndexOf("SPRINKLER DESIGN CRITERIA - EXTRA HAZARD II:");
        // ordinary must be above 0 because the line starts with "MTEXT", and extra must follow it
        // for the substrings to be cut in order.
        Assert.True(ordinary > 0 && extra > ordinary, text);
        // The ordinary section runs up to the extra heading and the extra one to the end, so each
        // expectation is checked against its own class only.
        string ordinaryText = text.Substring(ordinary, extra - ordinary), extraText = text.Substring(extra);
        foreach (var expected in new[] { "PARKING", "FIGURE 11.2.3.1.1:  CHOOSE 0.15 USGPM / FT² OVER 1,500 SQ. FT", "REDUCTION OF 25%",
                     "ORDINARY HAZARD I -> 250 USGPM HOSE ALLOWANCE", "CLASS III-IV COMMODITIES:   NOT PERMITTED" })
            Assert.Contains(expected, ordinaryText);
        foreach (var expected in new[] { "SPRAY BOOTH", "CHOOSE 0.40 USGPM / FT² OVER 2,500 SQ. FT", "INCREASEMENT OF 30%  WAS APPLIED FOR DRY PIPE SYSTEM",
                     "EXTRA HAZARD II -> 500 USGPM HOSE ALLOWANCE", "LIST STORAGE ALLOWANCES PER TABLE 13.2.1" })
            Assert.Contains(expected, extraText);
    }

    [Fact]
    public void LoweringTheRowCountOfAMaterialsTableDropsEveryRowAboveIt()
    {
        // Three rows set to CPVC, then the count lowered to 1: a single "BLAZEMASTER CPVC PIPE"
        // proves rows 2 and 3 left the notes.
        var output = HostSession.Run(LicenceForms +
            "NGN\nDIALOG click materialsButton\nDIALOG systemPipingTableNumeric 3\n" +
            "DIALOG materialComboSystemPiping1 CPVC\nDIALOG materialComboSystemPiping2 CPVC\nDIALOG materialComboSystemPiping3 CPVC\n" +
            "DIALOG systemPipingTableNumeric 1\n" + Insert("notes.json", "0,0") + "DUMP\n", Drawing);

        var text = Assert.Single(Notes(output));
        Assert.Single(Regex.Matches(text, "BLAZEMASTER CPVC PIPE"));
    }

    [Fact]
    public void ACastIronFittingRowWithNoFittingTypePicked()
    {
        var output = HostSession.Run(LicenceForms +
            "NGN\nDIALOG click materialsButton\nDIALOG systemFittingTableNumeric 1\nDIALOG materialComboSytemFitting1 Cast Iron\n" +
            Insert("notes.json", "0,0") + "DUMP\n", Drawing);

        // The blank before the comma is where a picked fitting type would be written.
        Assert.Contains("         , CAST IRON FITTING FOR WET PIPE SYSTEM", Assert.Single(Notes(output)));
    }

    // A fitting row's material changed from steel to cast iron: the type then picked is the one in the notes.
    [Theory]
    [InlineData("systemFittingTableNumeric", "FLANGED, CAST IRON FITTING FOR WET PIPE SYSTEM")]
    [InlineData("standpipeFittingTableNumeric", "FLANGED, CAST IRON FITTING FOR WET PIPE Standpipe")]
    public void AFittingRowsTypeIsTheOneOfItsLastMaterial(string rows, string note)
    {
        // Steel then Cast Iron are chosen before the type; both cases use the same row-1 combos
        // and differ only in the counter named by rows.
        var output = HostSession.Run(LicenceForms + $"NGN\nDIALOG click materialsButton\nDIALOG {rows} 1\n" +
            "DIALOG materialComboSytemFitting1 Steel\nDIALOG materialComboSytemFitting1 Cast Iron\nDIALOG typeComboSytemFitting1 Flanged\n" +
            Insert("notes.json", "0,0") + "DUMP\n", Drawing);

        Assert.Contains(note, Assert.Single(Notes(output)));
    }
}
