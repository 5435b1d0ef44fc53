using System.Windows.Forms;
using ExeLoader;
using ExeLoader.Enums;
using SprinklerVELRIVIO.Enums;
using Xunit;

namespace NSV.Tests;

/// <summary>004_ExeLoader: NOR (the occupancy requirements form), NFDG and NSDG (the guide programs).</summary>
public class ExeLoaderTests
{
    // On load the licence manager refuses: its two forms are closed first.
    private const string LicenceForms = "DIALOG click okButton\nDIALOG click closeButton\n";
    private const string AlreadyRunning = "[MessageBox] Info: This application is already running.";

    private static int Count(string text, string part) => (text.Length - text.Replace(part, "").Length) / part.Length;

    /// <summary>The program's path as a runtime process that still runs it was given it (the guides run under mono), or null.</summary>
    private static string Started(string exe) => Directory.GetDirectories("/proc").Select(d =>
    {
        try { return File.ReadAllText(Path.Combine(d, "cmdline")).Split('\0').FirstOrDefault(a => a.EndsWith("\\" + exe) || a.EndsWith("/" + exe)); }
        catch (Exception) { return null; }
    }).FirstOrDefault(a => a != null);
    private static bool Runs(string exe) => Started(exe) != null;

    [Fact]
    public void NorShowsATabPerTickedOccupancyWithItsCategorysPanels()
    {
        // A panel is named after its tab: category One (Bedroom) has three, category Two (Office) two.
        var output = HostSession.Run(LicenceForms + "NOR\n" +
            "DIALOG occupancyCheckedLBox Bedroom\nDIALOG occupancyCheckedLBox Office\n" +
            "DIALOG click Bedroom- NFPA 13 (2013) panel2\nDIALOG click Office- NFPA 13 (2013) panel1\nDIALOG click Office- NFPA 13 (2013) panel2\n" +
            "DIALOG occupancyCheckedLBox !Office\nDIALOG click Office- NFPA 13 (2013) panel0\nDIALOG key Escape\nDUMP\n");
        Assert.DoesNotContain("(no control named Bedroom- NFPA 13 (2013) panel2)", output);
        Assert.DoesNotContain("(no control named Office- NFPA 13 (2013) panel1)", output);
        Assert.Contains("(no control named Office- NFPA 13 (2013) panel2)", output);
        // Unticking Office closes its tab.
        Assert.Contains("(no control named Office- NFPA 13 (2013) panel0)", output);
        Assert.DoesNotContain("closed by the input", output);
    }

    [Fact]
    public void NfdgStartsTheFoamGuideOnceAndEndsItWhenTheDrawingCloses()
    {
        var session = Task.Run(() => HostSession.Run(LicenceForms + "NFDG\nNFDG\nSAVE closed.dwg\nOPEN closed.dwg\nNFDG\n"));
        string started = null;
        while (started == null && !session.IsCompleted) { started = Started("FoamDesignGuide.exe"); Thread.Sleep(5); }
        var output = session.Result.Replace("\r", "");
        // Mono takes the guide's own folder, where the case forms' resources find System.Resources.Extensions.dll,
        // from the path that NFDG starts it with (up to its last '/').
        Assert.Equal(Path.Combine(HostSession.Root, "bin", "FoamDesignGuide.exe"), started);
        int open = output.IndexOf("Command: OPEN");
        Assert.Equal(1, Count(output, AlreadyRunning));
        Assert.True(output.IndexOf(AlreadyRunning) < open, output);
        // Closing the drawing ended the first guide, so the NFDG after OPEN starts another (and the last
        // drawing's close at exit ends that).
        Assert.DoesNotContain("Failed to start", output);
        Assert.False(Runs("FoamDesignGuide.exe"));
    }

    [Fact]
    public void NsdgStartsTheSprinklerGuideOnce()
    {
        var output = HostSession.Run(LicenceForms + "NSDG\nNSDG\n");
        Assert.Contains(AlreadyRunning + " If you need to open it again, please close the currently open window.\n\nIf you can't locate the open window, you can End task \"SprinklerDesignGuide.exe\"", output.Replace("\r", ""));
        Assert.False(Runs("SprinklerDesignGuide.exe"));
    }

    private static T Find<T>(Control parent, string name) where T : Control => (T)parent.Controls.Find(name, true)[0];
    private static IEnumerable<Control> All(Control c) => c.Controls.Cast<Control>().SelectMany(k => new[] { k }.Concat(All(k)));
    private static TabPage Tab(Form form, string text) => Find<TabControl>(form, "tabControl1").TabPages.Cast<TabPage>().Single(t => t.Text == text);

    /// <summary>The form as NOR shows it, with the occupancies ticked in order (driven in-process to read its tabs).</summary>
    private static OccupancyForm Tick(params string[] occupancies)
    {
        var form = new OccupancyForm();
        form.Show();
        Application.DoEvents();
        var list = Find<CheckedListBox>(form, "occupancyCheckedLBox");
        foreach (var occupancy in occupancies)
            list.SetItemChecked(list.Items.IndexOf(occupancy), true);
        Application.DoEvents();
        return form;
    }

    [Fact]
    public void ATickedOccupancysTabShowsItsOwnTableRows() => UiThread.Run(() =>
    {
        // Master Bedroom first: Bedroom's panels must go to its own tab, not to the tab whose name holds it.
        using var form = Tick("Master Bedroom", "Bedroom");
        var tab = Tab(form, "Bedroom- NFPA 13 (2013)");
        var panel = Find<Panel>(tab, "Bedroom- NFPA 13 (2013) panel0");
        var rows = NFPA13Edition2013.Upright(SprinklerType.StandardSpray, CategoryNumber.One);
        Assert.Equal("QR Standard Spray", Find<Label>(panel, "Title0").Text);
        Assert.Equal(rows.ProtectionArea, Find<Label>(panel, "subtitle1").Text);
        Assert.Equal(rows.TempratureRating, Find<Label>(panel, "subtitle3").Text);
        Assert.Equal(["Maximum: " + rows.MaxSpacing, "Minimum: " + rows.MinSpacing], panel.Controls.Find("subtitle2", false).Select(l => l.Text));
        Assert.Equal(3, tab.Controls.OfType<Panel>().Count());
        Assert.Equal(3, Tab(form, "Master Bedroom- NFPA 13 (2013)").Controls.OfType<Panel>().Count());
        Assert.Contains("Table 8.6.2.2.1(a)", tab.Controls.OfType<RichTextBox>().First().Text);
    });

    [Fact]
    public void ANoteIsKeptUnderItsTabsOccupancyAndStandardAcrossAnOrientationSwitch() => UiThread.Run(() =>
    {
        string note = "Keep clear " + Guid.NewGuid();
        using (var form = Tick("W/D (Washer & Dryer)", "Office"))
        {
            var tab = Tab(form, "W/D (Washer & Dryer)- NFPA 13 (2013)");
            string requirements = tab.Controls.OfType<RichTextBox>().First().Text;
            // An NFPA 13R tab is opened beside it before the note is saved and the tabs are rebuilt.
            Find<RadioButton>(form, "rdButtNFPA13R").Checked = true;
            var list = Find<CheckedListBox>(form, "occupancyCheckedLBox");
            list.SetItemChecked(list.Items.IndexOf("Bedroom"), true);
            tab.Controls.OfType<Button>().Single().PerformClick();
            tab.Controls.OfType<RichTextBox>().Last().Text = note;
            tab.Controls.OfType<Button>().Single(b => b.Text == "Save").PerformClick();
            Find<RadioButton>(form, "rdButtSidewall").Checked = true;
            Find<RadioButton>(form, "rdButtUpright").Checked = true;
            Assert.Equal(requirements, tab.Controls.OfType<RichTextBox>().First().Text);
        }
        using (var form = Tick("Office", "W/D (Washer & Dryer)"))
        {
            // Switching the orientation and back rebuilds every tab, each with its own note.
            Find<RadioButton>(form, "rdButtSidewall").Checked = true;
            Find<RadioButton>(form, "rdButtUpright").Checked = true;
            var boxes = Tab(form, "W/D (Washer & Dryer)- NFPA 13 (2013)").Controls.OfType<RichTextBox>();
            Assert.Equal(2, boxes.Count());
            Assert.Equal(note, boxes.Last().Text);
            Assert.NotEqual(note, Tab(form, "Office- NFPA 13 (2013)").Controls.OfType<RichTextBox>().Last().Text);
        }
    });

    [Fact]
    public void ACheckMadeWhileASearchHidesACheckedItemKeepsThatItemChecked() => UiThread.Run(() =>
    {
        using var form = Tick("Bedroom");
        var search = All(form).Single(c => c.GetType().Name == "PlaceHolderTextBox");
        var list = Find<CheckedListBox>(form, "occupancyCheckedLBox");
        search.Text = "Office";
        list.SetItemChecked(list.Items.IndexOf("Office"), true);
        search.Text = "";

        Assert.True(list.GetItemChecked(list.Items.IndexOf("Bedroom")));
        Assert.Equal(2, Find<TabControl>(form, "tabControl1").TabCount);
    });
}
