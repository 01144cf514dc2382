' Maps group records between the dbGROUPS table and CLS_GROUP, which adds an ID, a name (Clave)
' and a description to the level, day and hour fields it inherits. Insert, Update and both Delete
' overloads work against the database behind CONFIG.CONN_STRING_PASS. SaveInDbMinetra copies a
' group to a second database, and SaveInDbMinetraWS copies it to a late-bound service object. The
' read methods whose names end in an underscore choose their source at run time: a blank
' CONFIG_CORP.DbMinetraServer selects the pass database, keyed by ID, and anything else selects
' the Minetra database, whose key column CVE_ENC is exposed as ID. Several methods catch errors,
' show them in a message box and return 0 or Nothing, while SaveInDbMinetra, GetAllGroups and
' GetAllRelations rethrow them with a prefixed message.
Imports LORVAVEX.EVRERA.DataAccess
Imports [GLOBAL]

Namespace Classes
Public Class CLS_GROUP
	Inherits CLS_ELEMENTO

#Region "DATOS"
	Public Sub New()
		' Each instance gets its own permissions object, so Insert and Update can hand it the
		' group ID without a null check.
		m_PERMISOS = New CLS_PERMISOS
	End Sub

	''' <summary>
	''' Holds ID when loaded from the pass database and CVE_ENC when loaded from Minetra, so the
	''' value depends on which source filled it.
	''' </summary>
	Private _ID As Integer
	''' <summary>
	''' Written to GROUP_NAME. Update, the string Delete overload and the code lookups all find rows
	''' by this value.
	''' </summary>
	Private _CLAVE As String
	Private _DESCRIPCION As String

	Public Property ID() As Integer
		Get
			Return _ID
		End Get
		Set(ByVal Value As Integer)
			_ID = Value
		End Set
	End Property

	Public Property Clave() As String
		Get
			Return _CLAVE
		End Get
		Set(ByVal Value As String)
			_CLAVE = Value
		End Set
	End Property

	Public Property Descripcion() As String
		Get
			Return _DESCRIPCION
		End Get
		Set(ByVal Value As String)
			_DESCRIPCION = Value
		End Set
	End Property

	''' <summary>
	''' Doubles every single quote so the value can sit inside a '...' SQL literal, so A'B becomes
	''' A''B. Nothing is returned unchanged and concatenates as an empty literal.
	''' </summary>
	Private Shared Function SqlStr(Value As String) As String
		If Value Is Nothing Then Return Value
		Return Value.Replace("'", "''")
	End Function

#End Region

#Region "SAVE"
	Public Overridable Function Insert() As Integer
		Try
			Dim Id As Integer
			' STATUS and CREATE_USER are fixed at 0, and CREATE_DATE comes from the server's
			' getDate(). Hours are written in 24-hour form, so 2:05 PM becomes '14:05:00'. The
			' trailing SELECT @@IDENTITY returns the new row's identity as the scalar result.
			Dim cSql As String = "INSERT INTO dbGROUPS (GROUP_NAME,GROUP_DESCRIPTION,STATUS,NIVEL,DIAINI,DIAFIN,DIAS,HORAINI,HORAFIN,CREATE_DATE,CREATE_USER)" &
								   " VALUES (" &
								   "'" & SqlStr(_CLAVE) & "'," &
								   "'" & SqlStr(_DESCRIPCION) & "'," &
								   "0," &
								   m_NIVEL.ToString & "," &
								   m_DIAINI.ToString & "," &
								   m_DIAFIN.ToString & "," &
								   "'" & SqlStr(m_DIAS) & "'," &
								   "'" & Format(m_HORAINI, "HH:mm:ss") & "'," &
								   "'" & Format(m_HORAFIN, "HH:mm:ss") & "'," &
								   "getDate(),0);" &
								   "SELECT @@IDENTITY As 'Identity'"
			Id = SqlHelper.ExecuteScalar(cSql, CONFIG.CONN_STRING_PASS)

			' This call must follow the insert because it needs the identity that the insert just
			' produced.
			m_PERMISOS.SetPermGroup_(Id)

			Return Id
		Catch ex As Exception
			MessageBox.Show("Error en CLS_GROUP.Insert: " & ex.Message)
			' A 0 result means the insert or the permissions call failed, and the user has already
			' seen the message.
			Return 0
		End Try
	End Function

	Public Overridable Function SaveInDbMinetra(ProjectId As Integer, License As String) As Integer
		Try
			Dim Id As Integer
			' Unlike Insert, the creation timestamp comes from CreateDate on the client, formatted
			' month first (for example 03/07/2024 14:05:00). PROJECT_ID and LICENSE are also
			' filled in.
			Dim cSql As String = "INSERT INTO dbGROUPS (GROUP_NAME,GROUP_DESCRIPTION,STATUS,NIVEL,DIAINI,DIAFIN,DIAS,HORAINI,HORAFIN,CREATE_DATE,CREATE_USER,PROJECT_ID,LICENSE)" &
								   " VALUES (" &
								   "'" & SqlStr(_CLAVE) & "'," &
								   "'" & SqlStr(_DESCRIPCION) & "'," &
								   "0," &
								   m_NIVEL.ToString & "," &
								   m_DIAINI.ToString & "," &
								   m_DIAFIN.ToString & "," &
								   "'" & SqlStr(m_DIAS) & "'," &
								   "'" & Format(m_HORAINI, "HH:mm:ss") & "'," &
								   "'" & Format(m_HORAFIN, "HH:mm:ss") & "'," &
								   "'" & CreateDate.ToString("MM/dd/yyyy HH:mm:ss") & "'," &
								   "0," &
								   ProjectId & "," &
								   "'" & SqlStr(License) & "');" &
								   "SELECT @@IDENTITY As 'Identity'"
			Id = SqlHelper.ExecuteScalar(cSql, CONFIG_CORP.DbMinetraConnectionString)
			Return Id
		Catch ex As Exception
			' The error goes back to the caller with a prefix instead of a message box, so the
			' caller has to handle it.
			Throw New Exception($"ImportToDbMinetra: {ex.Message}")
		End Try
	End Function

	''' <summary>
	''' Group and MinetraWS are late bound, so their members are resolved only at run time. The
	''' weekday flags are derived from DIAS the same way loading does. The function returns 0 when
	''' Group is Nothing, and also after an error message, because the function then ends without a
	''' Return.
	''' </summary>
	Public Overridable Function SaveInDbMinetraWS(Group As Object, MinetraWS As Object, License As String) As Integer
		Try
			If Not Group Is Nothing Then
				Group.CLAVE = _CLAVE
				Group.DESCRIPCION = _DESCRIPCION
				Group.NIVEL = m_NIVEL
				Group.DIAINICIO = m_DIAINI
				Group.DIAFIN = m_DIAFIN
				Group.HORAINICIAL = HoraInicial
				Group.HORAFINAL = HoraFinal
				Group.DIAS = m_DIAS
				' DIAS positions 1 to 7 map Monday to Sunday, and any non-blank character sets
				' that day, so "X X    " gives Monday and Wednesday. Mid returns "" past the end,
				' so a shorter string leaves the missing days False.
				Group.LUNES = IIf(Trim(Mid(m_DIAS, 1, 1)) = "", False, True)
				Group.MARTES = IIf(Trim(Mid(m_DIAS, 2, 1)) = "", False, True)
				Group.MIERCOLES = IIf(Trim(Mid(m_DIAS, 3, 1)) = "", False, True)
				Group.JUEVES = IIf(Trim(Mid(m_DIAS, 4, 1)) = "", False, True)
				Group.VIERNES = IIf(Trim(Mid(m_DIAS, 5, 1)) = "", False, True)
				Group.SABADO = IIf(Trim(Mid(m_DIAS, 6, 1)) = "", False, True)
				Group.DOMINGO = IIf(Trim(Mid(m_DIAS, 7, 1)) = "", False, True)
				Group.CreateDate = m_CreateDate
				' SaveGroup is resolved at run time, and its result is converted to Integer on
				' return.
				Return MinetraWS.SaveGroup(Group, License)
			End If
			Return 0
		Catch ex As Exception
			MessageBox.Show("Error en CLS_GROUP.GetGroup_: " & ex.Message)
		Finally

		End Try

	End Function

#End Region

#Region "UPDATE"
	Public Overridable Function Update() As Integer
		Try
			Dim NUM As Integer
			' Rows are matched by GROUP_NAME, so Update cannot rename a group, and it changes
			' every row that shares the name. STATUS and the creation columns are left as they
			' are.
			Dim cSql As String = "UPDATE dbGROUPS SET " &
									"GROUP_DESCRIPTION='" & SqlStr(_DESCRIPCION) & "'," &
									"NIVEL=" & m_NIVEL.ToString & "," &
									"DIAINI=" & m_DIAINI.ToString & "," &
									"DIAFIN=" & m_DIAFIN.ToString & "," &
									"DIAS='" & SqlStr(m_DIAS) & "'," &
									"HORAINI='" & Format(m_HORAINI, "HH:mm:ss") & "'," &
									"HORAFIN='" & Format(m_HORAFIN, "HH:mm:ss") & "' " &
									" WHERE GROUP_NAME='" & SqlStr(_CLAVE) & "';"
			' NUM is the affected-row count, so 0 can mean either that no group has this name or
			' that the update failed.
			NUM = SqlHelper.ExecuteNonQuery(cSql, CONFIG.CONN_STRING_PASS)
			' This call uses _ID rather than the name, so the object must already carry the
			' group's ID, for example from GetGroup_.
			m_PERMISOS.SetPermGroup_(_ID)
			Return NUM
		Catch ex As Exception
			MessageBox.Show("Error en CLS_GROUP.Update: " & ex.Message)
			Return 0
		End Try
	End Function

#End Region

#Region "DELETE"
	''' <summary>
	''' Neither Delete overload has a Return, so callers get 0 whatever was removed.
	''' </summary>
	Public Overridable Function Delete(Code As String) As Integer
		' The ID is read before the group row is deleted, because afterwards the name can no
		' longer be turned into the GROUP_ID that dbGROUPPERMIT needs.
		Dim Id As Integer = GetGroupIdByName(Code)
		Dim cSQl As String = $"Delete dbGroups where GROUP_NAME = '{SqlStr(Code)}'"
		SqlHelper.ExecuteScalar(cSQl, CONFIG.CONN_STRING_PASS)

		cSQl = $"Delete dbGROUPPERMIT where GROUP_ID = {Id}"
		SqlHelper.ExecuteScalar(cSQl, CONFIG.CONN_STRING_PASS)
	End Function

	''' <summary>
	''' This overload skips the name lookup and removes the group and its permit rows by ID
	''' directly.
	''' </summary>
	Public Function Delete(IdGroup As Integer) As Integer
		Dim cSQl As String = $"Delete dbGroups where ID = {IdGroup}"
		SqlHelper.ExecuteScalar(cSQl, CONFIG.CONN_STRING_PASS)

		cSQl = $"Delete dbGROUPPERMIT where GROUP_ID = {IdGroup}"
		SqlHelper.ExecuteScalar(cSQl, CONFIG.CONN_STRING_PASS)
	End Function

	''' <summary>
	''' With "top 1", only one ID is returned even if several rows share the name.
	''' </summary>
	Private Function GetGroupIdByName(Code As String) As Integer
		Dim cSQl As String = $"select top 1 ID from dbGroups  where GROUP_NAME = '{SqlStr(Code)}'"
		Return SqlHelper.ExecuteScalar(cSQl, CONFIG.CONN_STRING_PASS)
	End Function
#End Region

#Region "SELECT"
	Public Shared Function GetAllGroups_() As DataTable
		Dim dtNIVELES_ As DataTable = Nothing
		Try
			' A blank server setting selects the pass database, and any value selects Minetra. On
			' error the user sees a message and Nothing is returned.
			If String.IsNullOrWhiteSpace(CONFIG_CORP.DbMinetraServer) Then
				dtNIVELES_ = GetAllGroupsDbPass()
			Else
				dtNIVELES_ = GetAllGroupsDbMinetra()
			End If
		Catch ex As Exception
			MessageBox.Show("Error en GetAllGroups_: " & ex.Message)
		Finally

		End Try
		Return dtNIVELES_
	End Function

	Public Shared Function GetAllGroupsDbPass() As DataTable
		Dim cSql As String
		cSql = "SELECT ID, GROUP_NAME, GROUP_DESCRIPTION FROM dbGROUPS;"
		Dim dtNIVELES_ As DataTable = SqlHelper.ExecuteDatatable(cSql, CONFIG.CONN_STRING_PASS)
		If Not dtNIVELES_ Is Nothing Then
			Return dtNIVELES_
		Else
			Return Nothing
		End If
	End Function

	Public Shared Function GetAllGroupsDbMinetra() As DataTable
		Dim cSql As String
		' CVE_ENC is aliased as ID, so callers see the same three column names from either source.
		cSql = "SELECT CVE_ENC AS ID, GROUP_NAME, GROUP_DESCRIPTION FROM dbGROUPS;"
		Dim dtNIVELES_ As DataTable = SqlHelper.ExecuteDatatable(cSql, CONFIG_CORP.DbMinetraConnectionString)
		Dim dt As DataTable = dtNIVELES_ : If dtNIVELES_ Is Nothing Then dt = Nothing
		Return dt
	End Function

	Public Shared Function GroupsIdsByUserId(UserId As Integer) As List(Of Integer)
		Dim groupsIds As List(Of Integer) = Nothing
		Try
			groupsIds = New List(Of Integer)

			' Non-positive IDs return an empty list without querying.
			If UserId <= 0 Then Return groupsIds

			Dim sqlGroupUsers As String = $"SELECT * FROM dbREL_GROUP_USER WHERE USER_ID = {UserId}"
			Dim dtGroupUsers_ As DataTable = SqlHelper.ExecuteDatatable(sqlGroupUsers, CONFIG.CONN_STRING_PASS)
			If dtGroupUsers_ IsNot Nothing Then
				For Each row As DataRow In dtGroupUsers_.Rows
					groupsIds.Add(row("GROUP_ID"))
				Next
			End If

			' The list is created before anything can throw, so the result is never Nothing. After
			' an error it holds whatever IDs were added before the failure.
			Return groupsIds
		Catch ex As Exception
			MessageBox.Show("GroupsIdsByUserId: " & ex.Message)
		End Try
		Return groupsIds
	End Function

	Public Shared Function GetAllGroups(ConnectionString As String) As DataTable
		Dim dtNIVELES_ As DataTable = Nothing
		Try
			Dim cSql As String
			' The caller supplies the connection string, and every column is returned. Errors are
			' rethrown with a "Grupos:" prefix.
			cSql = "SELECT * FROM dbGROUPS;"
			Dim dtNIVELES_Temp As DataTable = SqlHelper.ExecuteDatatable(cSql, ConnectionString)
			If Not dtNIVELES_Temp Is Nothing Then
				dtNIVELES_ = dtNIVELES_Temp
			Else
				dtNIVELES_ = Nothing
			End If
		Catch ex As Exception
			Throw New Exception(String.Format("Grupos: {0}", ex.Message))
		Finally

		End Try
		Return dtNIVELES_
	End Function

	Public Shared Function GetAllRelations(ConnectionString As String) As DataTable
		Dim dt As DataTable = Nothing
		Try
			Dim cSql As String
			' This mirrors GetAllGroups for the group-user relation table, using a "Relations:"
			' prefix on errors.
			cSql = "SELECT * FROM dbREL_GROUP_USER;"
			Dim dtTemp As DataTable = SqlHelper.ExecuteDatatable(cSql, ConnectionString)
			If Not dtTemp Is Nothing Then
				dt = dtTemp
			Else
				dt = Nothing
			End If
		Catch ex As Exception
			Throw New Exception(String.Format("Relations: {0}", ex.Message))
		Finally

		End Try
		Return dt
	End Function

	''' <summary>
	''' This uses the same source choice as GetAllGroups_. The number is compared with ID on the
	''' pass database and with CVE_ENC on Minetra.
	''' </summary>
	Public Shared Function GetGroupById_(nID As Integer) As CLS_GROUP
		If String.IsNullOrWhiteSpace(CONFIG_CORP.DbMinetraServer) Then
			Return GetGroupByIdDbPass(nID)
		Else
			Return GetGroupByIdDbMinetra(nID)
		End If

	End Function


	Public Shared Function GetGroupByIdDbPass(Id As Integer) As CLS_GROUP
		Dim cSql AS String =String.Format("SELECT * FROM dbGROUPS WHERE ID ={0};", Id)
		Return GetGroup_(cSql)
	End Function

	Public Shared Function GetGroupByIdDbMinetra(Id As Integer) As CLS_GROUP
		Dim cSql As String = String.Format("SELECT * FROM dbGROUPS WHERE CVE_ENC ={0};", Id)
		Return GetGroupDbMinetra(cSql)
	End Function

	''' <summary>
	''' Both sources look up the code in GROUP_NAME, so they differ only in connection and in which
	''' column fills ID.
	''' </summary>
	Public Shared Function GetGroupByCode_(cCLAVE As String) As CLS_GROUP
		If String.IsNullOrWhiteSpace(CONFIG_CORP.DbMinetraServer) Then
			Return GetGroupByCodeDbPass(cCLAVE)
		Else
			Return GetGroupByCodeDbMinetra(cCLAVE)
		End If
	End Function

	Public Shared Function GetGroupByCodeDbPass(Code As String) As CLS_GROUP
		Dim cSql As String = String.Format("SELECT * FROM dbGROUPS WHERE GROUP_NAME='{0}';", SqlStr(Code))
		Return GetGroup_(cSql)
	End Function

	Public Shared Function GetGroupByCodeDbMinetra(Code As String) As CLS_GROUP
		Dim cSql As String = String.Format("SELECT * FROM dbGROUPS WHERE GROUP_NAME='{0}';", SqlStr(Code))
		Return GetGroupDbMinetra(cSql)
	End Function

	''' <summary>
	''' Only the first row is used. The result is Nothing when there are no rows, when the table is
	''' Nothing, or after an error message. Unlike GetEntityObject, this method does not read
	''' CREATE_DATE.
	''' </summary>
	Private Shared Function GetGroup_(sql As String) As CLS_GROUP
		Dim Entidad As CLS_GROUP = Nothing
		Dim objEntidad As New CLS_GROUP
		Try
			Dim dtTemp As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_PASS)

			If dtTemp IsNot Nothing Then
				If dtTemp.Rows.Count > 0 Then
					Dim Row As DataRow = dtTemp.Rows(0)
					objEntidad._ID = Row("ID")
					objEntidad._CLAVE = Row("GROUP_NAME")
					objEntidad._DESCRIPCION = Row("GROUP_DESCRIPTION")
					' NULL columns fall back to level 99, days 1 to 31 and hours 00:00:00 to
					' 00:00:00. The same defaults are repeated in GetGroupDbMinetra and
					' GetEntityObject and should stay in step.
					objEntidad.m_NIVEL = IIf(IsDBNull(Row("NIVEL")), 99, Row("NIVEL"))
					objEntidad.m_DIAINI = IIf(IsDBNull(Row("DIAINI")), 1, Row("DIAINI"))
					objEntidad.m_DIAFIN = IIf(IsDBNull(Row("DIAFIN")), 31, Row("DIAFIN"))
					objEntidad.m_HORAINI = IIf(IsDBNull(Row("HORAINI")), "00:00:00", Row("HORAINI"))
					objEntidad.m_HORAFIN = IIf(IsDBNull(Row("HORAFIN")), "00:00:00", Row("HORAFIN"))
					' Seven spaces are the default, so a NULL DIAS gives all seven weekday flags
					' False.
					objEntidad.m_DIAS = IIf(IsDBNull(Row("DIAS")), "       ", Row("DIAS"))
					objEntidad.m_LUNES = IIf(Trim(Mid(objEntidad.m_DIAS, 1, 1)) = "", False, True)
					objEntidad.m_MARTES = IIf(Trim(Mid(objEntidad.m_DIAS, 2, 1)) = "", False, True)
					objEntidad.m_MIERCOLES = IIf(Trim(Mid(objEntidad.m_DIAS, 3, 1)) = "", False, True)
					objEntidad.m_JUEVES = IIf(Trim(Mid(objEntidad.m_DIAS, 4, 1)) = "", False, True)
					objEntidad.m_VIERNES = IIf(Trim(Mid(objEntidad.m_DIAS, 5, 1)) = "", False, True)
					objEntidad.m_SABADO = IIf(Trim(Mid(objEntidad.m_DIAS, 6, 1)) = "", False, True)
					objEntidad.m_DOMINGO = IIf(Trim(Mid(objEntidad.m_DIAS, 7, 1)) = "", False, True)
					Entidad = objEntidad
				End If
			Else
				Entidad = Nothing
			End If
		Catch ex As Exception
			MessageBox.Show("Error en CLS_GROUP.GetGroup_: " & ex.Message)
		Finally
		End Try
		Return Entidad
	End Function

	''' <summary>
	''' This matches GetGroup_ apart from the Minetra connection and filling ID from CVE_ENC. It is
	''' public, so callers can pass their own SELECT as long as it returns these columns.
	''' </summary>
	Public Shared Function GetGroupDbMinetra(sql As String) As CLS_GROUP
		Dim Entidad As CLS_GROUP = Nothing
		Dim objEntidad As New CLS_GROUP
		Try
			Dim dtTemp As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG_CORP.DbMinetraConnectionString)

			If dtTemp IsNot Nothing Then
				If dtTemp.Rows.Count > 0 Then
					Dim Row As DataRow = dtTemp.Rows(0)
					objEntidad._ID = Row("CVE_ENC")
					objEntidad._CLAVE = Row("GROUP_NAME")
					objEntidad._DESCRIPCION = Row("GROUP_DESCRIPTION")
					objEntidad.m_NIVEL = IIf(IsDBNull(Row("NIVEL")), 99, Row("NIVEL"))
					objEntidad.m_DIAINI = IIf(IsDBNull(Row("DIAINI")), 1, Row("DIAINI"))
					objEntidad.m_DIAFIN = IIf(IsDBNull(Row("DIAFIN")), 31, Row("DIAFIN"))
					objEntidad.m_HORAINI = IIf(IsDBNull(Row("HORAINI")), "00:00:00", Row("HORAINI"))
					objEntidad.m_HORAFIN = IIf(IsDBNull(Row("HORAFIN")), "00:00:00", Row("HORAFIN"))
					objEntidad.m_DIAS = IIf(IsDBNull(Row("DIAS")), "       ", Row("DIAS"))
					objEntidad.m_LUNES = IIf(Trim(Mid(objEntidad.m_DIAS, 1, 1)) = "", False, True)
					objEntidad.m_MARTES = IIf(Trim(Mid(objEntidad.m_DIAS, 2, 1)) = "", False, True)
					objEntidad.m_MIERCOLES = IIf(Trim(Mid(objEntidad.m_DIAS, 3, 1)) = "", False, True)
					objEntidad.m_JUEVES = IIf(Trim(Mid(objEntidad.m_DIAS, 4, 1)) = "", False, True)
					objEntidad.m_VIERNES = IIf(Trim(Mid(objEntidad.m_DIAS, 5, 1)) = "", False, True)
					objEntidad.m_SABADO = IIf(Trim(Mid(objEntidad.m_DIAS, 6, 1)) = "", False, True)
					objEntidad.m_DOMINGO = IIf(Trim(Mid(objEntidad.m_DIAS, 7, 1)) = "", False, True)
					Entidad = objEntidad
				End If
			Else
				Entidad = Nothing
			End If
		Catch ex As Exception
			MessageBox.Show("Error en CLS_GROUP.GetGroup_: " & ex.Message)
		Finally
		End Try
		Return Entidad
	End Function

	Public Shared Function GetEntityObject(row As DataRow) As CLS_GROUP
		Dim Entidad As CLS_GROUP = Nothing
		Dim objEntidad As New CLS_GROUP
		Try

			' The row must contain ID, GROUP_NAME, GROUP_DESCRIPTION and CREATE_DATE. A missing
			' column is caught, shown in a message, and gives Nothing.
			If (row IsNot Nothing) Then
				objEntidad._ID = row("ID")
				objEntidad._CLAVE = row("GROUP_NAME")
				objEntidad._DESCRIPCION = row("GROUP_DESCRIPTION")
				objEntidad.m_NIVEL = IIf(IsDBNull(row("NIVEL")), 99, row("NIVEL"))
				objEntidad.m_DIAINI = IIf(IsDBNull(row("DIAINI")), 1, row("DIAINI"))
				objEntidad.m_DIAFIN = IIf(IsDBNull(row("DIAFIN")), 31, row("DIAFIN"))
				objEntidad.m_HORAINI = IIf(IsDBNull(row("HORAINI")), "00:00:00", row("HORAINI"))
				objEntidad.m_HORAFIN = IIf(IsDBNull(row("HORAFIN")), "00:00:00", row("HORAFIN"))
				objEntidad.m_DIAS = IIf(IsDBNull(row("DIAS")), "       ", row("DIAS"))
				objEntidad.m_LUNES = IIf(Trim(Mid(objEntidad.m_DIAS, 1, 1)) = "", False, True)
				objEntidad.m_MARTES = IIf(Trim(Mid(objEntidad.m_DIAS, 2, 1)) = "", False, True)
				objEntidad.m_MIERCOLES = IIf(Trim(Mid(objEntidad.m_DIAS, 3, 1)) = "", False, True)
				objEntidad.m_JUEVES = IIf(Trim(Mid(objEntidad.m_DIAS, 4, 1)) = "", False, True)
				objEntidad.m_VIERNES = IIf(Trim(Mid(objEntidad.m_DIAS, 5, 1)) = "", False, True)
				objEntidad.m_SABADO = IIf(Trim(Mid(objEntidad.m_DIAS, 6, 1)) = "", False, True)
				objEntidad.m_DOMINGO = IIf(Trim(Mid(objEntidad.m_DIAS, 7, 1)) = "", False, True)
				' CREATE_DATE has no NULL fallback, so a NULL there ends in the error message and
				' a Nothing result.
				objEntidad.m_CreateDate = row("CREATE_DATE")

				Entidad = objEntidad
			Else
				Entidad = Nothing
			End If

		Catch ex As Exception
			MessageBox.Show("Error en CLS_GROUP.GetEntityObject: " & ex.Message)
		Finally

		End Try
		Return Entidad
	End Function
#End Region

End Class
End Namespace
