Namespace Domain
    ''' <summary>
    ''' Clase base de las entidades de dominio (CORE).
    ''' </summary>
    Public Class EntidadBase
    End Class

    ''' <summary>
    ''' Lee entidades T de la base del sistema: cada fila del SELECT llena las propiedades de igual nombre.
    ''' </summary>
    Public Class EntidadBase(Of T As New)
        Public Shared Function Obtener(ByVal sql As String) As List(Of T)
            Dim lista As New List(Of T)
            Dim mapper As New BusinessLayer.CLS_EntityObject()
            For Each row As DataRow In DataAccess.SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.SystemConnectionString).Rows
                Dim item As Object = New T()
                mapper.FillEntityObject(item, row)
                lista.Add(CType(item, T))
            Next
            Return lista
        End Function
    End Class
End Namespace
