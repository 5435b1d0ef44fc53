using System.Collections.Concurrent;
using System.Runtime.ExceptionServices;

// The tests run one at a time: Mono's runtime has crashed while several test threads loaded the plug-in's classes at once.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace NSV.Tests;

/// <summary>Runs the tests' in-process WinForms work on one thread: Mono's WinForms talks to X from the thread
/// that made its windows, and test methods run on whichever thread the runner picks.</summary>
public static class UiThread
{
    private static readonly BlockingCollection<Action> work = new();

    static UiThread()
    {
        var thread = new Thread(() => { foreach (var action in work.GetConsumingEnumerable()) action(); }) { IsBackground = true };
        thread.SetApartmentState(ApartmentState.STA);
        thread.Start();
    }

    public static void Run(Action action)
    {
        ExceptionDispatchInfo error = null;
        using var done = new ManualResetEventSlim();
        work.Add(() =>
        {
            try { action(); }
            catch (Exception e) { error = ExceptionDispatchInfo.Capture(e); }
            finally { done.Set(); }
        });
        done.Wait();
        error?.Throw();
    }
}
