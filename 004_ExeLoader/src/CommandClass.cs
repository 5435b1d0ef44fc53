/*
 * Registers three AutoCAD commands. NOR runs an initialization for the NOR app and stops silently
 * if that throws; otherwise it shows OccupancyForm as a modal dialog. NFDG and NSDG each launch a
 * companion executable from a directory derived from this assembly's location, unless a copy
 * already has a window (or, under Mono, is running). After a successful launch, each subscribes to
 * DocumentDestroyed so that a destroyed drawing kills every running copy. Terminate removes those
 * subscriptions.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Applic = Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using System;
using NorbeDor;
using PelnoFen;
using PelnoFen.Enums;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

[assembly: CommandClass(typeof(ExeLoader.CommandClass))]

namespace ExeLoader
{
    public class CommandClass : IExtensionApplication
    {
        /// <summary>
        /// Process names lack ".exe", as GetProcessesByName expects; RunByMono appends ".exe"
        /// itself.
        /// </summary>
        private static string ProcessNameNFDG = "FoamDesignGuide";
        private static string ProcessNameNSDG = "SprinklerDesignGuide";
        [CommandMethod("NOR")]
        public void NOR()
        {
            // Any exception from the initialization ends the command with no message, so the form
            // never opens.
            try
            {
                NorbeDor.Initialize.INITIALIZE(AppsNames.NOR);
            }
            catch
            {
                return;
            }
            var doc = AcApp.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Autodesk.AutoCAD.EditorInput.Editor ed = doc.Editor;
            OccupancyForm occupancyForm = new OccupancyForm();
            occupancyForm.ShowDialog();
        }
        [CommandMethod("NFDG")]
        public void NFDG()
        {
            // exePath appends the file name to this string directly, with no separator inserted
            // here.
            string assemblyDir = FindPath.GetParentDirectory(Assembly.GetExecutingAssembly().Location, 2);
            string currentUserDocumentFolder = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile);
            string exePath = assemblyDir + "FoamDesignGuide.exe";
            // A launch is refused while a copy has a main window. A copy that is running but
            // windowless passes this check on Windows, and a new one starts.
            if (IsWindowOpen(ProcessNameNFDG))
            {
                MessageBox.Show("This application is already running. If you need to open it again, please close the currently open window.\n\nIf you can't locate the open window, you can End task \"FoamDesignGuide.exe\" in the Windows Task Manager.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            try
            {
                // EnableRaisingEvents must be set for Exited to fire; the handler only logs to the
                // console.
                Process process = new Process
                {
                    StartInfo = { FileName = exePath },
                    EnableRaisingEvents = true // Enable the Exited event
                };


                process.Exited += (sender, e) =>
                {
                    Console.WriteLine("FoamDesignGuide.exe has exited.");
                };


                // Start throws when the file is missing or cannot run, and the catch below logs
                // it, so only a successful start reaches the subscription. Each successful start
                // adds one more subscription, so after two launches the handler runs twice per
                // destroyed document.
                process.Start();


                //Subscribe to the DocumentDestroyed event to terminate FoamDesignGuide.exe when AutoCAD is closed
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentDestroyed += OnDocumentDestroyedNFDG;
            }
            catch (System.Exception ex)
            {
                Console.WriteLine("Failed to start FoamDesignGuide.exe: " + ex.Message);
            }
        }
        [CommandMethod("NSDG")]
        public void NSDG()
        {
            string assemblyDir = FindPath.GetParentDirectory(Assembly.GetExecutingAssembly().Location, 2);
            string currentUserDocumentFolder = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile);
            string exePath = assemblyDir + "SprinklerDesignGuide.exe";
            if (IsWindowOpen(ProcessNameNSDG))
            {
                MessageBox.Show("This application is already running. If you need to open it again, please close the currently open window.\n\nIf you can't locate the open window, you can End task \"SprinklerDesignGuide.exe\" in the Windows Task Manager.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            try
            {
                Process process = new Process
                {
                    StartInfo = { FileName = exePath },
                    EnableRaisingEvents = true // Enable the Exited event
                };


                process.Exited += (sender, e) =>
                {
                    Console.WriteLine("SprinklerDesignGuide.exe has exited.");
                };


                process.Start();


                // Subscribe to the DocumentDestroyed event to terminate SprinklerDesignGuide.exe when AutoCAD is closed
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentDestroyed += OnDocumentDestroyedNSDG;
            }
            catch (System.Exception ex)
            {
                Console.WriteLine("Failed to start SprinklerDesignGuide.exe: " + ex.Message);
            }
        }
        /// <summary>
        /// Kills every copy on each DocumentDestroyed event. Per-process failures are already
        /// caught inside KillAllProcessesByName, so this catch only sees AutoCAD runtime
        /// exceptions.
        /// </summary>
        void OnDocumentDestroyedNFDG(object sender, Autodesk.AutoCAD.ApplicationServices.DocumentDestroyedEventArgs e)
        {
            try
            {
                KillAllProcessesByName(ProcessNameNFDG);
                Console.WriteLine("FoamDesignGuide.exe instances have been terminated.");
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ex)
            {
                Console.WriteLine("Failed to terminate FoamDesignGuide.exe: " + ex.Message);
            }
        }
        /// <summary>
        /// Same as the NFDG handler, for the SprinklerDesignGuide processes.
        /// </summary>
        void OnDocumentDestroyedNSDG(object sender, Autodesk.AutoCAD.ApplicationServices.DocumentDestroyedEventArgs e)
        {
            try
            {
                KillAllProcessesByName(ProcessNameNSDG);
                Console.WriteLine("SprinklerDesignGuide.exe instances have been terminated.");
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ex)
            {
                Console.WriteLine("Failed to terminate SprinklerDesignGuide.exe: " + ex.Message);
            }
        }
        public void Initialize()
        {
        }
        /// <summary>
        /// Each -= removes only one subscription, so handlers added by repeated launches stay
        /// subscribed; removing a handler never added does nothing.
        /// </summary>
        public void Terminate()
        {
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentDestroyed -= OnDocumentDestroyedNFDG;
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentDestroyed -= OnDocumentDestroyedNSDG;
        }
        /// <summary>
        /// True if any process of that name exists, with or without a window; RunByMono is not
        /// consulted.
        /// </summary>
        private bool IsProcessRunning(string processName)
        {
            return Process.GetProcessesByName(processName).Any();
        }
        /// <summary>
        /// Matches by process name and, under Mono, by command line; RunByMono is lazy, so /proc is
        /// read while this loop runs. WaitForExit blocks until each killed process ends. A failure
        /// on one process is logged and the loop moves on.
        /// </summary>
        private void KillAllProcessesByName(string processName)
        {
            var processes = Process.GetProcessesByName(processName).Concat(RunByMono(processName));
            foreach (var process in processes)
            {
                try
                {
                    process.Kill();
                    process.WaitForExit();
                }
                catch (System.Exception ex)
                {
                    Console.WriteLine($"Failed to kill process {process.Id}: {ex.Message}");
                }
            }
        }
        /// <summary>
        /// Returns true on the first matching process with a main window handle; no matches or only
        /// windowless ones give false. Under Mono, which gives no window handles, a running copy counts.
        /// </summary>
        private bool IsWindowOpen(string processName)
        {
            var processes = Process.GetProcessesByName(processName);
            foreach (var process in processes)
            {
                // A process with no main window yet, or with none at all, has a zero handle and
                // does not count here.
                if (process.MainWindowHandle != IntPtr.Zero)
                {
                    // Window is open (or at least has a handle)
                    return true;
                }
            }
            return RunByMono(processName).Any();
        }
        /// <summary>
        /// Under Mono a program's process takes the runtime's name ("mono-sgen"), not the program's, and
        /// MainWindowHandle is always zero: these are the runtime's processes that run processName.exe,
        /// found by their command line (none where there is no /proc).
        /// </summary>
        private static IEnumerable<Process> RunByMono(string processName)
        {
            foreach (var process in Process.GetProcesses())
            {
                string[] args;
                // /proc/<pid>/cmdline holds the arguments separated by NUL bytes, so the split
                // yields them plus an empty trailing entry. Where /proc is absent, as on Windows,
                // or the process has already exited, the read throws and the process is skipped.
                try { args = File.ReadAllText("/proc/" + process.Id + "/cmdline").Split('\0'); }
                catch (System.Exception) { continue; }
                // Matches when the program file name starts with "mono" and any later argument,
                // with backslashes turned to slashes, has a file name equal to processName.exe,
                // ignoring case. For example, "mono-sgen /opt/app/FoamDesignGuide.exe" splits into
                // "mono-sgen", "/opt/app/FoamDesignGuide.exe" and "", and the second entry
                // matches. An empty cmdline splits to one empty string, which does not start with
                // "mono".
                if (Path.GetFileName(args[0]).StartsWith("mono") && args.Skip(1).Any(a => Path.GetFileName(a.Replace('\\', '/')).Equals(processName + ".exe", StringComparison.OrdinalIgnoreCase)))
                    yield return process;
            }
        }
    }
}
