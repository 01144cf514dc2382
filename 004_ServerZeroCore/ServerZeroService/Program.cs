using ServerZeroCore.BusinessLayer;
using ServerZeroCore.Global;
using System;
using System.Diagnostics;
using System.IO;

namespace ServerZeroService
{
    /// <summary>
    /// The ServerZero service as a console program: socket server, monitoring client and task monitor,
    /// working in the folder of the executable (shared with ServerZero.exe and ServerZeroTray.exe).
    /// </summary>
    static class Program
    {
        static void Main()
        {
            // Mono writes no event log unless told where: keep it beside the service (the tray's task listens to it).
            if (Environment.OSVersion.Platform == PlatformID.Unix && string.IsNullOrEmpty(Environment.GetEnvironmentVariable("MONO_EVENTLOG_TYPE")))
                Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EVENTLOG"));

            Funciones.Log("Iniciando el servicio de ServerZero.", EventLogEntryType.Information);
            CLS_WinRegistry_BAL.RegisterDemoInfo();
            GeneralProperties.SocketServer = new CLS_SocketServer();
            GeneralProperties.SocketClient = new CLS_SocketClient { Server = GeneralProperties.SocketServer };
            var monitor = new CLS_Monitor_BAL { InstallInfo = CLS_WinRegistry_BAL.GetDemoInfo() };
            monitor.Start();

            StopSignal.Wait();

            monitor.Stop();
            GeneralProperties.SocketClient.Disconnect();
            GeneralProperties.SocketServer.Stop();
            Funciones.Log("Servicio de ServerZero detenido.", EventLogEntryType.Information);
            // Ends the threads still waiting (checks in progress, event log listeners) as well.
            Environment.Exit(0);
        }
    }
}
