using System.Diagnostics;

namespace NSV.Tests;

/// <summary>Runs acad.exe with the plug-in as a user does: a script on its command line, a drawing made by the test.</summary>
public static class HostSession
{
    public static readonly string Root = FindRoot();
    private static string FindRoot()
    {
        var d = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
        while (d != null && !File.Exists(Path.Combine(d.FullName, "NSV.sln"))) d = d.Parent;
        return d?.FullName ?? throw new InvalidOperationException("NSV.sln not found above the test folder");
    }

    /// <summary>A new folder for a test's files.</summary>
    public static string NewFolder()
    {
        var dir = Path.Combine(Path.GetTempPath(), "nsv-tests", Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        return dir;
    }

    /// <summary>Runs the script (one command or answer a line) on the drawing (text in the host's format, or null
    /// for a new drawing) and returns what the host printed.</summary>
    public static string Run(string script, string drawing = null, string folder = null)
    {
        folder ??= NewFolder();
        var args = new List<string> { Path.Combine(Root, "bin", "acad.exe") };
        if (drawing != null)
        {
            var file = Path.Combine(folder, "drawing.dwg");
            File.WriteAllText(file, drawing);
            args.AddRange(["--drawing", file]);
        }
        args.Add(Path.Combine(Root, "bin", "bundle", "NSV.dll"));
        var psi = new ProcessStartInfo("mono", string.Join(" ", args.Select(a => "\"" + a + "\"")))
        {
            RedirectStandardInput = true, RedirectStandardOutput = true, RedirectStandardError = true,
            UseShellExecute = false, WorkingDirectory = folder,
        };
        psi.EnvironmentVariables["MONO_IOMAP"] = "all";
        // The session's user settings and registry stay in the test's folder, apart from other sessions run at the same time.
        psi.EnvironmentVariables["HOME"] = Directory.CreateDirectory(Path.Combine(folder, "home")).FullName;
        psi.EnvironmentVariables.Remove("XDG_CONFIG_HOME");
        psi.EnvironmentVariables.Remove("XDG_DATA_HOME");
        var output = new System.Text.StringBuilder();
        var errors = new System.Text.StringBuilder();
        using var p = new Process { StartInfo = psi };
        using var outputEnded = new ManualResetEvent(false);
        using var errorsEnded = new ManualResetEvent(false);
        p.OutputDataReceived += (_, e) => { if (e.Data == null) outputEnded.Set(); else lock (output) output.AppendLine(e.Data); };
        p.ErrorDataReceived += (_, e) => { if (e.Data == null) errorsEnded.Set(); else lock (errors) errors.AppendLine(e.Data); };
        p.Start();
        p.BeginOutputReadLine();
        p.BeginErrorReadLine();
        p.StandardInput.Write(script.Replace("\r", ""));
        p.StandardInput.Close();
        // A program the session started (a guide) may keep the output open after the host ends: wait for the host only.
        if (!p.WaitForExit(120000)) { p.Kill(); throw new TimeoutException("acad.exe did not end:\n" + output); }
        WaitHandle.WaitAll([outputEnded, errorsEnded], 15000);
        lock (output) lock (errors) return output.ToString() + errors;
    }
}
