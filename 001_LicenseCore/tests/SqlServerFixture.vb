''' <summary>
''' Starts stubs/SqlServer (the SQL Server stand-in) on a free 127.0.0.1 port with a temporary data folder,
''' creates the Sistema and Estuder databases from 001_LicenseCore/sql and Password from 002's, and points
''' LORVAVEX.EVRERA's CONFIG at them.
''' </summary>
Public Class SqlServerFixture
    Implements IDisposable

    Private ReadOnly _server As New SqlServerStandIn("002_LORVAVEXEVRERA/sql/Password.sql")

    Public Sub New()
        For Each db In {("Sistema", "dbSatellites.sql"), ("Estuder", "dbBITACORA.sql")}
            LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery("CREATE DATABASE " & db.Item1, _server.ConnectionString("master"))
            LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(File.ReadAllText(Path.Combine(StandIn.Root, "001_LicenseCore", "sql", db.Item2)), _server.ConnectionString(db.Item1))
        Next
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery("INSERT INTO dbTABPASS (INICPW, NOMBREPW, LOGIN, PASET, PUESTO, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) " &
                                                             "VALUES ('ADM', 'ADMIN', 'admin', '-', 1, 1, 1, 31, '*******', '00:00:00', '23:59:00')", _server.ConnectionString("Password"))
        With LORVAVEX.EVRERA.GLOBAL.CONFIG
            .DbPass = "Password" ' Setting DbPass rebuilds PassConnectionString, so it goes first.
            .SystemConnectionString = _server.ConnectionString("Sistema")
            .EstuderConnectionString = _server.ConnectionString("Estuder")
            .PassConnectionString = _server.ConnectionString("Password")
        End With
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
    End Sub
End Class
