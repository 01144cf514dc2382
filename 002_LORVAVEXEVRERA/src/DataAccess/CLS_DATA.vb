Imports System.Data.SqlClient

Namespace DataAccess
''' <summary>
''' Provee funciones de conexion para acceso a datos
''' </summary>
Public Class CLS_DATA
    Inherits CLS_SQL_DATA

    ''' <summary>
    ''' Adds nothing to CLS_SQL_DATA. Each constructor passes its arguments to the matching base
    ''' constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(StringConnection As String)
        MyBase.New(StringConnection)
    End Sub

    Public Sub New(PathConfig As String, Registro As Integer)
        MyBase.New(PathConfig, Registro)
    End Sub

End Class
End Namespace
