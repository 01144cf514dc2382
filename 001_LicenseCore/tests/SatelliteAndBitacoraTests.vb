Public Class SatelliteAndBitacoraTests
    Implements IClassFixture(Of SqlServerFixture)

    <Fact>
    Public Sub Satellite_RegisterListAndUnregister()
        Dim bal As New CLS_SatelliteBAL
        bal.RegisterSatellite("Zalrevik", "2.1")
        Dim listed As CLS_SatelliteInfo = bal.GetSatellites().Single(Function(s) s.ProgramCode = "Zalrevik")
        Assert.Equal("2.1", listed.Version)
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
        Assert.Equal("ADMIN", row("nombrepw").ToString)
        Assert.Equal("Aviso de prueba", row("DESCBITA").ToString)
        Assert.True(bitacora.ExisteEnBitacora(Today, Today, CLS_BitacoraInfo.eType.Satellites))
    End Sub
End Class
