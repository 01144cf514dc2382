''' <summary>
''' Runs both service proxies against the local licence server started by LicenseServerFixture and
''' checks how each reports a refusal: Nothing for lookups, a non-empty message for validity and
''' registration checks, and an exception naming the operation for RecoverSecurityCode.
''' </summary>
Public Class LicenseRefusalTests
    Implements IClassFixture(Of LicenseServerFixture)

    Private Const Key As String = "AAAA-BBBB-CCCC-DDDD"

    <Fact>
    Public Sub LicenseKey_IsRefusedByTheLicenseService()
        Dim proxy As New CLS_LicenseServiceProxy
        Assert.Equal(CLS_LicenseServiceProxy.eActiveService.Minetra_Com_Mx, proxy.LicenseServiceActive())
        Assert.Null(proxy.GetLicense(Key))
        Assert.False(String.IsNullOrEmpty(proxy.VerifyLicenseExpiration(Key)))
        ' ThrowsAny accepts any exception type, so only the message text is pinned.
        Assert.Contains("RecoverSecurityCode", Assert.ThrowsAny(Of Exception)(Function() proxy.RecoverSecurityCode(1)).Message)
    End Sub

    <Fact>
    Public Sub ProgramKey_IsRefusedByTheLicenciasService()
        Dim proxy As New CLS_LicenciasProxy
        Assert.False(String.IsNullOrEmpty(proxy.ProgramSerialKeyIsValidForRegister("ServerZero", Key)))
        Assert.Null(proxy.GetProgramSerialKeyByPcMac("L", "ServerZero", "02FC00000001"))
        Assert.False(String.IsNullOrEmpty(proxy.RegisterProgramSerialKey("L", "ServerZero", Key, "02FC00000001")))
    End Sub
End Class
