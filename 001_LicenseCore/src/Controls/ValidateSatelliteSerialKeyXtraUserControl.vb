Namespace Controls
''' <summary>
''' The serial key box of ValidateLicenseSerialKeyXtraUserControl for a satellite product: the key is
''' checked with the licence service (SatelliteSerialIsValidForRegister) instead of CLS_LicenciasProxy.
''' </summary>
Public Class ValidateSatelliteSerialKeyXtraUserControl
    Inherits ValidateLicenseSerialKeyXtraUserControl

    Public Shadows Property LicenseServiceProxy As LicenseCore.BusinessLayer.CLS_LicenseServiceProxy

    Protected Overrides Function SerialKeyIsValidForRegister(ByVal SerialKey As String) As String
        If Me.LicenseServiceProxy Is Nothing Then Me.LicenseServiceProxy = New LicenseCore.BusinessLayer.CLS_LicenseServiceProxy
        ' With no active service nothing would be asked and the key would pass, so one is looked for first.
        If Me.LicenseServiceProxy.ActiveService = BusinessLayer.CLS_LicenseServiceProxy.eActiveService.Ninguno AndAlso
           Me.LicenseServiceProxy.LicenseServiceActive() = BusinessLayer.CLS_LicenseServiceProxy.eActiveService.Ninguno Then
            Return "El servicio de licenciamiento no está disponible."
        End If
        Return Me.LicenseServiceProxy.SatelliteSerialIsValidForRegister(Me.ProgramCode, SerialKey)
    End Function
End Class
End Namespace
