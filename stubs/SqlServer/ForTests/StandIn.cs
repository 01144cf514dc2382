// Test helper, not a stand-in: starts a stand-in server (stubs/) or a local server as a process on 127.0.0.1 with its
// own data folder, and stops it on Dispose; with the repository's root, a free port and the xdg-open set-up that the
// test projects share.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;

public sealed class StandIn : IDisposable
{
    public static readonly string BaseDir = AppDomain.CurrentDomain.BaseDirectory;
    /// <summary>The repository's root folder, and its stubs folder.</summary>
    public static readonly string Root = FindRoot(), Stubs = Path.Combine(Root, "stubs");
    public readonly int Port;
    public readonly string Folder = Path.Combine(Path.GetTempPath(), "stand-ins", Guid.NewGuid().ToString("N"));
    private readonly Process _process;

    /// <summary>
    /// Arguments take {port} (a free one unless port is given) and {folder}; returns once the port accepts connections.
    /// </summary>
    public StandIn(string program, string arguments, string pythonPath = null, int port = 0)
    {
        Port = port == 0 ? FreePort() : port;
        var info = new ProcessStartInfo(program, arguments.Replace("{port}", Port.ToString()).Replace("{folder}", Folder)) { UseShellExecute = false, RedirectStandardInput = true };
        if (pythonPath != null) info.EnvironmentVariables["PYTHONPATH"] = pythonPath;
        _process = Process.Start(info);
        var until = DateTime.Now.AddSeconds(60);
        while (DateTime.Now < until && !_process.HasExited)
        {
            try { using (new TcpClient("127.0.0.1", Port)) return; }
            catch (SocketException) { Thread.Sleep(100); }
        }
        Dispose();
        throw new Exception($"{program} {arguments} did not start.");
    }

    public static int FreePort()
    {
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        int port = ((IPEndPoint)listener.LocalEndpoint).Port;
        listener.Stop();
        return port;
    }

    /// <summary>
    /// Runs open with xdg-open (Debian's xdg-utils) finding the stand-ins registered in stubs/MailClient (mail client,
    /// spreadsheet program), which write into folder (drafts/, opened.log); returns the text of written once it exists.
    /// </summary>
    public static string ThroughXdgOpen(Action open, string folder, string written)
    {
        string client = Path.Combine(Stubs, "MailClient");
        Directory.CreateDirectory(folder);
        var env = new Dictionary<string, string> { ["PATH"] = client + ":" + Environment.GetEnvironmentVariable("PATH"), ["XDG_DATA_DIRS"] = client + ":/usr/share",
            ["XDG_DATA_HOME"] = folder, ["XDG_CONFIG_HOME"] = folder, ["MAIL_CLIENT_DRAFTS"] = Path.Combine(folder, "drafts"), ["SPREADSHEET_OPENED"] = Path.Combine(folder, "opened.log") };
        var saved = env.Keys.ToDictionary(k => k, Environment.GetEnvironmentVariable);
        try
        {
            foreach (var kv in env) Environment.SetEnvironmentVariable(kv.Key, kv.Value);
            open();
        }
        finally
        {
            foreach (var kv in saved) Environment.SetEnvironmentVariable(kv.Key, kv.Value);
        }
        for (int i = 0; i < 100 && !File.Exists(written); i++) Thread.Sleep(100);
        return File.ReadAllText(written);
    }

    private static string FindRoot()
    {
        var dir = new DirectoryInfo(BaseDir);
        while (!Directory.Exists(Path.Combine(dir.FullName, "stubs", "SqlServer"))) dir = dir.Parent;
        return dir.FullName;
    }

    public void Dispose()
    {
        if (!_process.HasExited) _process.Kill();
        _process.WaitForExit();
        if (Directory.Exists(Folder)) Directory.Delete(Folder, true);
    }
}
