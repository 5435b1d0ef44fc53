// Stand-in for AutoCAD: acad.exe, the host program that loads the plug-in and runs its commands.
namespace Autodesk.AutoCAD.Host;

public static class Program
{
    [STAThread]
    public static int Main(string[] args) => 0;
}
