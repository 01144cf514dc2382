' Entity for rows of tbl_PAT_EquipoClona, with two lookups that load every such row for one patio
' id, sorted by iNumEquipo. Each lookup builds a SELECT line by line in a StringBuilder, writes
' the id in as literal text, passes the finished string to EntidadBase(Of ClsEquipoClona).Obtener
' and returns that list as is. The instance method and the Shared one differ only in how they
' filter: a direct WHERE on iIDPatio, or an inner join to tbl_PAT_Patio.
Namespace CORE
Public Class ClsEquipoClona
    Inherits Domain.EntidadBase



    ''' <summary>
    ''' These properties line up with the columns both queries select; iIDUsuarioRegistra is
    ''' selected too but has no property declared in this class.
    ''' </summary>
    Public Property iNumConsecutivo As Integer
    Public Property iNumEquipo As Integer
    Public Property iTipoEquipo As Integer
    Public Property iTipoSubEstacion As Integer
    Public Property iMagnitud As Integer
    Public Property fPorcentajeCu As Double
    Public Property fIncremento As Double
    Public Property mComentarios As String
    Public Property iPosicionCol As Integer


    ''' <summary>
    ''' Obtiene la informmacion del equipo clona
    ''' </summary>
    ''' <param name="iConsecutivo">Consecutivo del patio</param>
    ''' <returns>Coleccion de equipos</returns>
    Public Function ObtenerItem(ByVal iConsecutivo As Integer) As System.Collections.Generic.List(Of ClsEquipoClona)

        Dim sSQL As String = String.Empty

        Dim consulta As New System.Text.StringBuilder
        consulta.AppendLine("SELECT EC.[iNumConsecutivo]")
        consulta.AppendLine(",EC.[iNumEquipo]")
        consulta.AppendLine(",EC.[iTipoEquipo]")
        consulta.AppendLine(",EC.[iTipoSubEstacion]")
        consulta.AppendLine(",EC.[iMagnitud]")
        consulta.AppendLine(",EC.[fPorcentajeCu]")
        consulta.AppendLine(",EC.[fIncremento]")
        consulta.AppendLine(",EC.[mComentarios]")
        consulta.AppendLine(",EC.[iIDUsuarioRegistra]")
        consulta.AppendLine(",EC.[iPosicionCol]")
        consulta.AppendLine("FROM tbl_PAT_EquipoClona EC")
        ' The id is written into the SQL as text, so 42 gives WHERE EC.iIDPatio = 42; no query
        ' parameters are used.
        consulta.AppendLine("WHERE EC.iIDPatio = " & iConsecutivo.ToString)
        consulta.AppendLine("ORDER BY EC.[iNumEquipo]")

        sSQL = consulta.ToString()

        Dim ListaEquipos As System.Collections.Generic.List(Of ClsEquipoClona) = EntidadBase(Of ClsEquipoClona).Obtener(sSQL)

        Return ListaEquipos
    End Function

    ''' <summary>
    ''' Obtiene la informmacion del equipo clona
    ''' </summary>
    ''' <param name="iConsecutivo">Consecutivo del patio</param>
    ''' <returns>Coleccion de equipos</returns>
    Public Shared Function ObtenerItemEquipoClona(iConsecutivo As Integer) As System.Collections.Generic.List(Of ClsEquipoClona)

        Dim sSQL As String = String.Empty

        Dim consulta As New System.Text.StringBuilder
        consulta.AppendLine("SELECT Equipos.iNumConsecutivo")
        consulta.AppendLine(",Equipos.[iNumEquipo]")
        consulta.AppendLine(",Equipos.[iTipoEquipo]")
        consulta.AppendLine(",Equipos.[iTipoSubEstacion]")
        consulta.AppendLine(",Equipos.[iMagnitud]")
        consulta.AppendLine(",Equipos.[fPorcentajeCu]")
        consulta.AppendLine(",Equipos.[fIncremento]")
        consulta.AppendLine(",Equipos.[mComentarios]")
        consulta.AppendLine(",Equipos.[iIDUsuarioRegistra]")
        consulta.AppendLine(",Equipos.[iPosicionCol]")
        consulta.AppendLine("FROM tbl_PAT_EquipoClona Equipos")
        ' The inner join keeps equipment rows only when a tbl_PAT_Patio row with that
        ' iNumConsecutivo exists, unlike ObtenerItem, which filters on iIDPatio alone; & turns the
        ' id into text, so 42 gives ... = 42.
        consulta.AppendLine("JOIN tbl_PAT_Patio Pat ON EQUIPOS.iIDPatio = Pat.iNumConsecutivo AND Pat.iNumConsecutivo = " & iConsecutivo)
        consulta.AppendLine("ORDER BY Equipos.[iNumEquipo]")

        sSQL = consulta.ToString()

        Dim ListaEquipos As System.Collections.Generic.List(Of ClsEquipoClona) = EntidadBase(Of ClsEquipoClona).Obtener(sSQL)

        Return ListaEquipos
    End Function


    ''' <summary>
    ''' Parameterless constructor with no setup; every property starts at its type's default (0, 0.0
    ''' or Nothing).
    ''' </summary>
    Public Sub New()

    End Sub
End Class
End Namespace
