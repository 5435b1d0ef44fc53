// Stand-in for the update service that the plug-in asks for the newest version of the sprinkler module.
//   mono UpdateService.exe VERSIONFILE [PREFIX]      (PREFIX defaults to http://127.0.0.1:8719/)
// answers every GET with {"version":"<first line of VERSIONFILE>"}, read afresh for each request, and
// stops when its standard input ends (Enter, Ctrl+D, or the process that started it closing the pipe).
using System.Net;
using System.Text;

namespace UpdateService;

public static class Program
{
    public static int Main(string[] args)
    {
        if (args.Length < 1) { Console.Error.WriteLine("usage: UpdateService.exe VERSIONFILE [PREFIX]"); return 2; }
        string file = args[0], prefix = args.Length > 1 ? args[1] : "http://127.0.0.1:8719/";
        var listener = new HttpListener();
        listener.Prefixes.Add(prefix);
        try { listener.Start(); }
        catch (Exception e) { Console.Error.WriteLine($"Cannot listen on {prefix}: {e.Message}"); return 1; }
        Console.WriteLine($"Serving the version in {file} on {prefix}");
        new Thread(() => { Console.In.ReadToEnd(); listener.Stop(); }) { IsBackground = true }.Start();
        while (listener.IsListening)
        {
            HttpListenerContext context;
            try { context = listener.GetContext(); } catch (Exception) { break; }
            var version = File.Exists(file) ? File.ReadLines(file).FirstOrDefault()?.Trim() ?? "" : "";
            var body = Encoding.UTF8.GetBytes("{\"version\":\"" + version.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"}");
            context.Response.ContentType = "application/json";
            context.Response.ContentLength64 = body.Length;
            context.Response.OutputStream.Write(body, 0, body.Length);
            context.Response.Close();
        }
        return 0;
    }
}
