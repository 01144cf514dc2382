Namespace BusinessLayer
    ''' <summary>
    ''' Datos de una petición EXECUTE_PROCESS: programa a ejecutar y sus parámetros.
    ''' </summary>
    Public Class CLS_ExcuteApp_Info
        Public Property ApplicationPath As String
        Public Property Params As String
    End Class
End Namespace
