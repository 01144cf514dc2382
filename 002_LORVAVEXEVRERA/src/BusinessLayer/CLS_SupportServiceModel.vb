Imports System.ServiceModel

Namespace BusinessLayer
    ''' <summary>
    ''' Enlace y dirección del servicio de estadísticas (WCF). La dirección sale del ajuste StatisticalServiceUrl;
    ''' con https se envían usuario y contraseña en el mensaje, con http no hay seguridad. El contrato lo fija la
    ''' clase cliente que recibe el enlace.
    ''' </summary>
    Public Class CLS_SupportServiceModel
        Public ReadOnly Property WSHttpBinding_ As WSHttpBinding
        Public ReadOnly Property EndpointAddress_ As EndpointAddress

        Public Sub New(ByVal ContractName As String)
            Dim url As String = My.Settings.StatisticalServiceUrl
            If url.StartsWith("https:", StringComparison.OrdinalIgnoreCase) Then
                WSHttpBinding_ = New WSHttpBinding(SecurityMode.TransportWithMessageCredential)
                WSHttpBinding_.Security.Message.ClientCredentialType = MessageCredentialType.UserName
            Else
                WSHttpBinding_ = New WSHttpBinding(SecurityMode.None)
            End If
            EndpointAddress_ = New EndpointAddress(url)
        End Sub
    End Class
End Namespace
