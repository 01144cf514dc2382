' Stores one dbSatellites row per ProgramCode and converts rows into CLS_SatelliteInfo objects for
' CLS_SatelliteBAL. SerialKey and ExpirationDate are written through CLS_Encryption.Encrypt and
' read back through CLS_Encryption.Decrypt, so those columns hold encoded text rather than SQL
' dates and can only be compared after GetSatellite(DataRow) decodes them. Each Register method
' sends one batch that inserts the row when the ProgramCode is new and updates it otherwise.
' UnRegisterSatellite only clears IsActive, which hides the row from GetSatellites but not from
' GetSatellite(ProgramCode).
Imports LicenseCore.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Text

Namespace DataLayer
    Public Class CLS_SatelliteDAL
        ''' <summary>
        ''' Filled from CONFIG.SystemConnectionString by the constructor when that value is present;
        ''' CLS_SatelliteBAL reads and writes it through its own ConnectionString property.
        ''' </summary>
        Dim _ConnectionString As String
        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal value As String)
                _ConnectionString = value
            End Set
        End Property
        Public Sub New()
            If Not LORVAVEX.EVRERA.GLOBAL.CONFIG Is Nothing Then
                If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                    ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                End If
            End If
        End Sub
        ''' <summary>
        ''' Builds a CLS_SatelliteInfo from one row and returns Nothing for a Nothing row. When the
        ''' decoded expiration text is empty or not a date, the expiration falls back to
        ''' CreationDate plus one month. AddMonths clamps to the month's last day, so a CreationDate
        ''' on day 31 followed by a 30-day month gives day 30. A DBNull CreationDate gives one month
        ''' after Date.MinValue.
        ''' </summary>
        Public Function GetSatellite(ByVal Row As DataRow) As CLS_SatelliteInfo
            If Not Row Is Nothing Then
                Dim Satellite As New CLS_SatelliteInfo
                With Satellite
                    .ProgramCode = Row("ProgramCode").ToString.Trim
                    .SerialKey = CLS_Encryption.Decrypt(Row("SerialKey").ToString.Trim)
                    If Not IsDBNull(Row("CreationDate")) Then .CreationDate = Row("CreationDate")
                    If Not IsDBNull(Row("IsActive")) Then .IsActive = Row("IsActive")
                    Dim sTemp As String = CLS_Encryption.Decrypt(Row("ExpirationDate").ToString.Trim)
                    If Not String.IsNullOrEmpty(sTemp) AndAlso IsDate(sTemp) Then
                        .ExpirationDate = CDate(sTemp)
                    Else
                        .ExpirationDate = .CreationDate.AddMonths(1)
                    End If
                    ' The Contains check lets a row from a query without a Version column map
                    ' without an exception.
                    If Row.Table.Columns.Contains("Version") AndAlso Not IsDBNull(Row("Version")) Then .Version = Row("Version").ToString
                End With
                Return Satellite
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Returns only the first matching row, or Nothing when none exists; inactive rows are
        ''' included because there is no IsActive filter.
        ''' </summary>
        Public Function GetSatellite(ByVal ProgramCode As String) As CLS_SatelliteInfo
            Dim ResultSatellite As CLS_SatelliteInfo = Nothing
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from dbSatellites where ProgramCode = '{0}'", Funciones.sqlEscape(ProgramCode)), ConnectionString)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ResultSatellite = GetSatellite(dt.Rows(0))
            End If
            Return ResultSatellite
        End Function
        ''' <summary>
        ''' Lists active rows only and reads CONFIG.SystemConnectionString directly, so a value set
        ''' through ConnectionString has no effect here. Returns an empty list, not Nothing, when no
        ''' rows come back.
        ''' </summary>
        Public Function GetSatellites() As List(Of CLS_SatelliteInfo)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable("select * from dbSatellites where IsActive = 1", LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            Dim lst As New List(Of CLS_SatelliteInfo)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                For Each Row As DataRow In dt.Rows
                    lst.Add(GetSatellite(Row))
                Next
            End If
            Return lst
        End Function
        ''' <summary>
        ''' Same as the overload above, but runs against the given connection string, which shadows
        ''' the ConnectionString property inside this method.
        ''' </summary>
        Public Function GetSatellites(ByVal ConnectionString As String) As List(Of CLS_SatelliteInfo)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable("select * from dbSatellites where IsActive = 1", ConnectionString)
            Dim lst As New List(Of CLS_SatelliteInfo)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                For Each Row As DataRow In dt.Rows
                    lst.Add(GetSatellite(Row))
                Next
            End If
            Return lst
        End Function
        ''' <summary>
        ''' A new row starts with IsActive = 1, no SerialKey and an encoded expiration one month
        ''' from now. For an existing row only IsActive and Version change, so a stored SerialKey
        ''' and expiration survive re-registration. Returns True once the batch runs; database
        ''' errors are not caught here.
        ''' </summary>
        Public Function RegisterSatellite(ByVal ProgramCode As String, ByVal Version As String) As Boolean
            If String.IsNullOrEmpty(ProgramCode) Then Throw New Exception("No recibi el codigo del producto a registrar.")
            Dim sSQL As New StringBuilder
            sSQL.AppendLine(String.Format("if not exists(select programcode from dbSatellites where programcode = '{0}')", Funciones.sqlEscape(ProgramCode)))
            sSQL.AppendLine("begin")
            sSQL.AppendLine("Insert into dbSatellites (ProgramCode, CreationDate, IsActive, ExpirationDate, [Version])")
            sSQL.AppendLine(String.Format("values('{0}', getdate(), 1, '{1}', '{2}')", Funciones.sqlEscape(ProgramCode), CLS_Encryption.Encrypt(Format(Now.AddMonths(1), "yyyy-MM-dd")), Funciones.sqlEscape(Version)))
            sSQL.AppendLine("end")
            sSQL.AppendLine("else")
            sSQL.AppendLine(String.Format("update dbSatellites set IsActive = 1, [Version]= '{1}' where ProgramCode = '{0}'", Funciones.sqlEscape(ProgramCode), Funciones.sqlEscape(Version)))
            SqlHelper.ExecuteNonQuery(sSQL.ToString, ConnectionString)
            Return True
        End Function
        ''' <summary>
        ''' Both arguments are required. The row is inserted or overwritten with the encoded
        ''' SerialKey, IsActive = 1 and the fixed FechaVigencia expiration; Version is left
        ''' untouched.
        ''' </summary>
        Public Function RegisterSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As Boolean
            If String.IsNullOrEmpty(ProgramCode) Then Throw New Exception("No recibi el codigo del producto a registrar.")
            If String.IsNullOrEmpty(SerialKey) Then Throw New Exception("No recibi el serial key que desea registrar.")
            Dim FechaVigencia As New Date(2999, 12, 12)
            Dim sSQL As New StringBuilder
            sSQL.AppendLine(String.Format("if not exists(select programcode from dbSatellites where programcode = '{0}')", Funciones.sqlEscape(ProgramCode)))
            sSQL.AppendLine("begin")
            sSQL.AppendLine("Insert into dbSatellites (ProgramCode, SerialKey, CreationDate, IsActive, ExpirationDate)")
            sSQL.AppendLine(String.Format("values('{0}', '{1}', getdate(), 1, '{2}')", Funciones.sqlEscape(ProgramCode), Funciones.sqlEscape(CLS_Encryption.Encrypt(SerialKey)), CLS_Encryption.Encrypt(Format(FechaVigencia, "yyyy-MM-dd"))))
            sSQL.AppendLine("end")
            sSQL.AppendLine("else")
            sSQL.AppendLine(String.Format("update dbSatellites set SerialKey = '{0}', IsActive = 1, ExpirationDate = '{1}' where ProgramCode = '{2}'", Funciones.sqlEscape(CLS_Encryption.Encrypt(SerialKey)), CLS_Encryption.Encrypt(Format(FechaVigencia, "yyyy-MM-dd")), Funciones.sqlEscape(ProgramCode)))
            SqlHelper.ExecuteNonQuery(sSQL.ToString, ConnectionString)
            Return True
        End Function
        ''' <summary>
        ''' Rutina para actualizar la expiración del centro en la base de datos, según el proveeedor de licencias.
        ''' </summary>
        ''' <param name="ProgramCode">Codigo del satélite</param>
        ''' <param name="SerialKey">Licencia consultada</param>
        ''' <param name="ExpirationDate">Fecha actual del sistema de expiración.</param>
        ''' <returns></returns>
        ''' <remarks>
        ''' - 2020.06.05
        ''' </remarks>
        Public Function RegisterSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String, ByVal ExpirationDate As Date) As Boolean
            ' Same upsert as the overload above but with the caller's expiration; formatting as
            ' yyyy-MM-dd drops its time of day.
            If String.IsNullOrEmpty(ProgramCode) Then Throw New Exception("No recibi el codigo del producto a registrar.")
            If String.IsNullOrEmpty(SerialKey) Then Throw New Exception("No recibi el serial key que desea registrar.")
            Dim sSQL As New StringBuilder
            sSQL.AppendLine(String.Format("if not exists(select programcode from dbSatellites where programcode = '{0}')", Funciones.sqlEscape(ProgramCode)))
            sSQL.AppendLine("begin")
            sSQL.AppendLine("Insert into dbSatellites (ProgramCode, SerialKey, CreationDate, IsActive, ExpirationDate)")
            sSQL.AppendLine(String.Format("values('{0}', '{1}', getdate(), 1, '{2}')", Funciones.sqlEscape(ProgramCode), Funciones.sqlEscape(CLS_Encryption.Encrypt(SerialKey)), CLS_Encryption.Encrypt(Format(ExpirationDate, "yyyy-MM-dd"))))
            sSQL.AppendLine("end")
            sSQL.AppendLine("else")
            sSQL.AppendLine(String.Format("update dbSatellites set SerialKey = '{0}', IsActive = 1, ExpirationDate = '{1}' where ProgramCode = '{2}'", Funciones.sqlEscape(CLS_Encryption.Encrypt(SerialKey)), CLS_Encryption.Encrypt(Format(ExpirationDate, "yyyy-MM-dd")), Funciones.sqlEscape(ProgramCode)))
            SqlHelper.ExecuteNonQuery(sSQL.ToString, ConnectionString)
            Return True
        End Function
        ''' <summary>
        ''' Marks the row inactive without deleting it, so a later Register call updates and
        ''' reactivates the same row instead of inserting a new one. When no row matches, nothing
        ''' changes and it still returns True.
        ''' </summary>
        Public Function UnRegisterSatellite(ByVal ProgramCode As String) As Boolean
            SqlHelper.ExecuteNonQuery(String.Format("update dbSatellites set IsActive = 0 where {0} = '{1}';", "ProgramCode", Funciones.sqlEscape(ProgramCode)), Me.ConnectionString)
            Return True
        End Function
    End Class
End Namespace
