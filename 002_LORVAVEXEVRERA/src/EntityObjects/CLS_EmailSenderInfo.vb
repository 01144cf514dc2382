Namespace EntityObjects
    ''' <summary>
    ''' Configuración y contenido de un correo para CLS_Email.SendEmailMessage.
    ''' </summary>
    Public Class CLS_EmailSenderInfo
        Public Property SmtpServer As String
        ''' <summary>
        ''' An Integer property, so it reads 0 until it is assigned.
        ''' </summary>
        Public Property SmtpPort As Integer
        Public Property SmtpLogin As String
        Public Property SmtpPassword As String
        Public Property Sender As String
        Public Property DisplayName As String
        Public Property Subject As String
        Public Property Body As String
        ''' <summary>
        ''' When False, Body is treated as plain text rather than HTML.
        ''' </summary>
        Public Property UseHtml As Boolean
        Public Property HighPriority As Boolean
        Public Property EnableSSL As Boolean
        ''' <summary>
        ''' Both collections start as Nothing; a caller must create them before adding attachment
        ''' paths or recipient addresses.
        ''' </summary>
        Public Property AttachmentList As Specialized.StringCollection
        Public Property ReceiverList As Specialized.StringCollection
    End Class
End Namespace
