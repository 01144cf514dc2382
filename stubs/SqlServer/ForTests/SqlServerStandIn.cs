// Test helper, not a stand-in: starts the SQL Server stand-in (stubs/SqlServer, built first if it is not) for the test
// projects, on a free 127.0.0.1 port with a temporary data folder, and stops it on Dispose.
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;

public sealed class SqlServerStandIn : IDisposable
{
    /// <summary>The repository's root folder.</summary>
    public static readonly string Root = FindRoot();
    public readonly int Port;
    private readonly string _folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
    private readonly Process _server;

    /// <summary>Runs the scripts (paths from Root) before the stand-in listens.</summary>
    public SqlServerStandIn(params string[] scripts)
    {
        string stub = Path.Combine(Root, "stubs", "SqlServer"), dll = Path.Combine(stub, "bin", "Debug", "net10.0", "SqlServer.dll");
        if (!File.Exists(dll)) Process.Start(new ProcessStartInfo("dotnet", $"build \"{stub}\" -nologo -v q") { UseShellExecute = false }).WaitForExit();
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        Port = ((IPEndPoint)listener.LocalEndpoint).Port;
        listener.Stop();
        string args = string.Concat(scripts.Select(s => $" \"{Path.Combine(Root, s)}\""));
        _server = Process.Start(new ProcessStartInfo("dotnet", $"\"{dll}\" {Port} \"{_folder}\"{args}") { UseShellExecute = false, RedirectStandardOutput = true });
        string line;
        do if ((line = _server.StandardOutput.ReadLine()) == null) throw new Exception("The SQL Server stand-in did not start.");
        while (!line.Contains("listening"));
    }

    public string ConnectionString(string database) => $"server=127.0.0.1,{Port};uid=sa;pwd=x;database={database}";

    private static string FindRoot()
    {
        var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
        while (!Directory.Exists(Path.Combine(dir.FullName, "stubs", "SqlServer"))) dir = dir.Parent;
        return dir.FullName;
    }

    public void Dispose()
    {
        if (!_server.HasExited) _server.Kill();
        _server.WaitForExit();
        Directory.Delete(_folder, true);
    }
}
