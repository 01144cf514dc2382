''' <summary>
''' Starts stubs/SqlServer (the SQL Server stand-in) on a free 127.0.0.1 port with a temporary data
''' folder, creates the Password and System databases from 002_LORVAVEXEVRERA/sql, adds one user
''' (login "ana", password set through CLS_USUARIO.SetPassword) and points [GLOBAL].CONFIG at them.
''' </summary>
Public Class UiSqlFixture
    Implements IDisposable

    Public Const Login As String = "ana", Password As String = "Secreto1"
    Private ReadOnly _server As System.Diagnostics.Process
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New()
        Dim root As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until Directory.Exists(Path.Combine(root.FullName, "stubs", "SqlServer"))
            root = root.Parent
        Loop
        Dim stub As String = Path.Combine(root.FullName, "stubs", "SqlServer")
        Dim dll As String = Path.Combine(stub, "bin", "Debug", "net10.0", "SqlServer.dll")
        If Not File.Exists(dll) Then System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("dotnet", String.Format("build ""{0}"" -nologo -v q", Path.Combine(stub, "SqlServer.csproj"))) With {.UseShellExecute = False}).WaitForExit()
        Dim sql As String = Path.Combine(root.FullName, "002_LORVAVEXEVRERA", "sql")
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        Directory.CreateDirectory(_folder)
        _server = System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("dotnet", String.Format("""{0}"" {1} ""{2}"" ""{3}"" ""{4}""", dll, port, Path.Combine(_folder, "data"), Path.Combine(sql, "Password.sql"), Path.Combine(sql, "System.sql"))) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim line As String
        Do
            line = _server.StandardOutput.ReadLine()
            If line Is Nothing Then Throw New Exception("The SQL Server stand-in did not start.")
        Loop Until line.Contains("listening")
        Dim cs As String = "Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=x"
        LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString = String.Format(cs, port, "Password")
        LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = String.Format(cs, port, "System")
        Exec("INSERT INTO dbTABPUESS (CVEPUESS, DESPUESS, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) VALUES ('VENTAS', 'Ventas', 5, 1, 31, '*******', '00:00:00', '23:59:00')")
        Exec("INSERT INTO dbTABPUESS (CVEPUESS, DESPUESS, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) VALUES ('NOCHE', 'Sin dias', 5, 1, 31, '       ', '00:00:00', '23:59:00')")
        Exec("INSERT INTO dbTABPASS (INICPW, NOMBREPW, LOGIN, PASET, EMAIL, PUESTO, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) " &
             "VALUES ('ANA', 'ANA LOPEZ', 'ana', '-', '', 1, 1, 1, 31, '*******', '00:00:00', '23:59:00')")
        Exec("INSERT INTO dbTABPASS (INICPW, NOMBREPW, LOGIN, PASET, EMAIL, PUESTO, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) " &
             "VALUES ('BEN', 'BENITO DIAZ', 'ben', '-', '', 2, 5, 1, 31, '       ', '00:00:00', '23:59:00')")
        Exec("INSERT INTO dbTABPASS (INICPW, NOMBREPW, LOGIN, PASET, EMAIL, PUESTO, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) " &
             "VALUES ('CRU', 'CRUZ PEREZ', 'cruz', '-', '', 1, 5, 1, 31, '*******', '00:00:00', '23:59:00')")
        Exec("INSERT INTO dbGROUPS (GROUP_NAME, GROUP_DESCRIPTION, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) VALUES ('VENTAS', 'Ventas', 5, 1, 31, '*******', '00:00:00', '23:59:00')")
        Exec("INSERT INTO dbGROUPS (GROUP_NAME, GROUP_DESCRIPTION, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) VALUES ('NOCHE', 'Sin dias', 5, 1, 31, '       ', '00:00:00', '23:59:00')")
        Exec("INSERT INTO dbREL_GROUP_USER (GROUP_ID, USER_ID) VALUES (1, 1)")
        Exec("INSERT INTO dbREL_GROUP_USER (GROUP_ID, USER_ID) VALUES (2, 2)")
        Exec("INSERT INTO dbREL_GROUP_USER (GROUP_ID, USER_ID) VALUES (1, 3)")
        For Each who In {"ANA", "BEN", "CRU"}
            Dim u As New LORVAVEX.EVRERA.Classes.CLS_USUARIO With {.Iniciales = who}
            u.SetPassword(Password)
        Next
    End Sub

    Public Shared Function Exec(ByVal sql As String) As Integer
        Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString)
    End Function

    Public Shared Function Query(ByVal sql As String) As DataTable
        Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _server.HasExited Then _server.Kill()
        _server.Dispose()
        Try
            Directory.Delete(_folder, True)
        Catch
        End Try
    End Sub
End Class

<CollectionDefinition("UI")>
Public Class UiCollection
    Implements ICollectionFixture(Of UiSqlFixture)
End Class
