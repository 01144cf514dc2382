// Test helper, not a stand-in: starts the SQL Server stand-in (stubs/SqlServer, built first if it is not) for the test
// projects, through StandIn on a free 127.0.0.1 port with a temporary data folder, and stops it on Dispose.
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;

public sealed class SqlServerStandIn : IDisposable
{
    private readonly StandIn _server;
    public int Port => _server.Port;

    /// <summary>Runs the scripts (paths from StandIn.Root) before the stand-in listens.</summary>
    public SqlServerStandIn(params string[] scripts)
    {
        string stub = Path.Combine(StandIn.Stubs, "SqlServer"), dll = Path.Combine(stub, "bin", "Debug", "net10.0", "SqlServer.dll");
        if (!File.Exists(dll)) Process.Start(new ProcessStartInfo("dotnet", $"build \"{stub}\" -nologo -v q") { UseShellExecute = false }).WaitForExit();
        _server = new StandIn("dotnet", $"\"{dll}\" {{port}} \"{{folder}}\"" + string.Concat(scripts.Select(s => $" \"{Path.Combine(StandIn.Root, s)}\"")));
    }

    public string ConnectionString(string database) => $"server=127.0.0.1,{Port};uid=sa;pwd=x;database={database}";

    public void Dispose() => _server.Dispose();
}
