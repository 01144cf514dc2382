' Saves and loads position records in table dbTABPUESS, using a local database
' (CONFIG.CONN_STRING_PASS) or a corporate one (CONFIG_CORP.DbMinetraConnectionString). Insert,
' Update and Delete build SQL text from the instance's own and inherited fields, double any single
' quotes in strings, and run the text through SqlHelper. Insert and Update then pass the record's
' ID to the permissions object that the constructor creates. The shared getters pick a source from
' [GLOBAL].LoadFromDbMinetra and hand off to GetPuesto_ or GetPuestoDbMinetra. Those, like
' GetEntityObject, map one row to a new instance, fill null columns with defaults and set seven
' weekday flags from the DIAS string.
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Text
Namespace Classes
Partial Public Class CLS_PUESTO
    Inherits CLS_ELEMENTO
    ''' <summary>
    ''' Holds the local identity column ID for local loads, but CVE_ENC for corporate loads, so its
    ''' meaning depends on the source that filled it.
    ''' </summary>
    Private _ID As Integer
    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property
    Private _CLAVE As String
    Public Property Clave() As String
        Get
            Return _CLAVE
        End Get
        Set(ByVal value As String)
            _CLAVE = value
        End Set
    End Property
    Private _DESCRIPCION As String
    Public Property Descripcion() As String
        Get
            Return _DESCRIPCION
        End Get
        Set(ByVal value As String)
            _DESCRIPCION = value
        End Set
    End Property
    Private _CLAVE_ORIGEN As String
    ''' <summary>
    ''' Every instance gets its own permissions object here, including those built by the shared
    ''' loaders, because Insert and Update call SetPermisosPuesto_ on it without checking.
    ''' </summary>
    Public Sub New()
        'inicializo permisos
        m_PERMISOS = New CLS_PERMISOS
    End Sub
    Public Overridable Function Insert() As Integer
        Try
            ' The trailing SELECT @@IDENTITY in the same batch makes ExecuteScalar return the new
            ' row's identity. Quotes are doubled, so O'Neil is sent as 'O''Neil'. Times use
            ' 24-hour HH:mm:ss, so 2:30 PM is written as '14:30:00'.
            Dim sql As String = "INSERT INTO dbTABPUESS (CVEPUESS,DESPUESS,NIVEL,DIAINI,DIAFIN,DIAS,HORAINI,HORAFIN)" _
                & " VALUES ('" _
                & Replace(_CLAVE, "'", "''") + "','" _
                & Replace(_DESCRIPCION, "'", "''") + "'," _
                & m_NIVEL.ToString + "," _
                & m_DIAINI.ToString + "," _
                & m_DIAFIN.ToString + ",'" _
                & Replace(m_DIAS, "'", "''") + "','" _
                & Format(m_HORAINI, "HH:mm:ss") + "','" _
                & Format(m_HORAFIN, "HH:mm:ss") + "')" _
                & " SELECT @@IDENTITY As 'Identity'"

            ' The new identity is passed to the permissions call below, so the permissions are
            ' keyed to the row just created.
            Dim nResult As Integer = CInt(SqlHelper.ExecuteScalar(sql, [GLOBAL].CONFIG.CONN_STRING_PASS))

            'inserto permisos
            m_PERMISOS.SetPermisosPuesto_(nResult)
            Return nResult
        Catch ex As Exception
            ' Errors are shown to the user rather than thrown, and the return value 0 tells the
            ' caller that nothing was inserted.
            MessageBox.Show("Puesto.Insert: " + ex.Message)
            Return 0
        End Try
    End Function
    Public Overridable Function SaveInDbMinetra(ByVal License As String) As Integer
        Try
            ' Same column values as Insert, plus FHA_ALTA, which the server fills with getdate(),
            ' and the license string. It does not touch permissions and reports errors by throwing
            ' instead of showing a message.
            Dim sql As String = "INSERT INTO dbTABPUESS (CVEPUESS,DESPUESS,NIVEL,DIAINI,DIAFIN,DIAS,HORAINI,HORAFIN, FHA_ALTA,LICENSE)" _
                & " VALUES ('" _
                & Replace(_CLAVE, "'", "''") + "','" _
                & Replace(_DESCRIPCION, "'", "''") + "'," _
                & m_NIVEL.ToString + "," _
                & m_DIAINI.ToString + "," _
                & m_DIAFIN.ToString + ",'" _
                & Replace(m_DIAS, "'", "''") + "','" _
                & Format(m_HORAINI, "HH:mm:ss") + "','" _
                & Format(m_HORAFIN, "HH:mm:ss") + "',getdate(),'" _
                & Replace(License, "'", "''") + "')" _
                & " Select @@IDENTITY As 'Identity'"

            Dim nResult As Integer = CInt(SqlHelper.ExecuteScalar(sql, [GLOBAL].CONFIG_CORP.DbMinetraConnectionString))
            Return nResult


        Catch ex As Exception
            ' Only the message text goes into the new exception. The original exception is not
            ' attached as an inner exception, so its stack trace is lost.
            Throw New Exception(String.Format("InsertGrupo: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Puesto and MinetraWS are late-bound, so the member names are resolved only at run time and
    ''' a misspelled member fails only when this runs. The weekday flags are derived from DIAS the
    ''' same way as when loading.
    ''' </summary>
    Public Overridable Function ImportToDbConsfotWS(ByVal Puesto As Object, ByVal MinetraWS As Object, ByVal License As String) As Integer
        Try
            If (Puesto IsNot Nothing) Then
                Puesto.CLAVE = Me._CLAVE
                Puesto.DESCRIPCION = Me._DESCRIPCION
                Puesto.NIVEL = Me.m_NIVEL
                Puesto.DIAINICIO = Me.m_DIAINI
                Puesto.DIAFIN = Me.m_DIAFIN
                ' The times are read through the HoraInicial and HoraFinal properties, whereas the
                ' other lines read the m_ fields directly.
                Puesto.HORAINICIAL = HoraInicial
                Puesto.HORAFINAL = HoraFinal
                Puesto.DIAS = Me.m_DIAS
                ' Positions 1 to 7 of DIAS stand for Monday through Sunday, and a non-blank
                ' character means true. For example, "LM  V  " gives Monday, Tuesday and Friday.
                ' Mid returns "" past the end of a short string, so missing positions become
                ' False.
                Puesto.LUNES = IIf(Trim(Mid(Me.m_DIAS, 1, 1)) = "", False, True)
                Puesto.MARTES = IIf(Trim(Mid(Me.m_DIAS, 2, 1)) = "", False, True)
                Puesto.MIERCOLES = IIf(Trim(Mid(Me.m_DIAS, 3, 1)) = "", False, True)
                Puesto.JUEVES = IIf(Trim(Mid(Me.m_DIAS, 4, 1)) = "", False, True)
                Puesto.VIERNES = IIf(Trim(Mid(Me.m_DIAS, 5, 1)) = "", False, True)
                Puesto.SABADO = IIf(Trim(Mid(Me.m_DIAS, 6, 1)) = "", False, True)
                Puesto.DOMINGO = IIf(Trim(Mid(Me.m_DIAS, 7, 1)) = "", False, True)


                ' Whatever SavePuesto returns is converted to this function's Integer result.
                Return MinetraWS.SavePuesto(Puesto, License)
            Else
                Return 0
            End If

        Catch ex As Exception
            ' The error is shown to the user and is not rethrown.
            MessageBox.Show("Error en CLS_Puesto.ImportToDbMinetra: " + ex.Message)
        End Try
    End Function

    Public Overridable Function Update() As Integer
        Try
            ' The row is found by CVEPUESS, so the clave works as the key and this method cannot
            ' change it. ID is not in the SET list, but the permissions call below uses _ID, so
            ' _ID must already be set, for example by a loader.
            Dim sql As String = "UPDATE dbTABPUESS SET " _
                & "DESPUESS='" + Replace(_DESCRIPCION, "'", "''") + "'," _
                & "NIVEL=" + m_NIVEL.ToString + "," _
                & "DIAINI=" + m_DIAINI.ToString + "," _
                & "DIAFIN=" + m_DIAFIN.ToString + "," _
                & "DIAS='" + Replace(m_DIAS, "'", "''") + "'," _
                & "HORAINI='" & Format(m_HORAINI, "HH:mm:ss") + "'," _
                & "HORAFIN='" & Format(m_HORAFIN, "HH:mm:ss") + "' " _
                & " WHERE CVEPUESS='" + Replace(_CLAVE, "'", "''") + "';"

            ' ExecuteNonQuery returns the number of affected rows. A result of 0 means no row had
            ' this clave, yet permissions are still written for _ID.
            Dim nResult As Integer = SqlHelper.ExecuteNonQuery(sql, [GLOBAL].CONFIG.CONN_STRING_PASS)

            'inserto permisos
            m_PERMISOS.SetPermisosPuesto_(_ID)
            Return nResult
        Catch ex As Exception
            MessageBox.Show("Puesto.Update: " + ex.Message)
            Return 0
        End Try
    End Function
    Public Overridable Function Delete() As Integer
        Dim nResult As Integer = 0
        Dim sql As New StringBuilder
        Try
            ' The WHERE clause on dbTABPASS.PUESTO keeps only the joined rows that reference this
            ' position. Any returned row therefore means at least one user is assigned to it.
            sql.AppendLine("SELECT     dbTABPUESS.* ")
            sql.AppendLine("FROM         dbTABPUESS LEFT OUTER JOIN ")
            sql.AppendLine("dbTABPASS ON dbTABPUESS.ID = dbTABPASS.PUESTO ")
            sql.AppendLine(String.Format("WHERE PUESTO = {0}", _ID))

            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql.ToString, [GLOBAL].CONFIG.CONN_STRING_PASS)

            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    ' This exception is caught below and shown as a message, so nothing is
                    ' deleted.
                    Throw New Exception("El puesto ha sido asignado a un usuario, por lo tanto no se puede eliminar.")
                End If
            End If

            sql = New StringBuilder
            ' @@RowCount returns the rows removed: 1 when the ID existed, 0 when it did not.
            sql.AppendLine(String.Format("delete dbTABPUESS where ID = {0} select @@RowCount; ", _ID))

            Return CInt(SqlHelper.ExecuteScalar(sql.ToString, [GLOBAL].CONFIG.CONN_STRING_PASS))

        Catch ex As Exception
            ' Both the in-use exception and database errors end up here as a message box.
            MessageBox.Show("Delete.Puesto: " + ex.Message)
        End Try
    End Function
    Shared Function GetAllPuestos_() As DataTable
        Dim dtResult As DataTable = Nothing

        Try
            ' GLOBAL.LoadFromDbMinetra chooses the corporate or local database. On error a
            ' message is shown and Nothing is returned.
            If [GLOBAL].LoadFromDbMinetra Then
                dtResult = GetAllPuestosDbMinetra()
            Else
                dtResult = GetAllPuestosDbPass()
            End If

        Catch ex As Exception
            MessageBox.Show("GetAllPuestos_: " + ex.Message)
        End Try
        Return dtResult
    End Function
    Shared Function GetAllPuestosDbPass() As DataTable
        ' Only three columns are returned, which is enough to list the positions and not enough
        ' for GetEntityObject, which reads NIVEL, DIAS and the time columns.
        Dim sql As String = "SELECT ID, CVEPUESS, DESPUESS FROM dbTABPUESS;"
        Return SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.CONN_STRING_PASS)
    End Function
    Shared Function GetAllPuestosDbMinetra() As DataTable
        ' CVE_ENC is aliased as ID so callers read the same column name from either source. In
        ' corporate mode the IDs are therefore CVE_ENC values and must be looked up with
        ' GetPuestoByIdDbMinetra, not with the local table's ID.
        Dim sql As String = "SELECT CVE_ENC AS ID, CVEPUESS, DESPUESS FROM dbTABPUESS;"
        Return SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)
    End Function
    ''' <summary>
    ''' Unlike GetAllPuestos_, this function takes the connection string from the caller, returns
    ''' every column and rethrows errors with a prefix instead of showing them.
    ''' </summary>
    Shared Function GetAllPuestos(ByVal ConnectionString As String) As DataTable
        Dim dtResult As DataTable = Nothing
        Try
            Dim sql As String = "SELECT * FROM dbTABPUESS;"
            dtResult = SqlHelper.ExecuteDatatable(sql, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("Puestos: {0}", ex.Message))
        End Try
        Return dtResult
    End Function
    ''' <summary>
    ''' The same nID means different things depending on the mode: the local ID in local mode, a
    ''' CVE_ENC value in corporate mode. Pass IDs that came from the matching list function.
    ''' </summary>
    Public Shared Function GetPuestoById_(ByVal nID As Integer) As CLS_PUESTO
        If [GLOBAL].LoadFromDbMinetra = False Then
            Return GetPuestoByIdDbPass(nID)
        Else
            Return GetPuestoByIdDbMinetra(nID)
        End If
    End Function
    Shared Function GetPuestoByIdDbPass(ByVal Id As Integer) As CLS_PUESTO
        ' Id is an Integer, so it goes into the text without quotes.
        Dim sql As String = String.Format("SELECT * FROM dbTABPUESS WHERE ID = {0}", Id)
        Return GetPuesto_(sql)
    End Function
    Shared Function GetPuestoByIdDbMinetra(ByVal Id As Integer) As CLS_PUESTO
        Dim sql As String = String.Format("SELECT * FROM dbTABPUESS WHERE CVE_ENC = {0}", Id)
        Return GetPuestoDbMinetra(sql)

    End Function
    ''' <summary>
    ''' The lookup by clave uses the same SQL text in both modes, and only the connection changes.
    ''' </summary>
    Shared Function GetPuestoByClave_(ByVal cCLAVE As String) As CLS_PUESTO
        If [GLOBAL].LoadFromDbMinetra = False Then
            Return GetPuestoByClaveDbPass(cCLAVE)
        Else
            Return GetPuestoByClaveDbMinetra(cCLAVE)
        End If
    End Function
    Shared Function GetPuestoByClaveDbPass(ByVal Clave As String) As CLS_PUESTO
        Dim sql As String = String.Format("SELECT * FROM dbTABPUESS WHERE CVEPUESS='{0}';", Replace(Clave, "'", "''"))
        Return GetPuesto_(sql)
    End Function
    Shared Function GetPuestoByClaveDbMinetra(ByVal Clave As String) As CLS_PUESTO
        Dim sql As String = String.Format("SELECT * FROM dbTABPUESS WHERE CVEPUESS='{0}';", Replace(Clave, "'", "''"))
        Return GetPuestoDbMinetra(sql)

    End Function
    ''' <summary>
    ''' The query always runs on the local connection, whatever SQL is passed in. The function
    ''' returns Nothing when the table is Nothing, when there are no rows, or after an error has
    ''' been shown.
    ''' </summary>
    Private Shared Function GetPuesto_(ByVal sql As String) As CLS_PUESTO
        Dim oResult As CLS_PUESTO = Nothing
        Try
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.CONN_STRING_PASS)
            Dim oPuesto As New CLS_PUESTO
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    Dim row As DataRow = dt.Rows(0)
                    oPuesto._ID = row("ID")
                    oPuesto._CLAVE = row("CVEPUESS")
                    oPuesto._DESCRIPCION = row("DESPUESS")
                    ' Defaults for null columns: NIVEL 99, DIAINI 1, DIAFIN 31, both times
                    ' "00:00:00", and DIAS seven spaces, which sets every weekday flag below to
                    ' False.
                    oPuesto.m_NIVEL = IIf(IsDBNull(row("NIVEL")), 99, row("NIVEL"))
                    oPuesto.m_DIAINI = IIf(IsDBNull(row("DIAINI")), 1, row("DIAINI"))
                    oPuesto.m_DIAFIN = IIf(IsDBNull(row("DIAFIN")), 31, row("DIAFIN"))
                    oPuesto.m_HORAINI = IIf(IsDBNull(row("HORAINI")), "00:00:00", row("HORAINI"))
                    oPuesto.m_HORAFIN = IIf(IsDBNull(row("HORAFIN")), "00:00:00", row("HORAFIN"))
                    oPuesto.m_DIAS = IIf(IsDBNull(row("DIAS")), "       ", row("DIAS"))

                    'transformo los dias de la semana
                    oPuesto.m_LUNES = IIf(Trim(Mid(oPuesto.m_DIAS, 1, 1)) = "", False, True)
                    oPuesto.m_MARTES = IIf(Trim(Mid(oPuesto.m_DIAS, 2, 1)) = "", False, True)
                    oPuesto.m_MIERCOLES = IIf(Trim(Mid(oPuesto.m_DIAS, 3, 1)) = "", False, True)
                    oPuesto.m_JUEVES = IIf(Trim(Mid(oPuesto.m_DIAS, 4, 1)) = "", False, True)
                    oPuesto.m_VIERNES = IIf(Trim(Mid(oPuesto.m_DIAS, 5, 1)) = "", False, True)
                    oPuesto.m_SABADO = IIf(Trim(Mid(oPuesto.m_DIAS, 6, 1)) = "", False, True)
                    oPuesto.m_DOMINGO = IIf(Trim(Mid(oPuesto.m_DIAS, 7, 1)) = "", False, True)
                    oResult = oPuesto
                End If
            Else
                oResult = Nothing
            End If

        Catch ex As Exception
            MessageBox.Show("GetPuesto_: " + ex.Message)
        Finally

        End Try
        Return oResult
    End Function

    ''' <summary>
    ''' Same mapping as GetPuesto_, but the query runs on the corporate connection.
    ''' </summary>
    Private Shared Function GetPuestoDbMinetra(ByVal sql As String) As CLS_PUESTO
        Dim oResult As CLS_PUESTO = Nothing
        Try
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)
            Dim oPuesto As New CLS_PUESTO
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    Dim row As DataRow = dt.Rows(0)
                    ' CVE_ENC fills _ID, which matches the ID alias in GetAllPuestosDbMinetra.
                    oPuesto._ID = row("CVE_ENC")
                    oPuesto._CLAVE = row("CVEPUESS")
                    oPuesto._DESCRIPCION = row("DESPUESS")
                    oPuesto.m_NIVEL = IIf(IsDBNull(row("NIVEL")), 99, row("NIVEL"))
                    oPuesto.m_DIAINI = IIf(IsDBNull(row("DIAINI")), 1, row("DIAINI"))
                    oPuesto.m_DIAFIN = IIf(IsDBNull(row("DIAFIN")), 31, row("DIAFIN"))
                    oPuesto.m_HORAINI = IIf(IsDBNull(row("HORAINI")), "00:00:00", row("HORAINI"))
                    oPuesto.m_HORAFIN = IIf(IsDBNull(row("HORAFIN")), "00:00:00", row("HORAFIN"))
                    oPuesto.m_DIAS = IIf(IsDBNull(row("DIAS")), "       ", row("DIAS"))

                    'transformo los dias de la semana
                    oPuesto.m_LUNES = IIf(Trim(Mid(oPuesto.m_DIAS, 1, 1)) = "", False, True)
                    oPuesto.m_MARTES = IIf(Trim(Mid(oPuesto.m_DIAS, 2, 1)) = "", False, True)
                    oPuesto.m_MIERCOLES = IIf(Trim(Mid(oPuesto.m_DIAS, 3, 1)) = "", False, True)
                    oPuesto.m_JUEVES = IIf(Trim(Mid(oPuesto.m_DIAS, 4, 1)) = "", False, True)
                    oPuesto.m_VIERNES = IIf(Trim(Mid(oPuesto.m_DIAS, 5, 1)) = "", False, True)
                    oPuesto.m_SABADO = IIf(Trim(Mid(oPuesto.m_DIAS, 6, 1)) = "", False, True)
                    oPuesto.m_DOMINGO = IIf(Trim(Mid(oPuesto.m_DIAS, 7, 1)) = "", False, True)
                    oResult = oPuesto
                End If
            Else
                oResult = Nothing
            End If

        Catch ex As Exception
            MessageBox.Show("GetPuestoDbMinetra: " + ex.Message)
        Finally

        End Try
        Return oResult
    End Function

    ''' <summary>
    ''' Maps a row the caller already holds. The row must have the columns ID, CVEPUESS, DESPUESS,
    ''' NIVEL, DIAINI, DIAFIN, HORAINI, HORAFIN and DIAS. A missing column throws, and the error is
    ''' rethrown below with a prefix. A Nothing row returns Nothing.
    ''' </summary>
    Public Shared Function GetEntityObject(ByVal row As DataRow) As CLS_PUESTO
        Dim oResult As CLS_PUESTO = Nothing
        Try
            Dim oPuesto As New CLS_PUESTO
            If row IsNot Nothing Then
                oPuesto._ID = row("ID")
                oPuesto._CLAVE = row("CVEPUESS")
                oPuesto._DESCRIPCION = row("DESPUESS")
                oPuesto.m_NIVEL = IIf(IsDBNull(row("NIVEL")), 99, row("NIVEL"))
                oPuesto.m_DIAINI = IIf(IsDBNull(row("DIAINI")), 1, row("DIAINI"))
                oPuesto.m_DIAFIN = IIf(IsDBNull(row("DIAFIN")), 31, row("DIAFIN"))
                ' Spanish-style time suffixes are converted only when HORAINI contains "a.m." and
                ' HORAFIN contains "p.m". For example, "8:00:00 a.m." and "6:00:00 p.m." become
                ' "8:00:00 AM" and "6:00:00 PM". Any other combination goes through unchanged.
                If row("HORAINI").ToString.Contains("a.m.") And row("HORAFIN").ToString.Contains("p.m") Then
                    Dim sHORAINI As String = row("HORAINI").ToString.Replace("a.m.", "AM")
                    Dim sHORAFIN As String = row("HORAFIN").ToString.Replace("p.m.", "PM")

                    ' A DBNull value turns into "" with ToString and cannot contain "a.m.", so in
                    ' this branch both columns are non-null and the null checks always pick the
                    ' converted strings.
                    oPuesto.m_HORAINI = IIf(IsDBNull(row("HORAINI")), "00:00:00", sHORAINI)
                    oPuesto.m_HORAFIN = IIf(IsDBNull(row("HORAFIN")), "00:00:00", sHORAFIN)
                Else
                    oPuesto.m_HORAINI = IIf(IsDBNull(row("HORAINI")), "00:00:00", row("HORAINI"))
                    oPuesto.m_HORAFIN = IIf(IsDBNull(row("HORAFIN")), "00:00:00", row("HORAFIN"))
                End If
                oPuesto.m_DIAS = IIf(IsDBNull(row("DIAS")), "       ", row("DIAS"))

                'transformo los dias de la semana
                oPuesto.m_LUNES = IIf(Trim(Mid(oPuesto.m_DIAS, 1, 1)) = "", False, True)
                oPuesto.m_MARTES = IIf(Trim(Mid(oPuesto.m_DIAS, 2, 1)) = "", False, True)
                oPuesto.m_MIERCOLES = IIf(Trim(Mid(oPuesto.m_DIAS, 3, 1)) = "", False, True)
                oPuesto.m_JUEVES = IIf(Trim(Mid(oPuesto.m_DIAS, 4, 1)) = "", False, True)
                oPuesto.m_VIERNES = IIf(Trim(Mid(oPuesto.m_DIAS, 5, 1)) = "", False, True)
                oPuesto.m_SABADO = IIf(Trim(Mid(oPuesto.m_DIAS, 6, 1)) = "", False, True)
                oPuesto.m_DOMINGO = IIf(Trim(Mid(oPuesto.m_DIAS, 7, 1)) = "", False, True)
                oResult = oPuesto
                Return oResult
            Else
                oResult = Nothing
                Return oResult
            End If

        Catch ex As Exception
            ' Errors during mapping, such as a missing column or a failed conversion, are rethrown
            ' with only the message kept.
            Throw New Exception(String.Format("GetPuesto: {0}", ex.Message))
        Finally

        End Try
    End Function
End Class
End Namespace
