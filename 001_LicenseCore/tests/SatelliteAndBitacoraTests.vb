''' <summary>
''' Runs against the Sistema, Estuder and Password databases that SqlServerFixture creates and
''' points CONFIG at. It checks three things: unregistering a satellite hides it from the list but
''' keeps its record as inactive; a bitacora entry appears in the day's report under the fixture's
''' user; and a failing project deletion leaves the project's database in place.
''' </summary>
Public Class SatelliteAndBitacoraTests
    Implements IClassFixture(Of SqlServerFixture)

    <Fact>
    Public Sub Satellite_RegisterListAndUnregister()
        Dim bal As New CLS_SatelliteBAL
        bal.RegisterSatellite("Zalrevik", "2.1")
        Dim listed As CLS_SatelliteInfo = bal.GetSatellites().Single(Function(s) s.ProgramCode = "Zalrevik")
        Assert.Equal("2.1", listed.Version)
        ' Expiry is expected at Today.AddMonths(1), so a registration gets one calendar month,
        ' clamped by AddMonths on shorter months.
        Assert.Equal(Today.AddMonths(1), listed.ExpirationDate)
        bal.UnregisterSatellite("Zalrevik")
        Assert.DoesNotContain(bal.GetSatellites(), Function(s) s.ProgramCode = "Zalrevik")
        Assert.False(bal.GetSatellite("Zalrevik").IsActive)
    End Sub

    <Fact>
    Public Sub Bitacora_PushAndReport()
        Dim bitacora As New LicenseCore.DataLayer.CLS_Bitacora
        Dim id As Integer = bitacora.PushBitacora(1, CLS_BitacoraInfo.eType.Satellites, "Aviso de prueba", "EQUIPO1")
        Assert.True(id > 0)
        Dim row As DataRow = bitacora.GetSimpleReport(Today, Today).Rows.Cast(Of DataRow).Single(Function(r) CInt(r("ID")) = id)
        ' ADMIN is the NOMBREPW of the single dbTABPASS row the fixture inserts.
        Assert.Equal("ADMIN", row("nombrepw").ToString)
        Assert.Equal("Aviso de prueba", row("DESCBITA").ToString)
        Assert.True(bitacora.ExisteEnBitacora(Today, Today, CLS_BitacoraInfo.eType.Satellites))
    End Sub

    <Fact>
    Public Sub DeleteProject_KeepsDatabasesWhenTheirUseIsUnknown()
        Dim cs As String = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        ' Replacing Sistema in the fixture's connection string retargets it at master here, and at
        ' Proyecto below; this relies on the database name being written as Sistema there.
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery("CREATE DATABASE Proyecto", cs.Replace("Sistema", "master"))
        Dim project As New CLS_ProjectInfo With {.Id = 7, .PasswordServer = New SqlClient.SqlConnectionStringBuilder(cs).DataSource, .PasswordUser = "sa", .PasswordPassword = "x", .PasswordDatabase = "Proyecto"}
        ' The licence service can't be reached through this proxy, so the database use is unknown.
        Dim proxy As New CLS_LicenseServiceProxy With {.ActiveService = CLS_LicenseServiceProxy.eActiveService.Minetra_Com_Mx, .Proxy = New ClosedProxy()}
        Assert.ThrowsAny(Of Exception)(Function() proxy.DeleteProject(project))
        ' A successful SELECT 1 on Proyecto shows the database survived the failed deletion.
        Assert.Equal(1, CInt(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar("SELECT 1", cs.Replace("Sistema", "Proyecto"))))
    End Sub

    ''' <summary>A proxy on a closed port, used for 127.0.0.1 too (a WebProxy is bypassed there).</summary>
    Private Class ClosedProxy
        Inherits Net.WebProxy
        Implements Net.IWebProxy

        Public Sub New()
            MyBase.New("http://127.0.0.1:9")
        End Sub

        ''' <summary>
        ''' Shadows together with Implements re-maps IWebProxy to these members, so the HTTP stack
        ''' calls them instead of WebProxy's. Returning False stops loopback hosts from bypassing
        ''' the proxy.
        ''' </summary>
        Public Shadows Function IsBypassed(ByVal host As Uri) As Boolean Implements Net.IWebProxy.IsBypassed
            Return False
        End Function

        Public Shadows Function GetProxy(ByVal destination As Uri) As Uri Implements Net.IWebProxy.GetProxy
            Return Address
        End Function
    End Class
End Class
