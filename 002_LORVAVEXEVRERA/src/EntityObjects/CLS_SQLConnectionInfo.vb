Namespace EntityObjects
    ''' <summary>
    ''' Datos de conexión a una base de SQL Server (autenticación SQL).
    ''' </summary>
    Public Class CLS_SQLConnectionInfo
        Public Property Server As String
        Public Property UserName As String
        Public Property Password As String
        Public Property Database As String
    End Class
End Namespace
