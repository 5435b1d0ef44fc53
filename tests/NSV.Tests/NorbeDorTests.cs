using System.Diagnostics;
using Xunit;

namespace NSV.Tests;

/// <summary>The activator (013) and the NorbeDor library (024): the licence refusal on load, BRAVOTRAActivate, BRAVOTRAUpdate.</summary>
public class NorbeDorTests
{
    // On load the licence manager refuses: ResponseForm (its only button okButton) shows, then InstallerForm (closeButton).
    private const string RefusedOnLoad = "DIALOG click okButton\nDIALOG click closeButton\n";

    private static void AssertEveryDialogLineFoundItsForm(string output)
    {
        Assert.DoesNotContain("(no control named", output);
        Assert.DoesNotContain("(no dialog is open)", output);
        Assert.DoesNotContain("closed by the input", output);
    }

    [Fact]
    public void LoadWithoutLicenceShowsResponseFormThenInstallerForm()
    {
        var output = HostSession.Run(RefusedOnLoad + "DIALOG click okButton\n");
        var loaded = output.IndexOf("Loaded NSV.dll.");
        Assert.True(loaded > output.IndexOf("DIALOG click closeButton"), output);
        Assert.DoesNotContain("Error initialising", output);
        // Both forms are closed once the plug-in has loaded.
        Assert.Contains("(no dialog is open)", output.Substring(loaded));
        AssertEveryDialogLineFoundItsForm(output.Substring(0, loaded));
    }

    [Fact]
    public void ActivateWithoutLicenceOpensInstallerForm()
    {
        var output = HostSession.Run(RefusedOnLoad + "BRAVOTRAActivate\nDIALOG click closeButton\n");
        Assert.Contains("Command: BRAVOTRAActivate\nDIALOG click closeButton", output.Replace("\r", ""));
        Assert.DoesNotContain("already licensed", output);
        AssertEveryDialogLineFoundItsForm(output);
    }

    // A part's command on a new drawing runs past INITIALIZE, which has made the layers and XData applications
    // that the part draws on and reads (018's coverage visualizer here); INITIALIZE refuses nothing.
    [Fact]
    public void InitializePreparesANewDrawingForThePartsCommand()
    {
        var output = HostSession.Run(RefusedOnLoad + "NTSC\nDUMP ALL\n").Replace("\r", "");
        Assert.Contains("Command: NTSC\nCommand: DUMP ALL", output);
        foreach (var layer in new[] { "BRAVOTRAWall", "BRAVOTRALayout", "BRAVOTRAResults" }) Assert.Contains($"LAYER \"{layer}\"", output);
        Assert.Contains("REGAPP \"FindACA\"", output);
    }

    [Fact]
    public void UpdateReportsANewerVersionOrUpToDate()
    {
        var folder = HostSession.NewFolder();
        var versionFile = Path.Combine(folder, "version.txt");
        using (StartUpdateService(versionFile))
        {
            File.WriteAllText(versionFile, "1.0.0.0\n");
            var upToDate = HostSession.Run(RefusedOnLoad + "BRAVOTRAUpdate\n");
            Assert.Contains("[MessageBox] Check Update: BRAVOTRA Sprinkler Module is up to date", upToDate);

            var newest = $"2.3.{Environment.TickCount & 0xffff}";
            File.WriteAllText(versionFile, newest + "\n");
            var newer = HostSession.Run(RefusedOnLoad + "BRAVOTRAUpdate\nDIALOG click okButton\n", folder: folder);
            Assert.DoesNotContain("up to date", newer);
            Assert.DoesNotContain("Unhandled exception", newer);
            AssertEveryDialogLineFoundItsForm(newer);
            // The session's registry (Mono keeps it under the session's home folder) holds the version it was told of.
            var values = Directory.GetFiles(Path.Combine(folder, "home"), "values.xml", SearchOption.AllDirectories).Select(File.ReadAllText);
            Assert.Contains(values, v => v.Contains("lastVersionNotify") && v.Contains(newest));
        }
    }

    /// <summary>Starts the update service stand-in at the plug-in's default address (waiting while another run holds it);
    /// it stops when disposed.</summary>
    private static IDisposable StartUpdateService(string versionFile)
    {
        var exe = Path.Combine(HostSession.Root, "bin", "UpdateService.exe");
        for (var tries = 0; ; tries++)
        {
            var p = Process.Start(new ProcessStartInfo("mono", $"\"{exe}\" \"{versionFile}\"")
            {
                RedirectStandardInput = true, RedirectStandardOutput = true, RedirectStandardError = true, UseShellExecute = false,
            });
            var first = p.StandardOutput.ReadLine();
            if (first != null && first.StartsWith("Serving")) return new Service(p);
            p.WaitForExit();
            if (tries == 30) throw new InvalidOperationException("The update service did not start: " + p.StandardError.ReadToEnd());
            Thread.Sleep(2000);
        }
    }

    private sealed class Service(Process process) : IDisposable
    {
        public void Dispose()
        {
            process.StandardInput.Close();
            if (!process.WaitForExit(10000)) process.Kill();
            process.Dispose();
        }
    }
}
