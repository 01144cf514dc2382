Imports LORVAVEX.EVRERA.DataAccess

Namespace Classes
    ''' <summary>
    ''' Catálogo de sistemas (dbSISTEM99: ID, CVESIS99, ...) en la base de passwords.
    ''' </summary>
    Public Class CLS_SISTEMA
        Public Shared Function GetAllSistemas_() As DataTable
            Return SqlHelper.ExecuteDatatable("SELECT * FROM dbSISTEM99 ORDER BY ID", [GLOBAL].CONFIG.PassConnectionString)
        End Function
    End Class
End Namespace
