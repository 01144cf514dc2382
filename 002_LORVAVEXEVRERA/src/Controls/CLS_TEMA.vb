Namespace Classes
''' <summary>
''' Subjects (systems) of dbTEMAS, which Preguntar offers in its F4 lookup.
''' </summary>
Public Class CLS_TEMA
    ''' <summary>All subjects with columns id and DESSIS99, sorted by DESSIS99.</summary>
    Public Shared Function GetAllSubjects_() As DataTable
        Return DataAccess.SqlHelper.ExecuteDatatable("SELECT id, DESSIS99 FROM dbTEMAS ORDER BY DESSIS99", [GLOBAL].CONFIG.CONN_STRING_PASS)
    End Function
End Class
End Namespace
