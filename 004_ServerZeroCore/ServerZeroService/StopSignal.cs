using Mono.Unix;
using Mono.Unix.Native;
using System;
using System.Threading;

namespace ServerZeroService
{
    /// <summary>
    /// Waits for the end of a program started from a console: Ctrl+C, SIGTERM, or the end of an interactive stdin (Ctrl+D).
    /// </summary>
    public static class StopSignal
    {
        public static void Wait()
        {
            var stop = new ManualResetEvent(false);
            if (!Console.IsInputRedirected)
                new Thread(() => { while (Console.ReadLine() != null) { } stop.Set(); }) { IsBackground = true }.Start();
            if (Environment.OSVersion.Platform == PlatformID.Unix)
                new Thread(() => { UnixSignal.WaitAny(new[] { new UnixSignal(Signum.SIGTERM), new UnixSignal(Signum.SIGINT) }); stop.Set(); }) { IsBackground = true }.Start();
            else
                Console.CancelKeyPress += (s, e) => { e.Cancel = true; stop.Set(); };
            stop.WaitOne();
        }
    }
}
