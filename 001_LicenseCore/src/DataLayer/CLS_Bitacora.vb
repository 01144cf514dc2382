' Writes and reads rows of the dbBitacora table through SqlHelper, building SQL text with string
' formatting and passing message values through Funciones.sqlEscape. The constructor takes the
' connection string from the global CONFIG. PushBitacora inserts a row tagged with a
' CLS_BitacoraInfo.eType code. The read methods filter by type and by calendar day, and
' GetBitacora(DataRow) turns each result row into a CLS_BitacoraInfo. CLS_SatelliteBAL pairs
' GetBitacora with PushBitacora to count and record license expiration notices.
Imports LicenseCore.EntityObjects
Imports LicenseCore.EntityObjects.CLS_BitacoraInfo
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Text

Namespace DataLayer
    Public Class CLS_Bitacora

        ''' <summary>
        ''' Stays Nothing when CONFIG or its EstuderConnectionString is missing, so a caller must
        ''' set ConnectionString before any query.
        ''' </summary>
        Private m_ConnectionString As String
        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal Value As String)
                m_ConnectionString = Value
            End Set
        End Property

        Public Sub New()
            If Not LORVAVEX.EVRERA.GLOBAL.CONFIG Is Nothing Then
                If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString) Then
                    m_ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the new row's identity from SCOPE_IDENTITY, or 0 when the connection check fails
        ''' or any step throws, because the exception is caught and LogId keeps its default. The
        ''' date column comes from the server's getdate() while horabita gets the client's short
        ''' time string.
        ''' </summary>
        Public Function PushBitacora(ByVal UserId As Integer, ByVal LogType As eType, ByVal LogMessage As String, ByVal StationName As String) As Integer
            Dim LogId As Integer
            Try
                ' The availability check uses CONFIG.PassConnectionString, while the insert below
                ' runs against this instance's ConnectionString.
                If SqlHelper.VerifyDatabaseConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString) Then
                    Dim Sql As New StringBuilder
                    Sql.AppendLine("insert into dbBitacora (userbita, fhabita, horabita, tipobita, descbita, netbita)")
                    Sql.AppendLine(String.Format("values({0}, getdate(), '{1}', {2}, '{3}', '{4}');", UserId, Now.ToShortTimeString, CInt(LogType), Funciones.sqlEscape(LogMessage), Funciones.sqlEscape(StationName)))
                    Sql.AppendLine("select SCOPE_IDENTITY();")
                    LogId = CInt(SqlHelper.ExecuteScalar(Sql.ToString, ConnectionString))
                Else
                    'No hay conexión a la Base de datos.
                End If
            Catch ex As Exception
            End Try
            Return LogId
        End Function
        ''' <summary>
        ''' Joins each row to dbTABPASS in the database named by CONFIG.DbPass to add the user name,
        ''' keeps type codes below 100 and sorts newest first. Both bounds are formatted without
        ''' time and the row date is cut to midnight, so whole days match: a row at 23:50 on
        ''' FinalDate's day is included.
        ''' </summary>
        Public Function GetSimpleReport(ByVal InitialDate As Date, ByVal FinalDate As Date) As DataTable
            Return SqlHelper.ExecuteDatatable("SELECT b.*, p.nombrepw" & _
                            " FROM dbBITACORA b, " & LORVAVEX.EVRERA.GLOBAL.CONFIG.DbPass & "..dbTABPASS p" & _
                            " WHERE b.USERBITA=p.ID and b.TIPOBITA < 100" & _
                            " AND dateadd(dd, datediff(dd, 0, b.FHABITA), 0) between '" & Format(InitialDate, "MM/dd/yyyy") & "'" & _
                            " and '" & Format(FinalDate, "MM/dd/yyyy") & "' order by b.FHABITA desc;", Me.ConnectionString)
        End Function
        ''' <summary>
        ''' Same report limited to one UserBita value, compared as a quoted string, and returned
        ''' without ordering.
        ''' </summary>
        Public Function GetSimpleReport(ByVal InitialDate As Date, ByVal FinalDate As Date, ByVal UserId As String) As DataTable
            Return SqlHelper.ExecuteDatatable("SELECT b.*, p.nombrepw" & _
                            " FROM dbBITACORA b, " & LORVAVEX.EVRERA.GLOBAL.CONFIG.DbPass & "..dbTABPASS p" & _
                            " WHERE b.USERBITA=p.ID and b.TIPOBITA < 100" & _
                            " AND dateadd(dd, datediff(dd, 0, b.FHABITA), 0) between '" & Format(InitialDate, "MM/dd/yyyy") & "'" & _
                            " and '" & Format(FinalDate, "MM/dd/yyyy") & "'" & _
                            " and UserBita = '" & Funciones.sqlEscape(UserId) & "'" & _
                            ";", Me.ConnectionString)
        End Function
        ''' <summary>
        ''' Verifica la existencia de un registro en la bitácora.
        ''' </summary>
        ''' <param name="InitialDate">Fecha inicial de la bitácora</param>
        ''' <param name="FinalDate">Fecha final de la bitácora</param>
        ''' <param name="TipoBitacora">Tipo de bitacora</param>
        ''' <returns></returns>
        ''' <remarks>20190926</remarks>
        Public Function ExisteEnBitacora(ByVal InitialDate As Date, ByVal FinalDate As Date, ByVal TipoBitacora As eType) As Boolean
            ' The query yields the text '1' or '0', so the result is true only when it is numeric
            ' and positive; a null scalar gives false.
            Dim Resultado As Object
            Resultado = SqlHelper.ExecuteScalar(String.Format("if exists(select id from dbBITACORA b where b.tipobita = {0} and dateadd(dd, datediff(dd, 0, b.FHABITA), 0) between '" & Format(InitialDate, "MM/dd/yyyy") & "'" & _
                                        " and '" & Format(FinalDate, "MM/dd/yyyy") & "')" & _
                                        " select '1'; else select '0';", CInt(TipoBitacora)), Me.ConnectionString)

            Return (Resultado IsNot Nothing AndAlso IsNumeric(Resultado) AndAlso CInt(Resultado) > 0)
        End Function
        ''' <summary>
        ''' Obtiene los registros de la bitácora cuyo mensaje inicia con el mensaje indicado.
        ''' </summary>
        ''' <param name="InitialDate">Fecha inicial de la bitácora</param>
        ''' <param name="FinalDate">Fecha final de la bitácora</param>
        ''' <param name="TipoBitacora">Tipo de bitacora</param>
        ''' <returns></returns>
        ''' <remarks>20190926</remarks>
        Public Function GetBitacora(ByVal InitialDate As Date, ByVal FinalDate As Date, ByVal TipoBitacora As eType, ByVal Mensaje As String) As List(Of CLS_BitacoraInfo)
            ' Stays Nothing when no row matches, so callers get Nothing rather than an empty list;
            ' CLS_SatelliteBAL treats that case as the first notice.
            Dim oBitacoras As List(Of CLS_BitacoraInfo) = Nothing
            ' descbita LIKE 'Mensaje%' matches any message that starts with the given text. The
            ' bounds keep their time of day while the row date is cut to midnight, so a row from
            ' InitialDate's own day matches only when InitialDate is exactly midnight, and a row
            ' from FinalDate's day always matches.
            Dim dtBitacora As DataTable = SqlHelper.ExecuteDatatable(String.Format("select b.* from dbBitacora b where b.Tipobita = {0} and dateadd(dd, datediff(dd, 0, b.FHABITA), 0) between '{1}' and '{2}' and descbita like '{3}%'", CInt(TipoBitacora), Format(InitialDate, "MM/dd/yyyy HH:mm:ss"), Format(FinalDate, "MM/dd/yyyy HH:mm:ss"), Funciones.sqlEscape(Mensaje)), Me.ConnectionString)
            If Not dtBitacora Is Nothing AndAlso dtBitacora.Rows.Count > 0 Then
                oBitacoras = New List(Of CLS_BitacoraInfo)
                For Each oRow As DataRow In dtBitacora.Rows
                    oBitacoras.Add(GetBitacora(oRow))
                Next
            End If
            Return oBitacoras
        End Function
        ''' <summary>
        ''' Maps one dbBitacora row. DBNull columns leave the property at its default (0 or
        ''' Date.MinValue), while DescBita and NetBita become empty strings because DBNull converts
        ''' to an empty string. A Nothing row throws instead of returning Nothing.
        ''' </summary>
        Public Function GetBitacora(ByVal Row As DataRow) As CLS_BitacoraInfo
            If Not Row Is Nothing Then
                Dim Bitacora As New CLS_BitacoraInfo
                With Bitacora
                    If Not IsDBNull(Row.Item("FhaBita")) Then .CreationDate = Row.Item("FhaBita")
                    If Not IsDBNull(Row.Item("Id")) Then .Id = Row.Item("Id")
                    If Not IsDBNull(Row.Item("TipoBita")) Then .LogType = Row.Item("TipoBita")
                    .Message = Row.Item("DescBita").ToString.Trim
                    .Station = Row.Item("NetBita").ToString.Trim
                    If Not IsDBNull(Row.Item("UserBita")) Then .UserId = Row.Item("UserBita")
                End With
                Return Bitacora
            Else
                Throw New Exception("No recibí el registro de datos de la bitácora.")
            End If
        End Function

    End Class
End Namespace
