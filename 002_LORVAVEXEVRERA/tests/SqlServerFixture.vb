''' <summary>
''' Starts stubs/SqlServer (the SQL Server stand-in) on a free 127.0.0.1 port with a temporary data folder,
''' creates the Password and System databases from 002_LORVAVEXEVRERA/sql, points CONFIG at them and
''' sets gUsuario (CLS_USUARIO.Insert writes its ID as CREATE_USER). Dispose puts back what CONFIG and gUsuario
''' held before, for the other classes of the UI collection (UiSqlFixture).
''' </summary>
Public Class SqlServerFixture
    Implements IDisposable

    Private ReadOnly _server As New SqlServerStandIn("002_LORVAVEXEVRERA/sql/Password.sql", "002_LORVAVEXEVRERA/sql/System.sql")
    Private ReadOnly _before As (Pass As String, System As String, User As Global.LORVAVEX.EVRERA.Classes.CLS_USUARIO)

    Public Sub New()
        _before = (Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, Global.LORVAVEX.EVRERA.GLOBAL.gUsuario)
        Use(_server.ConnectionString("Password"), _server.ConnectionString("System"))
        Global.LORVAVEX.EVRERA.GLOBAL.gUsuario = New Global.LORVAVEX.EVRERA.Classes.CLS_USUARIO With {.ID = 1}
    End Sub

    ''' <summary>Points CONFIG's connection strings, and the fields the data classes read, at pass and system.</summary>
    Private Shared Sub Use(ByVal pass As String, ByVal system As String)
        With Global.LORVAVEX.EVRERA.GLOBAL.CONFIG
            .PassConnectionString = pass : .CONN_STRING_PASS = pass
            .SystemConnectionString = system : .CONN_STRING_SIST = system
        End With
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Use(_before.Pass, _before.System)
        Global.LORVAVEX.EVRERA.GLOBAL.gUsuario = _before.User
        _server.Dispose()
    End Sub
End Class
