''' <summary>
''' Starts stubs/SqlServer (the SQL Server stand-in) on a free 127.0.0.1 port with a temporary data folder,
''' creates the Sistema, Estuder and Password databases from 001_LicenseCore/sql, and points
''' LORVAVEX.EVRERA's CONFIG at them.
''' </summary>
Public Class SqlServerFixture
    Implements IDisposable

    Private ReadOnly _server As Process
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New()
        Dim root As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until Directory.Exists(Path.Combine(root.FullName, "stubs", "SqlServer"))
            root = root.Parent
        Loop
        Dim stub As String = Path.Combine(root.FullName, "stubs", "SqlServer")
        Dim dll As String = Path.Combine(stub, "bin", "Debug", "net10.0", "SqlServer.dll")
        If Not File.Exists(dll) Then Run("dotnet", String.Format("build ""{0}"" -nologo -v q", Path.Combine(stub, "SqlServer.csproj")))
        Directory.CreateDirectory(_folder)
        Dim sql As String = Path.Combine(root.FullName, "001_LicenseCore", "sql")
        File.WriteAllText(Path.Combine(_folder, "1.sql"), "USE Sistema" & vbLf & "GO" & vbLf & File.ReadAllText(Path.Combine(sql, "dbSatellites.sql")))
        File.WriteAllText(Path.Combine(_folder, "2.sql"), "USE Estuder" & vbLf & "GO" & vbLf & File.ReadAllText(Path.Combine(sql, "dbBITACORA.sql")))
        File.WriteAllText(Path.Combine(_folder, "3.sql"), "USE Password" & vbLf & "GO" & vbLf & "CREATE TABLE dbTABPASS (ID int, nombrepw varchar(50))" & vbLf & "GO" & vbLf & "INSERT INTO dbTABPASS (ID, nombrepw) VALUES (1, 'ADMIN')")
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        _server = Process.Start(New ProcessStartInfo("dotnet", String.Format("""{0}"" {1} ""{2}"" 1.sql 2.sql 3.sql", dll, port, Path.Combine(_folder, "data"))) With {.UseShellExecute = False, .WorkingDirectory = _folder, .RedirectStandardOutput = True})
        Dim line As String
        Do
            line = _server.StandardOutput.ReadLine()
            If line Is Nothing Then
                _server.Kill()
                Throw New Exception("The SQL Server stand-in did not start.")
            End If
        Loop Until line.Contains("listening")
        Dim cs As String = "Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=x"
        With LORVAVEX.EVRERA.GLOBAL.CONFIG
            .DbPass = "Password" ' Setting DbPass rebuilds PassConnectionString, so it goes first.
            .SystemConnectionString = String.Format(cs, port, "Sistema")
            .EstuderConnectionString = String.Format(cs, port, "Estuder")
            .PassConnectionString = String.Format(cs, port, "Password")
        End With
    End Sub

    Private Shared Sub Run(file As String, args As String)
        Using p As Process = Process.Start(New ProcessStartInfo(file, args) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _server.HasExited Then _server.Kill()
        _server.Dispose()
        Directory.Delete(_folder, True)
    End Sub
End Class
