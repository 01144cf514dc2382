''' <summary>
''' Starts stubs/SqlServer (the SQL Server stand-in) on a free 127.0.0.1 port with a temporary data folder,
''' creates the Password and System databases from 002_LORVAVEXEVRERA/sql, points CONFIG at them and
''' sets gUsuario (CLS_USUARIO.Insert writes its ID as CREATE_USER). Dispose puts back what CONFIG and gUsuario
''' held before, for the other classes of the UI collection (UiSqlFixture).
''' </summary>
Public Class SqlServerFixture
    Implements IDisposable

    Private ReadOnly _server As Process
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Private ReadOnly Port As Integer
    Private ReadOnly _before As (Pass As String, System As String, User As Global.LORVAVEX.EVRERA.Classes.CLS_USUARIO)

    Public Sub New()
        Dim root As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until Directory.Exists(Path.Combine(root.FullName, "stubs", "SqlServer"))
            root = root.Parent
        Loop
        Dim stub As String = Path.Combine(root.FullName, "stubs", "SqlServer")
        Dim dll As String = Path.Combine(stub, "bin", "Debug", "net10.0", "SqlServer.dll")
        If Not File.Exists(dll) Then Process.Start(New ProcessStartInfo("dotnet", String.Format("build ""{0}"" -nologo -v q", Path.Combine(stub, "SqlServer.csproj"))) With {.UseShellExecute = False}).WaitForExit()
        Directory.CreateDirectory(_folder)
        Dim sql As String = Path.Combine(root.FullName, "002_LORVAVEXEVRERA", "sql")
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        _server = Process.Start(New ProcessStartInfo("dotnet", String.Format("""{0}"" {1} ""{2}"" ""{3}"" ""{4}""", dll, Port, Path.Combine(_folder, "data"), Path.Combine(sql, "Password.sql"), Path.Combine(sql, "System.sql"))) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim line As String
        Do
            line = _server.StandardOutput.ReadLine()
            If line Is Nothing Then Throw New Exception("The SQL Server stand-in did not start.")
        Loop Until line.Contains("listening")
        _before = (Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, Global.LORVAVEX.EVRERA.GLOBAL.gUsuario)
        With Global.LORVAVEX.EVRERA.GLOBAL.CONFIG
            .PassConnectionString = ConnectionString("Password")
            .SystemConnectionString = ConnectionString("System")
        End With
        Global.LORVAVEX.EVRERA.GLOBAL.gUsuario = New Global.LORVAVEX.EVRERA.Classes.CLS_USUARIO With {.ID = 1}
    End Sub

    Private Function ConnectionString(ByVal database As String) As String
        Return String.Format("server=127.0.0.1,{0};uid=sa;pwd=x;database={1}", Port, database)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString = _before.Pass
        Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = _before.System
        Global.LORVAVEX.EVRERA.GLOBAL.gUsuario = _before.User
        If Not _server.HasExited Then _server.Kill()
        _server.Dispose()
        Directory.Delete(_folder, True)
    End Sub
End Class
