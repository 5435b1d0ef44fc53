// Stand-in for the outside library AcMgdLib's Diagnostics.DebugDisposable: the DisposeQueue scope that the
// commands open around their work.
namespace AcMgdLib.Diagnostics;

public static class DebugDisposable
{
    /// <summary>A scope that disposes what is queued to it when it ends; the commands only open it.</summary>
    public sealed class DisposeQueue : IDisposable
    {
        /// <summary>How many queued objects may wait before the queue is emptied.</summary>
        public int PurgeThreshold { get; set; }
        /// <summary>Ends the scope. Nothing in the plug-in queues objects to it, so nothing is left to dispose.</summary>
        public void Dispose() { }
    }
}
