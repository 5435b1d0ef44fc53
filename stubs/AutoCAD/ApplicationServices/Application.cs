// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices: the application, its documents and system
// variables. The host (acad.exe) keeps one document.
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Host;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public class Document
    {
        internal Document(Database database, string name)
        {
            Database = database; Name = name; Editor = new Editor(this);
        }
        public Database Database { get; }
        public Editor Editor { get; }
        public string Name { get; internal set; }
        /// <summary>
        /// Always false in this stub, even when Open was asked for read-only; AutoCAD reports
        /// whether the drawing was opened read-only.
        /// </summary>
        public bool IsReadOnly => false;
        /// <summary>
        /// Always true here; AutoCAD gives true only for the document that has focus.
        /// </summary>
        public bool IsActive => true;
        public bool IsDisposed { get; internal set; }
        public string CommandInProgress => Session.CurrentCommand ?? "";
        public Autodesk.AutoCAD.DatabaseServices.TransactionManager TransactionManager => Database.TransactionManager;
        public System.Collections.Hashtable UserData { get; } = new();
        /// <summary>
        /// Always Write in this stub, even when no lock is held; AutoCAD returns the document's
        /// current lock mode.
        /// </summary>
        public DocumentLockMode LockMode(bool bIncludeMyLocks) => DocumentLockMode.Write;
        /// <summary>
        /// The returned lock does nothing and its Dispose is empty, so nothing is ever locked in
        /// this stub; in AutoCAD the lock holds the document until disposed.
        /// </summary>
        public DocumentLock LockDocument() => new();
        public DocumentLock LockDocument(DocumentLockMode lockMode, string globalCommandName, string localCommandName, bool promptIfFails) => new();
        /// <summary>
        /// The activate, wrap-up and echo flags are ignored here; the command string is only queued
        /// to the session.
        /// </summary>
        public void SendStringToExecute(string command, bool activate, bool wrapUpInactiveDoc, bool echoCommand) => Session.Queue(command);
        public void CloseAndDiscard() => Session.CloseDocument();
        public void CloseAndSave(string fileName) { Database.SaveAs(fileName, DwgVersion.Current); Session.CloseDocument(); }
        public event EventHandler<CommandEventArgs> CommandEnded;
        public event EventHandler<CommandEventArgs> CommandWillStart;
        public event EventHandler<CommandEventArgs> CommandCancelled;
        public event EventHandler BeginDocumentClose;
        internal void RaiseCommandWillStart(string name) => CommandWillStart?.Invoke(this, new CommandEventArgs(name));
        internal void RaiseCommandEnded(string name) => CommandEnded?.Invoke(this, new CommandEventArgs(name));
        internal void RaiseBeginClose() => BeginDocumentClose?.Invoke(this, EventArgs.Empty);
        /// <summary>The view window the COM interface zooms (ZoomExtents, ZoomWindow).</summary>
        public dynamic GetAcadDocument() => Application.AcadApplication.ActiveDocument;
        public dynamic AcadDocument => GetAcadDocument();
    }

    public class CommandEventArgs : EventArgs
    {
        internal CommandEventArgs(string name) { GlobalCommandName = name; }
        public string GlobalCommandName { get; }
    }

    public enum DocumentLockMode { NotLocked = 0, AutoWrite = 1, NotLockedOrShared = 2, ProtectedAutoWrite = 4, Read = 8, ExclusiveWrite = 16, Write = 32 }

    public sealed class DocumentLock : IDisposable
    {
        public void Dispose() { }
    }

    public class DocumentCollectionEventArgs : EventArgs
    {
        internal DocumentCollectionEventArgs(Document d) { Document = d; }
        public Document Document { get; }
    }
    public class DocumentDestroyedEventArgs : EventArgs
    {
        internal DocumentDestroyedEventArgs(string fileName) { FileName = fileName; }
        public string FileName { get; }
    }
    public delegate void DocumentCollectionEventHandler(object sender, DocumentCollectionEventArgs e);
    public delegate void DocumentDestroyedEventHandler(object sender, DocumentDestroyedEventArgs e);

    public class DocumentCollection : IEnumerable<Document>
    {
        public Document MdiActiveDocument => Session.Document;
        public Document CurrentDocument => Session.Document;
        /// <summary>
        /// At most one document in this stub; AutoCAD counts every open drawing.
        /// </summary>
        public int Count => Session.Document == null ? 0 : 1;
        /// <summary>
        /// Always false in this stub; AutoCAD gives true while code runs in the application
        /// context.
        /// </summary>
        public bool IsApplicationContext => false;
        public bool DocumentActivationEnabled { get; set; } = true;
        public Document GetDocument(Database db) => Session.Document?.Database == db ? Session.Document : null;
        public Document Open(string fileName) => Open(fileName, false);
        public Document Open(string fileName, bool forReadOnly) { Session.OpenDrawing(fileName); return Session.Document; }
        /// <summary>
        /// The template name is ignored here and a blank drawing is made; AutoCAD starts the new
        /// drawing from that template.
        /// </summary>
        public Document Add(string templateFileName) { Session.NewDrawing(); return Session.Document; }
        public event DocumentCollectionEventHandler DocumentCreated;
        public event DocumentCollectionEventHandler DocumentActivated;
        public event DocumentCollectionEventHandler DocumentToBeDestroyed;
        public event DocumentDestroyedEventHandler DocumentDestroyed;
        internal void RaiseCreated(Document d) { DocumentCreated?.Invoke(this, new DocumentCollectionEventArgs(d)); DocumentActivated?.Invoke(this, new DocumentCollectionEventArgs(d)); }
        internal void RaiseDestroyed(Document d)
        {
            DocumentToBeDestroyed?.Invoke(this, new DocumentCollectionEventArgs(d));
            DocumentDestroyed?.Invoke(this, new DocumentDestroyedEventArgs(d.Name));
        }
        public IEnumerator<Document> GetEnumerator() => (Session.Document == null ? [] : new[] { Session.Document }).AsEnumerable().GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public static class Application
    {
        public static DocumentCollection DocumentManager { get; } = new();
        /// <summary>The COM application object (for ZoomExtents, ZoomWindow and the like, called through dynamic).</summary>
        public static dynamic AcadApplication { get; } = new Host.ComApplication();
        public static Autodesk.AutoCAD.Windows.Window MainWindow { get; } = new();
        /// <summary>
        /// Fixed at 24.0 in this stub; AutoCAD gives the release that is running.
        /// </summary>
        public static Version Version => new(24, 0);
        public static bool IsQuiescent => true;
        public static object GetSystemVariable(string name) => Session.GetVariable(name);
        public static void SetSystemVariable(string name, object value) => Session.SetVariable(name, value);
        /// <summary>
        /// Writes the message to the session output instead of showing AutoCAD's modal alert box.
        /// </summary>
        public static void ShowAlertDialog(string message) => Session.Out.WriteLine("[Alert] " + message);
        public static System.Windows.Forms.DialogResult ShowModalDialog(System.Windows.Forms.Form formToShow) => Dialogs.ShowModal(formToShow);
        public static System.Windows.Forms.DialogResult ShowModalDialog(System.Windows.Forms.IWin32Window owner, System.Windows.Forms.Form formToShow) => Dialogs.ShowModal(formToShow);
        public static System.Windows.Forms.DialogResult ShowModalDialog(System.Windows.Forms.IWin32Window owner, System.Windows.Forms.Form formToShow, bool persistSizeAndPosition) => Dialogs.ShowModal(formToShow);
        public static void ShowModelessDialog(System.Windows.Forms.Form formToShow) => Dialogs.ShowModeless(formToShow);
        public static void ShowModelessDialog(System.Windows.Forms.IWin32Window owner, System.Windows.Forms.Form formToShow) => Dialogs.ShowModeless(formToShow);
        public static void ShowModelessDialog(System.Windows.Forms.IWin32Window owner, System.Windows.Forms.Form formToShow, bool persistSizeAndPosition) => Dialogs.ShowModeless(formToShow);
        /// <summary>
        /// Does nothing in this stub; AutoCAD redraws the screen.
        /// </summary>
        public static void UpdateScreen() { }
        public static event EventHandler Idle;
        public static event EventHandler QuitWillStart;
        public static event SystemVariableChangedEventHandler SystemVariableChanged;
        internal static void RaiseVariableChanged(string name) => SystemVariableChanged?.Invoke(null, new SystemVariableChangedEventArgs(name));
    }

    public delegate void SystemVariableChangedEventHandler(object sender, SystemVariableChangedEventArgs e);
    public class SystemVariableChangedEventArgs : EventArgs
    {
        internal SystemVariableChangedEventArgs(string name) { Name = name; }
        public string Name { get; }
    }
}

namespace Autodesk.AutoCAD.ApplicationServices.Core
{
    /// <summary>The same application, as AutoCAD's core assembly presents it.</summary>
    public static class Application
    {
        public static ApplicationServices.DocumentCollection DocumentManager => ApplicationServices.Application.DocumentManager;
        public static dynamic AcadApplication => ApplicationServices.Application.AcadApplication;
        public static object GetSystemVariable(string name) => ApplicationServices.Application.GetSystemVariable(name);
        public static void SetSystemVariable(string name, object value) => ApplicationServices.Application.SetSystemVariable(name, value);
        public static void ShowAlertDialog(string message) => ApplicationServices.Application.ShowAlertDialog(message);
        public static void UpdateScreen() { }
        public static Version Version => ApplicationServices.Application.Version;
    }
}

namespace Autodesk.AutoCAD.Windows
{
    public class Window
    {
        /// <summary>
        /// Always zero in this stub; AutoCAD gives the main window's handle.
        /// </summary>
        public IntPtr Handle => IntPtr.Zero;
        public string Text { get; set; } = "AutoCAD";
        public bool Visible { get; set; } = true;
        public System.Drawing.Point DeviceIndependentLocation { get; set; }
        public System.Drawing.Size DeviceIndependentSize { get; set; } = new(1280, 800);
    }

    /// <summary>
    /// AutoCAD's colour picker, as a plain form: the colour is typed in `colorName` (an index 0-256, ByLayer,
    /// ByBlock or r,g,b) and taken by `OK`; Color stays null when the dialog is cancelled.
    /// </summary>
    public class ColorDialog : System.Windows.Forms.Form
    {
        private readonly System.Windows.Forms.TextBox colorName = new() { Name = "colorName", Location = new(12, 12), Width = 160 };
        public ColorDialog()
        {
            Name = "ColorDialog"; Text = "Select Color"; ClientSize = new System.Drawing.Size(260, 48);
            var ok = new System.Windows.Forms.Button { Name = "OK", Text = "OK", Location = new(180, 10), Width = 70 };
            ok.Click += (_, _) =>
            {
                string c = colorName.Text.Trim();
                try
                {
                    Color = c.Equals("ByLayer", StringComparison.OrdinalIgnoreCase) ? Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256)
                        : c.Equals("ByBlock", StringComparison.OrdinalIgnoreCase) ? Colors.Color.FromColorIndex(Colors.ColorMethod.ByBlock, 0)
                        : DatabaseServices.DrawingFile.ParseColor(c);
                }
                catch (System.Exception) { System.Windows.Forms.MessageBox.Show("Invalid color: " + c, "Select Color"); return; }
                DialogResult = System.Windows.Forms.DialogResult.OK;
            };
            Controls.Add(colorName); Controls.Add(ok); AcceptButton = ok;
        }
        public Colors.Color Color { get; set; }
    }
}
