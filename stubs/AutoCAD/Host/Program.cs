// Stand-in for AutoCAD: acad.exe, the host program that loads the plug-in and runs its commands.
//   mono acad.exe [--drawing FILE] [--script FILE] PLUGIN.dll...
// reads the command line from standard input (or the script): a line that names a command runs it, the
// lines after it answer its prompts (see Session.Ask, Dialogs). The host's own commands are in Builtins.
namespace Autodesk.AutoCAD.Host;

public static class Program
{
    [STAThread]
    public static int Main(string[] args)
    {
        Console.Out.Flush();
        var stdout = new StreamWriter(Console.OpenStandardOutput()) { AutoFlush = true };
        Session.Out = stdout;
        string drawing = null;
        var plugins = new List<string>();
        for (int i = 0; i < args.Length; i++)
        {
            if (args[i] == "--drawing" && i + 1 < args.Length) drawing = args[++i];
            else if (args[i] == "--script" && i + 1 < args.Length) Session.In = new StreamReader(args[++i]);
            else plugins.Add(args[i]);
        }
        System.Windows.Forms.Application.EnableVisualStyles();
        // As .NET's unhandled-exception dialog does when Continue is chosen: the error is shown and the form stays.
        System.Windows.Forms.Application.ThreadException += (_, e) => Session.Out.WriteLine($"Unhandled exception in a form: {e.Exception.GetType().FullName}: {e.Exception.Message}");
        Dialogs.Start();
        if (drawing != null && File.Exists(drawing)) Session.OpenDrawing(drawing);
        else { Session.NewDrawing(drawing != null ? Path.GetFileName(drawing) : "Drawing1.dwg"); if (drawing != null) Session.Document.Database.Filename = ""; }
        foreach (var p in plugins)
        {
            try { Session.Load(p); Session.Out.WriteLine($"Loaded {Path.GetFileName(p)}."); }
            catch (System.Exception e) { Session.Out.WriteLine($"Cannot load {p}: {Session.Unwrap(e).Message}"); }
        }
        RunInput();
        foreach (var f in System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().ToList()) f.Close();
        Session.CloseDocument();
        return 0;
    }

    /// <summary>Reads command lines to the end of the input.</summary>
    internal static void RunInput()
    {
        string line;
        while ((line = Session.NextLine()) != null)
        {
            var text = line.Trim();
            if (text.Length == 0 || text.StartsWith(";")) continue;
            if (text.StartsWith("DIALOG ", StringComparison.OrdinalIgnoreCase)) { Dialogs.Apply(text); continue; }
            int sp = text.IndexOf(' ');
            string name = sp < 0 ? text : text.Substring(0, sp), rest = sp < 0 ? "" : text.Substring(sp + 1).Trim();
            Session.Out.WriteLine("Command: " + text);
            if (Builtins.Has(name)) Builtins.Run(name, rest);
            else if (Session.Commands.ContainsKey(name)) Session.Run(name);
            else Session.Out.WriteLine($"Unknown command \"{name.ToUpperInvariant()}\".  Press F1 for help.");
            Dialogs.Pump();
        }
    }
}
