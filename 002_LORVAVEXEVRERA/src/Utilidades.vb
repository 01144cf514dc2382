''' <summary>
''' Acceso sin calificar a las funciones de codificación de Funciones.
''' </summary>
Public Module Utilidades
    Public Function Codifica_(ByVal txt As String, Optional ByVal use_old_method As Boolean = False) As String
        Return Funciones.Codifica_(txt, use_old_method)
    End Function

    Public Function Decodifica_(ByVal txt As String) As String
        Return Funciones.Decodifica_(txt)
    End Function
End Module
