Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Utilidades
Imports LORVAVEX.EVRERA.BusinessLayer
Imports System.IO
Imports System.ServiceModel
Imports System.Text
Imports System.Xml.Serialization
Imports System.DirectoryServices
Namespace Classes
<Serializable()>
Public Class CLS_USUARIO
    Inherits CLS_ELEMENTO

    ''' <summary>
    ''' Key of the user. The pass-database readers fill it from dbTABPASS.ID and the DbMinetra
    ''' readers from CVE_ENC. Update and delete paths use it for group relations and permissions,
    ''' although the UPDATE statements themselves find the row by initials.
    ''' </summary>
    Protected m_ID As Integer
    ''' <summary>
    ''' Initials stored in INICPW. UpdateUser, Update2User, Update2FenreVik and SetPassword locate
    ''' the row by this value, so changing it on a loaded object makes those statements look for the
    ''' new initials instead of the stored ones. In DbMinetra the group relations are keyed by it
    ''' too.
    ''' </summary>
    Protected m_INICIALES As String
    Protected m_NOMBRE As String
    Protected m_LOGIN As String
    ''' <summary>
    ''' Holds the value Decodifica_ returns for PASET. The SQL writers in this class pass it through
    ''' Codifica_ before storing it, while ImportToDbMinetraWS hands it to the web service as held.
    ''' </summary>
    Protected m_PASS As String
    ''' <summary>
    ''' Position id written to PUESTO. Pass-database lookups join it to dbTABPUESS.id with an inner
    ''' join, so a user whose position has no dbTABPUESS row is not found by them.
    ''' </summary>
    Protected m_PUESTO As Integer
    ''' <summary>
    ''' Readers turn a DBNull CODIGO into an empty string, so this is never Nothing after a load.
    ''' </summary>
    Protected m_CODIGO As String
    Protected m_IniSesion As String
    ''' <summary>
    ''' Written to IDJEFE on insert and update. The subordinate walks below do not read this field;
    ''' they filter the IdJefe column of a table holding all users.
    ''' </summary>
    Protected m_IdJefe As Integer
    ''' <summary>
    ''' Single group used when GroupsIds is empty. Readers take it from the first group row and use
    ''' 1 when that value is DBNull.
    ''' </summary>
    Protected m_GroupId As Integer
    ''' <summary>
    ''' Trimmed CVEPUESS of the user's position, taken by the readers from the joined dbTABPUESS
    ''' row.
    ''' </summary>
    Protected m_PositionCode As String
    ''' <summary>
    ''' Name of the user's first group. ImportToDbMinetra writes it as GROUP_NAME of the DbMinetra
    ''' relation, because that database links users to groups by name rather than by id.
    ''' </summary>
    Protected m_GroupCode As String

    ''' <summary>
    ''' When this list has entries, InsertUser and UpdateUser write one relation row per id and
    ''' ignore GroupId. It starts as an empty list, so a fresh object falls back to GroupId.
    ''' </summary>
    Protected m_GroupsIds As New List(Of Integer)
    Public Property ID() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            m_ID = value
        End Set
    End Property

    Public Property Iniciales() As String
        Get
            Return m_INICIALES
        End Get
        Set(ByVal value As String)
            m_INICIALES = value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return m_NOMBRE
        End Get
        Set(ByVal value As String)
            m_NOMBRE = value
        End Set
    End Property

    Public Property Login() As String
        Get
            Return m_LOGIN
        End Get
        Set(ByVal value As String)
            m_LOGIN = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return m_PASS
        End Get
        Set(ByVal value As String)
            m_PASS = value
        End Set
    End Property

    Public Property Puesto() As Integer
        Get
            Return m_PUESTO
        End Get
        Set(ByVal value As Integer)
            m_PUESTO = value
        End Set
    End Property
    Public Property Codigo() As String
        Get
            Return m_CODIGO
        End Get
        Set(ByVal value As String)
            m_CODIGO = value
        End Set
    End Property
    Public Property IniSesion() As String
        Get
            Return m_IniSesion
        End Get
        Set(ByVal value As String)
            m_IniSesion = value
        End Set
    End Property

    Public Property IdJefe() As Integer
        Get
            Return m_IdJefe
        End Get
        Set(ByVal value As Integer)
            m_IdJefe = value
        End Set
    End Property

    Public Property GroupId() As Integer
        Get
            Return m_GroupId
        End Get
        Set(ByVal value As Integer)
            m_GroupId = value
        End Set
    End Property

    Public Property PositionCode() As String
        Get
            Return m_PositionCode
        End Get
        Set(ByVal value As String)
            m_PositionCode = value
        End Set
    End Property

    Public Property GroupCode() As String
        Get
            Return m_GroupCode
        End Get
        Set(ByVal value As String)
            m_GroupCode = value
        End Set
    End Property

    Public Property GroupsIds() As List(Of Integer)
        Get
            Return m_GroupsIds
        End Get
        Set(ByVal value As List(Of Integer))
            m_GroupsIds = value
        End Set
    End Property


    ''' <summary>
    ''' Filled only by the DbMinetra readers, from the IS_SUPER_USER column.
    ''' </summary>
    Public Property IsSuperUser As Boolean
    ''' <summary>
    ''' DbMinetra position key. GetUsuarioDbMinetra_ fills it from CVEPUESS, and ImportToDbMinetra
    ''' writes it back to that column in place of a numeric PUESTO.
    ''' </summary>
    Public Property ClavePuesto As String
    ''' <summary>
    ''' Written as INICPW_JEFE by ImportToDbMinetra, where the boss is referenced by initials. No
    ''' reader here fills it, so the caller sets it before importing.
    ''' </summary>
    Public Property InicialesJefe As String

    ''' <summary>
    ''' GetUsuario_ and GetUsuarioDbMinetra_ add names in the same loop as ids, so for objects they
    ''' build, index i of this list and of GroupsIds refers to the same group.
    ''' </summary>
    Protected m_GroupsNames As New List(Of String)
    Public Property GroupsNames() As List(Of String)
        Get
            Return m_GroupsNames
        End Get
        Set(ByVal value As List(Of String))
            m_GroupsNames = value
        End Set
    End Property


    ''' <summary>
    ''' Only GetUsuario_ fills this list: one CLS_GROUP per relation row, built after the group
    ''' columns have been renamed.
    ''' </summary>
    Protected m_GroupsInfo As New List(Of CLS_GROUP)
    Public Property GroupsInfo() As List(Of CLS_GROUP)
        Get
            Return m_GroupsInfo
        End Get
        Set(ByVal value As List(Of CLS_GROUP))
            m_GroupsInfo = value
        End Set
    End Property


#Region "Active Directory User Login"
    ''' <summary>
    ''' Kept trimmed and upper-case by the property. InsertUser and UpdateUser store it only when
    ''' dbTABPASS has an ADUSERGUID column.
    ''' </summary>
    Protected m_ADUserGUID As String
    Public Property ADUserGUID As String
        Get
            ' Normalising on read as well covers values written straight into the protected field:
            ' " ab12 " reads back as "AB12", and Nothing or blanks read back as an empty string.
            Return If(String.IsNullOrWhiteSpace(m_ADUserGUID), String.Empty, m_ADUserGUID.Trim.ToUpper)
        End Get
        Set(value As String)
            ' Blank or Nothing is stored as an empty string. The write methods treat that as
            ' having no GUID and persist it as ''.
            m_ADUserGUID = If(String.IsNullOrWhiteSpace(value), String.Empty, value.Trim.ToUpper)
        End Set
    End Property
#End Region

#Region "Metodos de instancia"
    ''' <summary>
    ''' The empty permissions object lets Save and DeleteByUser be called on a new user. GetUsuario_
    ''' replaces it with loaded permissions when it finds the current system.
    ''' </summary>
    Public Sub New()
        m_PERMISOS = New CLS_PERMISOS
    End Sub

    ''' <summary>
    ''' Wrapper for callers that want no exception. Any error from InsertUser, already prefixed
    ''' "Error 102:", is shown in a message box and 0 is returned, the same value InsertUser returns
    ''' when no identity comes back.
    ''' </summary>
    Public Overridable Function Insert() As Integer
        Try
            Return InsertUser()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Shows any error from DeleteUser in a message box. That path assigns no return value, so the
    ''' caller receives Integer's default of 0.
    ''' </summary>
    Public Overridable Function Delete() As Integer
        Try
            Return DeleteUser()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as Insert, applied to UpdateUser: errors are shown and 0 is returned.
    ''' </summary>
    Public Overridable Function Update() As Integer
        Try
            Return UpdateUser()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Inserts the user and selects its new id in one batch, then rewrites its group relations and
    ''' saves its permissions under that id. Returns the new id. When no id comes back it returns 0
    ''' and skips the relation and permission work. Errors are rethrown prefixed "Error 102:".
    ''' </summary>
    Public Overridable Function InsertUser() As Integer

        Dim INSERT_Q As String

        Dim DA As CLS_DATA
        DA = New CLS_DATA(CONFIG.CONN_STRING_PASS)
        Try

            ' The text keeps the String.Format slots {0} after the column list and {1} after the
            ' values, so ADUSERGUID can be spliced in below. It must be formatted on every path,
            ' otherwise the literal braces would be sent to the server. Text values are
            ' quote-escaped by SqlText, numbers and flags go in unquoted, and HORAINI/HORAFIN are
            ' sent as HH:mm:ss.
            INSERT_Q = "BEGIN TRAN;" & vbCrLf _
                        & "INSERT INTO dbTABPASS (INICPW,NOMBREPW,LOGIN,PASET,EMAIL,PUESTO,NIVEL,DIAINI,DIAFIN,DIAS,HORAINI," _
                        & "HORAFIN,CODIGO,IDJEFE,USAR_EMAIL{0}) VALUES ('" _
                        & SqlText(m_INICIALES) & "','" & SqlText(m_NOMBRE) & "','" & SqlText(m_LOGIN) & "','" & SqlText(Codifica_(m_PASS)) & "','" & SqlText(m_EMAIL) & "'," & _
                        m_PUESTO.ToString & "," & m_NIVEL.ToString & "," & m_DIAINI.ToString & "," & m_DIAFIN.ToString & ",'" & _
                        SqlText(m_DIAS) & "','" & Format(m_HORAINI, "HH:mm:ss") & "','" & Format(m_HORAFIN, "HH:mm:ss") & "','" & SqlText(m_CODIGO) & "'," &
                        m_IdJefe & "," & m_UseEmail & "{1});SELECT @@IDENTITY As 'Identity';COMMIT TRAN;"

            ' The column check queries information_schema each time. With the column present and
            ' no GUID, {0} becomes ",ADUSERGUID" and {1} becomes ",''". With a GUID, {1} holds the
            ' upper-cased GUID passed through Codifica_, the same form
            ' GetUsuarioByActiveDirectoryGUID_ searches for.
            If UserFieldExists("ADUSERGUID") = True Then
                If String.IsNullOrWhiteSpace(m_ADUserGUID) Then
                    INSERT_Q = String.Format(INSERT_Q, ",ADUSERGUID", String.Format(",'{0}'", String.Empty))
                Else
                    INSERT_Q = String.Format(INSERT_Q, ",ADUSERGUID", String.Format(",'{0}'", SqlText(Codifica_(m_ADUserGUID.ToUpper))))
                End If
            Else
                INSERT_Q = String.Format(INSERT_Q, String.Empty, String.Empty)
            End If

            ' The batch ends with SELECT @@IDENTITY, so the scalar result is the id generated for
            ' the new row, converted to Integer on assignment.
            Dim UserId As Integer = SqlHelper.ExecuteScalar(INSERT_Q, CONFIG.CONN_STRING_PASS)
            If UserId > 0 Then
                Dim ReturnValue As Integer
                ' Relations are replaced, not merged: existing rows for this user id are deleted
                ' and the new set inserted inside one BEGIN/COMMIT block. CREATE_USER holds the id
                ' of the global gUsuario, written as a quoted string.
                INSERT_Q = "BEGIN TRAN;" _
                    & "DELETE dbREL_GROUP_USER where USER_ID=" & UserId & ";" _
                    & "INSERT INTO dbRel_GROUP_USER (GROUP_ID,USER_ID,STATUS,CREATE_DATE,CREATE_USER) VALUES "
                Dim fieldsValues = String.Empty

                ' Example: GroupsIds {3, 7}, new id 42 and gUsuario.ID 5 build
                ' "(3,42,0,getDate(),'5'),(7,42,0,getDate(),'5')" once the trailing comma is
                ' trimmed. With an empty list a single row uses GroupId instead, so every inserted
                ' user gets at least one relation.
                If GroupsIds.Count > 0 Then
                    GroupsIds.ForEach(Sub(Id) fieldsValues &= "(" & Id & "," & UserId & ",0,getDate(),'" & gUsuario.ID & "'),")
                    INSERT_Q &= fieldsValues.TrimEnd(","c)
                Else
                    INSERT_Q &= "(" & GroupId & "," & UserId & ",0,getDate(),'" & gUsuario.ID & "')"
                End If
                INSERT_Q &= ";COMMIT TRAN;"
                ReturnValue = SqlHelper.ExecuteNonQuery(INSERT_Q, CONFIG.CONN_STRING_PASS)
            End If

            ' Permissions are saved only once an id exists, because Save is given that id.
            If UserId > 0 Then m_PERMISOS.Save(UserId)

            Return UserId

        Catch ex As Exception
            Throw New Exception(String.Format("Error 102:{0}", ex.Message))
        End Try

    End Function
    ''' <summary>
    ''' Deletes the user row and its group relations by m_ID in one batch without an explicit
    ''' transaction, then has m_PERMISOS delete the user's permissions. Returns the count
    ''' ExecuteNonQuery reports. Errors are rethrown prefixed "Delete:".
    ''' </summary>
    Public Overridable Function DeleteUser() As Integer

        Dim DELETE_Q As String
        Try

            DELETE_Q = "DELETE FROM dbTABPASS WHERE ID=" & m_ID.ToString & "; DELETE dbREL_GROUP_USER where USER_ID=" & m_ID.ToString & ";"
            Dim Result As Integer = SqlHelper.ExecuteNonQuery(DELETE_Q, CONFIG.CONN_STRING_PASS)
            ' Runs only after the SQL batch succeeded, since an exception there skips to the Catch
            ' and leaves the permissions untouched.
            m_PERMISOS.DeleteByUser(m_ID)
            Return Result
        Catch ex As Exception
            Throw New Exception(String.Format("Delete: {0}", ex.Message))
        End Try


    End Function
    ''' <summary>
    ''' Updates every column except INICPW and ID, finding the row by initials, then rewrites the
    ''' group relations under m_ID and saves permissions. The value returned is the result of
    ''' m_PERMISOS.Save, not the number of rows updated. Errors are rethrown prefixed "Error en
    ''' CLS_USUARIO.Update:".
    ''' </summary>
    Public Overridable Function UpdateUser() As Integer

        Dim DA As CLS_DATA
        Dim UPDATE_Q As String
        Dim DT As New DataTable

        DA = New CLS_DATA(CONFIG.CONN_STRING_PASS)
        Try

            ' A single {0} slot before WHERE takes the optional ADUSERGUID assignment. As in
            ' InsertUser, it must be formatted on every path.
            UPDATE_Q = "UPDATE dbTABPASS SET NOMBREPW='" & SqlText(m_NOMBRE) & "',LOGIN='" & SqlText(m_LOGIN) & "',PASET='" & SqlText(Codifica_(m_PASS)) & "',EMAIL='" & SqlText(m_EMAIL) & "',PUESTO=" & _
                m_PUESTO.ToString & ",NIVEL=" & m_NIVEL.ToString & ",DIAINI=" & m_DIAINI.ToString & ",DIAFIN=" & m_DIAFIN.ToString & ",DIAS='" & SqlText(m_DIAS) & "',HORAINI='" & _
                Format(m_HORAINI, "HH:mm:ss") & "',HORAFIN='" & Format(m_HORAFIN, "HH:mm:ss") & "',CODIGO='" & SqlText(m_CODIGO) & "',IDJEFE=" & m_IdJefe & ", USAR_EMAIL=" & m_UseEmail & "{0}" _
                & "  WHERE INICPW='" & SqlText(m_INICIALES) & "';"

            ' With the column present, {0} becomes ",ADUSERGUID=''" for a blank GUID, clearing any
            ' stored value, or an assignment of the Codifica_ result otherwise. Without the column
            ' it becomes an empty string.
            If UserFieldExists("ADUSERGUID") = True Then
                If String.IsNullOrWhiteSpace(m_ADUserGUID) Then
                    UPDATE_Q = String.Format(UPDATE_Q, String.Format(",ADUSERGUID='{0}'", String.Empty))
                Else
                    UPDATE_Q = String.Format(UPDATE_Q, String.Format(",ADUSERGUID='{0}'", SqlText(Codifica_(m_ADUserGUID.ToUpper))))
                End If
            Else
                UPDATE_Q = String.Format(UPDATE_Q, String.Empty)
            End If

            ' UserId first holds the number of rows the UPDATE matched. Relations are rewritten
            ' only when at least one row matched, and only then is UserId replaced by the object's
            ' ID.
            Dim UserId As Integer = SqlHelper.ExecuteNonQuery(UPDATE_Q, CONFIG.CONN_STRING_PASS)

            If UserId > 0 Then
                Dim ReturnValue As Integer
                UserId = ID
                UPDATE_Q = "BEGIN TRAN;" &
                    "DELETE dbREL_GROUP_USER where USER_ID=" & UserId & ";" &
                    "INSERT INTO dbRel_GROUP_USER (GROUP_ID,USER_ID,STATUS,CREATE_DATE,CREATE_USER) VALUES "
                Dim FieldsValues = String.Empty

                ' A GroupsIds set to Nothing or left empty falls back to one row for GroupId.
                ' Otherwise each id gets a row, built the same way as in InsertUser.
                If GroupsIds IsNot Nothing AndAlso GroupsIds.Count > 0 Then
                    GroupsIds.ForEach(Sub(Id) FieldsValues &= "(" & Id & "," & UserId & ",0,getDate(),'" & gUsuario.ID & "'),")
                    UPDATE_Q &= FieldsValues.TrimEnd(","c)
                Else
                    UPDATE_Q &= "(" & GroupId & "," & UserId & ",0,getDate(),'" & gUsuario.ID & "')"
                End If
                UPDATE_Q &= ";COMMIT TRAN;"

                ReturnValue = SqlHelper.ExecuteNonQuery(UPDATE_Q, CONFIG.CONN_STRING_PASS)
            End If
            ' Runs even when no row matched the initials, so permissions for m_ID are saved
            ' regardless, and Save's result becomes the return value.
            UserId = m_PERMISOS.Save(m_ID)        'se actualizan los permisos del usuario
            Return UserId


        Catch ex As Exception
            Throw New Exception(String.Format("Error en CLS_USUARIO.Update:{0}", ex.Message))

        End Try

    End Function

    ''' <summary>
    ''' Stores the password currently held in m_PASS again, for example after Password was set on a
    ''' loaded user.
    ''' </summary>
    Public Function SetPassword() As Integer
        Return SetPassword(m_PASS)
    End Function

    ''' <summary>
    ''' Rewrites only PASET of the row with these initials. m_PASS changes only after the statement
    ''' ran without error, so a failure leaves the object's password as it was. Errors are shown as
    ''' "Error 101:" and return 0.
    ''' </summary>
    Public Function SetPassword(ByVal cPASS As String) As Integer

        Dim UPDATE_Q As String
        Try

            UPDATE_Q = "UPDATE dbTABPASS SET PASET='" & SqlText(Codifica_(cPASS)) & "' WHERE INICPW='" & SqlText(m_INICIALES) & "';"

            ' This local ID shadows the ID property and holds the affected-row count, which is 0
            ' when no row has these initials.
            Dim ID As Integer = SqlHelper.ExecuteNonQuery(UPDATE_Q, CONFIG.CONN_STRING_PASS)
            m_PASS = cPASS

            Return ID

        Catch ex As Exception
            MessageBox.Show("Error 101:" & ex.Message)
            Return 0

        End Try


    End Function
#End Region

#Region "metodos compartidos"

    ''' <summary>
    ''' Chooses the database by the shared LoadFromDbMinetra flag. The pass path first calls
    ''' ChangeProjectByUser, which may replace the global CONFIG with the login's own configuration,
    ''' so the check then uses that configuration's PassConnectionString. On error a message is
    ''' shown and, with no value assigned, False is returned.
    ''' </summary>
    Public Shared Function ExistUsuario_(ByVal cLOGIN As String, ByVal cPASS As String) As Boolean
        Try
            If LoadFromDbMinetra Then
                Return ExistUsuarioDbMinetra(cLOGIN, cPASS, CONFIG_CORP.DbMinetraConnectionString)
            Else
                ChangeProjectByUser(cLOGIN)
                Return ExistUsuario_(cLOGIN, cPASS, CONFIG.PassConnectionString)
            End If
        Catch ex As Exception
            MessageBox.Show("Error 107:" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' True when a dbTABPASS row has this login and a PASET equal to either Codifica_(cPASS, True)
    ''' or Codifica_(cPASS), compared case- and accent-sensitively through the CS_AS collation. Rows
    ''' stored with either encoding therefore pass. A null result, no rows or an error give False.
    ''' </summary>
    Public Shared Function ExistUsuario_(ByVal cLOGIN As String, ByVal cPASS As String, ByVal PassConnectionString As String) As Boolean
        Try

            Dim BUSCAR_Q As String
            BUSCAR_Q = String.Format("SELECT ID,LOGIN,PASET FROM dbTABPASS WHERE LOGIN='{0}' AND (PASET COLLATE SQL_Latin1_General_CP1_CS_AS ='{1}' OR PASET COLLATE SQL_Latin1_General_CP1_CS_AS ='{2}');",
                       SqlText(cLOGIN), SqlText(Codifica_(cPASS, True)), SqlText(Codifica_(cPASS)))
            Dim DT As DataTable

            DT = SqlHelper.ExecuteDatatable(BUSCAR_Q, PassConnectionString)

            If DT IsNot Nothing Then
                If DT.Rows.Count > 0 Then
                    Return True
                End If
            End If
            Return False

        Catch ex As Exception
            MessageBox.Show("Error 107:" & ex.Message)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Same check as ExistUsuario_, run against the DbMinetra table, whose key column is CVE_ENC
    ''' instead of ID. It never calls ChangeProjectByUser.
    ''' </summary>
    Public Shared Function ExistUsuarioDbMinetra(ByVal cLOGIN As String, ByVal cPASS As String, ByVal PassConnectionString As String) As Boolean
        Try

            Dim BUSCAR_Q As String
            BUSCAR_Q = String.Format("SELECT CVE_ENC,LOGIN,PASET FROM dbTABPASS WHERE LOGIN='{0}' AND (PASET COLLATE SQL_Latin1_General_CP1_CS_AS ='{1}' OR PASET COLLATE SQL_Latin1_General_CP1_CS_AS ='{2}');",
                       SqlText(cLOGIN), SqlText(Codifica_(cPASS, True)), SqlText(Codifica_(cPASS)))
            Dim DT As DataTable

            DT = SqlHelper.ExecuteDatatable(BUSCAR_Q, PassConnectionString)

            If DT IsNot Nothing Then
                If DT.Rows.Count > 0 Then
                    Return True
                End If
            End If
            Return False

        Catch ex As Exception
            MessageBox.Show(String.Format("ExistUsuarioDbMinetra: {0}", ex.Message))
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Obtiene la cadena con las iniciales de un usuario y las iniciales de todos los usuarios que están a su cargo, separadas por comas.
    ''' </summary>
    ''' <param name="Usuario">Usuario del cual se desean obtener las iniciales.</param>
    ''' <returns></returns>
    Public Function GetInicialesYSusSubordinados(ByVal Usuario As CLS_USUARIO) As String

        Dim rtnValue As New Text.StringBuilder

        If Usuario Is Nothing Then
            Throw New Exception("No ha espificado el usuario de quien desea obtener sus subordinados.")
        End If

        rtnValue.Append(Usuario.Iniciales)
        ' GetAllUsuario_ shows its errors and yields Nothing rather than throwing.
        ' GetInicialesSubordinados treats Nothing as no subordinates, so the result is then just
        ' the user's initials.
        Dim dtSubordinados As DataTable = GetAllUsuario_()

        rtnValue.Append(GetInicialesSubordinados(Usuario.ID, dtSubordinados))

        Return rtnValue.ToString
    End Function

    ''' <summary>
    ''' Depth-first walk: for each row whose IdJefe equals UserId, it appends "," plus that row's
    ''' InicPW and then recurses on the row's ID. A null or empty table and a user with no
    ''' subordinates both give an empty string. No visited set is kept, so the IdJefe links are
    ''' expected to form a tree.
    ''' </summary>
    Public Function GetInicialesSubordinados(UserId As Integer, dtUsuarios As DataTable) As String
        Dim rtnValue As New Text.StringBuilder

        If dtUsuarios Is Nothing OrElse dtUsuarios.Rows.Count = 0 Then
            Return String.Empty
        End If

        ' The filter becomes, for example, "IdJefe = 4", and CurrentRows leaves out rows deleted
        ' from the table. Column names here and in Item resolve case-insensitively against the
        ' table's columns when no exact match exists.
        Dim dtDirectSubordinados() As DataRow = dtUsuarios.Select(String.Format("IdJefe = {0}", UserId), "", DataViewRowState.CurrentRows)

        If dtDirectSubordinados Is Nothing OrElse dtDirectSubordinados.Length = 0 Then
            Return String.Empty
        End If
        For Each dr As DataRow In dtDirectSubordinados
            rtnValue.Append("," & dr.Item("InicPW").ToString)
            rtnValue.Append(GetInicialesSubordinados(CInt(dr.Item("ID")), dtUsuarios))
        Next

        Return rtnValue.ToString
    End Function

    ''' <summary>
    ''' Obtiene la cadena con los Logins de un usuario y los Logins de todos los usuarios que están a su cargo, separados por comas.
    ''' </summary>
    ''' <param name="Usuario">Usuario del cual se desean obtener los Logins.</param>
    ''' <returns></returns>
    Public Function GetLoginYSusSubordinados(ByVal Usuario As CLS_USUARIO) As String

        Dim rtnValue As New Text.StringBuilder

        If Usuario Is Nothing Then
            Throw New Exception("No ha espificado el usuario de quien desea obtener sus subordinados.")
        End If

        rtnValue.Append(Usuario.Login)
        Dim dtSubordinados As DataTable = GetAllUsuario_()

        rtnValue.Append(GetLoginSubordinados(Usuario.ID, dtSubordinados))

        Return rtnValue.ToString
    End Function

    ''' <summary>
    ''' Mirror of GetInicialesSubordinados that appends "," plus Login for each subordinate before
    ''' recursing on its ID. Null or empty tables and users without subordinates give an empty
    ''' string.
    ''' </summary>
    Public Function GetLoginSubordinados(UserId As Integer, dtUsuarios As DataTable) As String
        Dim rtnValue As New Text.StringBuilder

        If dtUsuarios Is Nothing OrElse dtUsuarios.Rows.Count = 0 Then
            Return String.Empty
        End If

        Dim dtDirectSubordinados() As DataRow = dtUsuarios.Select(String.Format("IdJefe = {0}", UserId), "", DataViewRowState.CurrentRows)

        If dtDirectSubordinados Is Nothing OrElse dtDirectSubordinados.Length = 0 Then
            Return String.Empty
        End If
        For Each dr As DataRow In dtDirectSubordinados
            rtnValue.Append("," & dr.Item("Login").ToString)
            rtnValue.Append(GetLoginSubordinados(CInt(dr.Item("ID")), dtUsuarios))

        Next

        Return rtnValue.ToString
    End Function

#Region "Metodos solos para insertar en la conexion del cliente"
    ''' <summary>
    ''' Inserts the user into the database behind ConexionPass with the same column values as
    ''' InsertUser. It never writes ADUSERGUID, always writes one relation row for m_GroupId, and
    ''' saves no permissions. Returns the new id; errors are shown as "Error 102:" and return 0.
    ''' </summary>
    Public Overridable Function Insert2User(ConexionPass As String) As Integer

        Dim INSERT_Q As String
        Dim ReturnValue As Integer
        Dim DA As CLS_DATA
        DA = New CLS_DATA(ConexionPass)
        Try

            INSERT_Q = "BEGIN TRAN;" & vbCrLf _
                        & "INSERT INTO dbTABPASS (INICPW,NOMBREPW,LOGIN,PASET,EMAIL,PUESTO,NIVEL,DIAINI,DIAFIN,DIAS,HORAINI," _
                        & "HORAFIN,CODIGO,IDJEFE,USAR_EMAIL) VALUES ('" _
                        & SqlText(m_INICIALES) & "','" & SqlText(m_NOMBRE) & "','" & SqlText(m_LOGIN) & "','" & SqlText(Codifica_(m_PASS)) & "','" & SqlText(m_EMAIL) & "'," & _
                        m_PUESTO.ToString & "," & m_NIVEL.ToString & "," & m_DIAINI.ToString & "," & m_DIAFIN.ToString & ",'" & _
                        SqlText(m_DIAS) & "','" & Format(m_HORAINI, "HH:mm:ss") & "','" & Format(m_HORAFIN, "HH:mm:ss") & "','" & SqlText(m_CODIGO) & "'," &
                        m_IdJefe & "," & m_UseEmail & ");" &
                        "SELECT @@IDENTITY As 'Identity';COMMIT TRAN;"


            ' This local ID shadows the property and receives the identity selected at the end of
            ' the batch.
            Dim ID As Integer = SqlHelper.ExecuteScalar(INSERT_Q, ConexionPass)
            If ID > 0 Then
                INSERT_Q = "BEGIN TRAN;" &
                    "DELETE dbREL_GROUP_USER where USER_ID=" & ID & ";" &
                    "INSERT INTO dbRel_GROUP_USER (GROUP_ID,USER_ID,STATUS,CREATE_DATE,CREATE_USER) VALUES (" & m_GroupId & "," & ID & ",0,getDate(),'" & gUsuario.ID & "');" &
                    "COMMIT TRAN;"
                ReturnValue = SqlHelper.ExecuteNonQuery(INSERT_Q, ConexionPass)
            End If


            ' The permissions object is replaced with an empty one after the insert, so
            ' permissions loaded earlier are no longer held by this object.
            m_PERMISOS = New CLS_PERMISOS
            Return ID


        Catch ex As Exception
            MessageBox.Show(String.Format("Error 102:{0}", ex.Message))
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' Runs the same UPDATE as UpdateUser on the database behind ConexionPass, without the
    ''' ADUSERGUID slot, with one relation row for m_GroupId and without saving permissions. Returns
    ''' Me.ID when a row with these initials was updated, and 0 when none was or after a shown
    ''' error.
    ''' </summary>
    Public Overridable Function Update2User(ConexionPass As String) As Integer

        Dim DA As CLS_DATA
        Dim UPDATE_Q As String
        Dim ReturnValue As Integer
        Dim DT As New DataTable

        DA = New CLS_DATA(ConexionPass)
        Try

            UPDATE_Q = "UPDATE dbTABPASS SET NOMBREPW='" & SqlText(m_NOMBRE) & "',LOGIN='" & SqlText(m_LOGIN) & "',PASET='" & SqlText(Codifica_(m_PASS)) & "',EMAIL='" & SqlText(m_EMAIL) & "',PUESTO=" & _
                m_PUESTO.ToString & ",NIVEL=" & m_NIVEL.ToString & ",DIAINI=" & m_DIAINI.ToString & ",DIAFIN=" & m_DIAFIN.ToString & ",DIAS='" & SqlText(m_DIAS) & "',HORAINI='" & _
                Format(m_HORAINI, "HH:mm:ss") & "',HORAFIN='" & Format(m_HORAFIN, "HH:mm:ss") & "',CODIGO='" & SqlText(m_CODIGO) & "',IDJEFE=" & m_IdJefe & ", USAR_EMAIL=" & m_UseEmail & "  WHERE INICPW='" & SqlText(m_INICIALES) & "';"

            Dim ID As Integer = SqlHelper.ExecuteNonQuery(UPDATE_Q, ConexionPass)

            If ID > 0 Then
                ' Switches ID from the affected-row count to the user's own id before the relation
                ' statements are built.
                ID = Me.ID
                UPDATE_Q = "BEGIN TRAN;" &
                    "DELETE dbREL_GROUP_USER where USER_ID=" & ID & ";" &
                    "INSERT INTO dbRel_GROUP_USER (GROUP_ID,USER_ID,STATUS,CREATE_DATE,CREATE_USER) VALUES (" & m_GroupId & "," & ID & ",0,getDate(),'" & gUsuario.ID & "');" &
                    "COMMIT TRAN;"

                ReturnValue = SqlHelper.ExecuteNonQuery(UPDATE_Q, ConexionPass)
            End If

            Return ID

        Catch ex As Exception
            MessageBox.Show(String.Format("Error en CLS_USUARIO.Update:{0}", ex.Message))
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Runs the same UPDATE as Update2User but on CONFIG.CONN_STRING_PASS. It records ID_Usuario
    ''' instead of gUsuario.ID as CREATE_USER and then saves permissions. The return value is
    ''' m_PERMISOS.Save's result, or 0 after a shown error.
    ''' </summary>
    Public Overridable Function Update2FenreVik(ByVal ID_Usuario As Integer) As Integer

        Dim DA As CLS_DATA
        Dim UPDATE_Q As String
        Dim ReturnValue As Integer
        Dim DT As New DataTable

        DA = New CLS_DATA(CONFIG.CONN_STRING_PASS)
        Try

            UPDATE_Q = "UPDATE dbTABPASS SET NOMBREPW='" & SqlText(m_NOMBRE) & "',LOGIN='" & SqlText(m_LOGIN) & "',PASET='" & SqlText(Codifica_(m_PASS)) & "',EMAIL='" & SqlText(m_EMAIL) & "',PUESTO=" & _
                m_PUESTO.ToString & ",NIVEL=" & m_NIVEL.ToString & ",DIAINI=" & m_DIAINI.ToString & ",DIAFIN=" & m_DIAFIN.ToString & ",DIAS='" & SqlText(m_DIAS) & "',HORAINI='" & _
                Format(m_HORAINI, "HH:mm:ss") & "',HORAFIN='" & Format(m_HORAFIN, "HH:mm:ss") & "',CODIGO='" & SqlText(m_CODIGO) & "',IDJEFE=" & m_IdJefe & ", USAR_EMAIL=" & m_UseEmail & "  WHERE INICPW='" & SqlText(m_INICIALES) & "';"

            Dim ID As Integer = SqlHelper.ExecuteNonQuery(UPDATE_Q, CONFIG.CONN_STRING_PASS)

            If ID > 0 Then
                ID = Me.ID
                UPDATE_Q = "BEGIN TRAN;" &
                    "DELETE dbREL_GROUP_USER where USER_ID=" & ID & ";" &
                    "INSERT INTO dbRel_GROUP_USER (GROUP_ID,USER_ID,STATUS,CREATE_DATE,CREATE_USER) VALUES (" & m_GroupId & "," & ID & ",0,getDate(),'" & ID_Usuario & "');" &
                    "COMMIT TRAN;"

                ReturnValue = SqlHelper.ExecuteNonQuery(UPDATE_Q, CONFIG.CONN_STRING_PASS)
            End If
            ' Runs even when no row matched the initials, as in UpdateUser.
            ID = m_PERMISOS.Save(m_ID)        'se actualizan los permisos del usuario
            Return ID

        Catch ex As Exception
            MessageBox.Show(String.Format("Error en CLS_USUARIO.Update:{0}", ex.Message))
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Excribe una fila de uza relacion de usuario-grupo en la base de datos DBMinetra.
    ''' </summary>
    ''' <param name="relation">Fila que corresponde a la relación de usuario-grupo a insertar.</param>
    ''' <param name="License">Licencia del grupo padre.</param>
    ''' <returns></returns>
    Public Overridable Function ImportToDbMinetra(relation As DataRow, License As String) As Integer

        Dim INSERT_Q As String
        Dim ReturnValue As Integer
        Dim DA As New CLS_SqlCommandWithTransaction(CONFIG_CORP.DbMinetraConnectionString)
        Try

            INSERT_Q = "INSERT INTO dbTABPASS (INICPW,NOMBREPW,LOGIN,PASET,EMAIL,CVEPUESS,NIVEL,DIAINI,DIAFIN,DIAS,HORAINI," _
                        & "HORAFIN,CODIGO,INICPW_JEFE,USAR_EMAIL, LICENSE, FHA_ALTA) VALUES ('" _
                        & SqlText(m_INICIALES) & "','" & SqlText(m_NOMBRE) & "','" & SqlText(m_LOGIN) & "','" & SqlText(Codifica_(m_PASS)) & "','" & SqlText(m_EMAIL) & "','" & SqlText(Me.ClavePuesto) & "'," & _
                        m_NIVEL.ToString & "," & m_DIAINI.ToString & "," & m_DIAFIN.ToString & ",'" & _
                        SqlText(m_DIAS) & "','" & Format(m_HORAINI, "HH:mm:ss") & "','" & Format(m_HORAFIN, "HH:mm:ss") & "','" & SqlText(m_CODIGO) & "','" &
                        SqlText(InicialesJefe) & "'," & m_UseEmail & ",'" & SqlText(License) & "',GETDATE());" &
                        "SELECT @@IDENTITY As 'Identity';"

            Dim ID As Integer = DA.ExecuteScalar(INSERT_Q)
            If ID > 0 Then
                ' DbMinetra relations are keyed by initials and group name: existing rows for
                ' these initials are deleted and one row for GroupCode is inserted. CREATE_DATE
                ' and CREATE_USER are copied from the relation row, with the date formatted
                ' MM/dd/yyyy HH:mm:ss inside the SQL literal.
                INSERT_Q = "DELETE dbREL_GROUP_USER where INICPW='" & SqlText(m_INICIALES) & "';" _
                    & "INSERT INTO dbRel_GROUP_USER (GROUP_NAME,INICPW,STATUS,CREATE_DATE,CREATE_USER,LICENSE) " _
                    & "VALUES ('" & SqlText(GroupCode) & "','" & SqlText(m_INICIALES) & "',0,'" & CDate(relation("CREATE_DATE")).ToString("MM/dd/yyyy HH:mm:ss") & "','" & SqlText(relation("CREATE_USER").ToString) & "','" & SqlText(License) & "');"
                ReturnValue = DA.ExecuteNonQuery(INSERT_Q)
            End If

            ' Commit is reached whether or not an id came back; without an id only the user insert
            ' was executed.
            DA.CommitTransaction()

            Return ID

        Catch ex As Exception
            DA.RollBackTransaction()
            Throw New Exception(String.Format("InsertLocal {0}", ex.Message))

        End Try

    End Function

    ''' <summary>
    ''' Escribe una fila de uza relacion de usuario-grupo en la base de datos DBMinetra.
    ''' </summary>
    ''' <param name="RelationData">Arreglo que contiene campo por campo los datos de la relación a insertar.</param>
    ''' <param name="User">Objeto de usuario del servicio web que se llena con los datos de este usuario.</param>
    ''' <param name="MinetraWS">Servicio web que guarda el usuario.</param>
    ''' <param name="License">Licencia padre de la relacion.</param>
    ''' <returns></returns>
    Public Overridable Function ImportToDbMinetraWS(RelationData As String(), User As Object, MinetraWS As Object, License As String) As Integer


        Try

            User.Iniciales = Me.m_INICIALES
            User.Nombre = Me.m_NOMBRE
            User.Login = Me.m_LOGIN
            ' The password is handed over as held in m_PASS, without Codifica_.
            User.Password = Me.m_PASS
            User.Correo = Me.m_EMAIL
            User.Puesto = Me.m_PUESTO
            User.Nivel = Me.m_NIVEL
            User.DiaInicio = Me.m_DIAINI
            User.DiaFin = Me.m_DIAFIN
            User.Dias = Me.m_DIAS
            User.HoraInicial = Me.HoraInicial
            User.HoraFinal = Me.HoraFinal
            User.Codigo = Me.m_CODIGO
            User.IdJefe = Me.m_IdJefe
            User.UseEmail = Me.m_UseEmail
            User.GroupId = m_GroupId

            Return MinetraWS.SaveUser(RelationData, User, License)

        Catch ex As Exception
            MessageBox.Show("Error en CLS_USUARIO.ImportToDbMinetraWS: " & ex.Message)
        Finally

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Uses CONFIG.PassConnectionString. Errors are shown and, with no value assigned, False is
    ''' returned.
    ''' </summary>
    Public Shared Function ExistUsuario_ByActiveDirectoryGUID(ActiveDirectoryUserGUID As String) As Boolean
        Try
            Return ExistUsuario_ByActiveDirectoryGUID(ActiveDirectoryUserGUID, CONFIG.PassConnectionString)
        Catch ex As Exception
            MessageBox.Show("Error 107:" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Looks for a row whose ADUSERGUID equals the argument as given, after quote doubling only, so
    ''' callers pass the value in its stored form. On a match, ChangeProjectByUser runs for that
    ''' row's LOGIN, which may replace the global CONFIG, before True is returned. No match or an
    ''' error gives False.
    ''' </summary>
    Public Shared Function ExistUsuario_ByActiveDirectoryGUID(ActiveDirectoryUserGUID As String, PassConnectionString As String) As Boolean
        Try

            Dim BUSCAR_Q As String
            BUSCAR_Q = String.Format("SELECT TOP 1 ID,LOGIN,PASET FROM dbTABPASS WHERE ADUSERGUID='{0}';",
                       SqlText(ActiveDirectoryUserGUID))
            Dim DT As DataTable

            DT = SqlHelper.ExecuteDatatable(BUSCAR_Q, PassConnectionString)

            If DT IsNot Nothing Then
                If DT.Rows.Count > 0 Then
                    ChangeProjectByUser(CStr(DT.Rows(0).Item("LOGIN")))
                    Return True
                End If
            End If
            Return False

        Catch ex As Exception
            MessageBox.Show("Error 107:" & ex.Message)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Case-insensitive check against the live column list, so "aduserguid" matches ADUSERGUID.
    ''' Each call runs the information_schema query again, and an empty column list gives False.
    ''' </summary>
    Public Function UserFieldExists(ByVal FieldName As String) As Boolean

        Dim Fields As List(Of String) = GetUserDataBaseFields(CONFIG.PassConnectionString)

        Return Not Fields.FindIndex(Function(x) x.Equals(FieldName, StringComparison.OrdinalIgnoreCase)) = -1

    End Function

    ''' <summary>
    ''' Returns the column names of dbTABPASS from information_schema on the given connection, in
    ''' the order the server returns them. A null or empty result gives an empty list rather than
    ''' Nothing.
    ''' </summary>
    Public Function GetUserDataBaseFields(ByVal PassConnectionString As String) As List(Of String)
        Dim sql = String.Format("select COLUMN_NAME from information_schema.columns where TABLE_NAME = 'dbTABPASS'")
        Dim FieldsTable = SqlHelper.ExecuteDatatable(sql, PassConnectionString)
        Dim FieldNames As New List(Of String)
        If Not FieldsTable Is Nothing AndAlso FieldsTable.Rows.Count > 0 Then
            For Each field As DataRow In FieldsTable.Rows
                FieldNames.Add(CStr(field("COLUMN_NAME")))
            Next
        End If

        Return FieldNames
    End Function

    ''' <summary>
    ''' Returns PASET of the first row matching both email and login as stored, without Decodifica_.
    ''' No match throws "Email no registrado a ningún usuario.", an empty connection string throws
    ''' "Información incompleta.", and every error leaves wrapped as "GetUserPassword: ...".
    ''' </summary>
    Public Shared Function GetUserPassword(ByVal Email As String, ByVal LOGIN As String) As String
        Try
            Dim PassConnectionString As String
            If LoadFromDbMinetra Then
                PassConnectionString = CONFIG_CORP.DbMinetraConnectionString
            Else
                PassConnectionString = CONFIG.CONN_STRING_PASS
            End If

            If CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(PassConnectionString) Then

                Dim Q = String.Format("select top 1 Login, email, PASET from dbtabpass where email='{0}' and Login='{1}';", SqlText(Email), SqlText(LOGIN))
                Dim DT = SqlHelper.ExecuteDatatable(Q, PassConnectionString)

                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    Return DT.Rows(0)("PASET")
                Else
                    Throw New Exception("Email no registrado a ningún usuario.")
                End If
            Else
                Throw New Exception("Información incompleta.")
            End If
        Catch ex As Exception
            Throw New Exception("GetUserPassword: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns all rows with this email (Login, email, NOMBREPW), or Nothing when there are none.
    ''' An empty connection string throws "Información incompleta.", and errors are rethrown
    ''' prefixed "getUserByEmail:".
    ''' </summary>
    Public Shared Function getUserByEmail(ByVal Email As String) As DataTable
        Try
            Dim PassConnectionString As String
            If LoadFromDbMinetra Then
                PassConnectionString = CONFIG_CORP.DbMinetraConnectionString
            Else
                PassConnectionString = CONFIG.CONN_STRING_PASS
            End If

            If PassConnectionString IsNot Nothing AndAlso Not String.IsNullOrEmpty(PassConnectionString) Then

                Dim Q = String.Format("select Login, email, NOMBREPW from dbtabpass where email='{0}';", SqlText(Email))
                Dim DT = SqlHelper.ExecuteDatatable(Q, PassConnectionString)

                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then

                    Return DT

                End If

            Else
                Throw New Exception("Información incompleta.")
            End If

            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("getUserByEmail: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Stores Codifica_(NewPassword) as PASET for the row matching both email and login, and
    ''' returns the affected-row count, so 0 means the pair matched nothing.
    ''' </summary>
    Public Shared Function ResetUserPassword(ByVal Email As String, ByVal LOGIN As String, ByVal NewPassword As String) As Integer
        Try
            Dim PassConnectionString As String
            If LoadFromDbMinetra Then
                PassConnectionString = CONFIG_CORP.DbMinetraConnectionString
            Else
                PassConnectionString = CONFIG.CONN_STRING_PASS
            End If

            If CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(PassConnectionString) Then

                Dim Q = String.Format("update dbtabpass set PASET = '{2}' where email='{0}' and Login='{1}';", SqlText(Email), SqlText(LOGIN), SqlText(Codifica_(NewPassword)))
                Return SqlHelper.ExecuteNonQuery(Q, PassConnectionString)

            Else
                Throw New Exception("Información incompleta.")
            End If
        Catch ex As Exception
            Throw New Exception("ResetUserPassword: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Dispatches on LoadFromDbMinetra. Errors are shown as "Error 102:" and Nothing is returned; a
    ''' user that is not found also gives Nothing.
    ''' </summary>
    Public Shared Function GetUsuaurioByIniciales_(ByVal cINICIALES As String) As CLS_USUARIO
        Dim rtnValue As CLS_USUARIO = Nothing
        Try
            If Not LoadFromDbMinetra Then
                Return GetUsuaurioByInicialesDbPass(cINICIALES)
            Else
                Return GetUsuarioByInicialesDbMinetra(cINICIALES)
            End If
        Catch ex As Exception
            MessageBox.Show("Error 102:" & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Selects the user with its position's schedule columns aliased with suffix 2, the form
    ''' GetUsuario_ expects. The INNER JOIN on a.puesto = c.id means a user without a matching
    ''' position returns Nothing. Errors are rethrown prefixed with the method name.
    ''' </summary>
    Public Shared Function GetUsuaurioByInicialesDbPass(ByVal cINICIALES As String) As CLS_USUARIO
        Dim rtnValue As CLS_USUARIO = Nothing
        Try
            Dim Q As String = "SELECT a.*,c.CVEPUESS, c.NIVEL as NIVEL2, c.DIAINI as DIAINI2, c.DIAFIN as DIAFIN2, c.HORAINI as HORAINI2, c.HORAFIN as HORAFIN2, c.DIAS as DIAS2 " _
                                & "FROM dbTABPASS a INNER JOIN dbTABPUESS c ON a.puesto=c.id WHERE  a.INICPW='" & SqlText(cINICIALES) & "';"

            rtnValue = GetUsuario_(Q)
        Catch ex As Exception
            Throw New Exception(String.Format("GetUsuaurioByInicialesDbPass: {0}", ex.Message))
        End Try

        Return rtnValue
    End Function

    ''' <summary>
    ''' DbMinetra variant: the position is joined by CVEPUESS rather than by id, and the row is
    ''' mapped by GetUsuarioDbMinetra_.
    ''' </summary>
    Public Shared Function GetUsuarioByInicialesDbMinetra(ByVal Iniciales As String) As CLS_USUARIO
        Dim rtnValue As CLS_USUARIO = Nothing
        Try

            Dim Q As String = String.Format("SELECT a.*,c.CVEPUESS, c.NIVEL as NIVEL2, c.DIAINI as DIAINI2, c.DIAFIN as DIAFIN2, c.HORAINI as HORAINI2, c.HORAFIN as HORAFIN2, c.DIAS as DIAS2 " _
                                & "FROM dbTABPASS a INNER JOIN dbTABPUESS c ON a.CVEPUESS=c.CVEPUESS WHERE a.INICPW='{0}';", SqlText(Iniciales))

            rtnValue = GetUsuarioDbMinetra_(Q)

        Catch ex As Exception
            Throw New Exception(String.Format("GetUsuarioByInicialesDbMinetra: {0}", ex.Message))
        End Try

        Return rtnValue
    End Function

    ''' <summary>
    ''' Dispatches on LoadFromDbMinetra and rethrows errors prefixed "GetUsuaurioByLogin_:", whereas
    ''' GetUsuaurioByIniciales_ shows them instead.
    ''' </summary>
    Public Shared Function GetUsuaurioByLogin_(ByVal cLOGIN As String) As CLS_USUARIO
        Dim rtnValue As CLS_USUARIO = Nothing
        Try
            If Not LoadFromDbMinetra Then
                rtnValue = GetUsuarioByLoginDbPass(cLOGIN)
            Else
                rtnValue = GetUsuarioByLoginDbMinetra(cLOGIN)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetUsuaurioByLogin_: {0}", ex.Message))
        End Try

        Return rtnValue
    End Function
    ''' <summary>
    ''' Same query as GetUsuaurioByInicialesDbPass but matched on LOGIN. If several rows share the
    ''' login, GetUsuario_ maps only the first.
    ''' </summary>
    Public Shared Function GetUsuarioByLoginDbPass(ByVal cLOGIN As String) As CLS_USUARIO
        Dim rtnValue As CLS_USUARIO = Nothing
        Try
            Dim Q As String = "SELECT a.*,c.CVEPUESS, c.NIVEL as NIVEL2, c.DIAINI as DIAINI2, c.DIAFIN as DIAFIN2, c.HORAINI as HORAINI2, c.HORAFIN as HORAFIN2, c.DIAS as DIAS2 " _
                                & "FROM dbTABPASS a INNER JOIN dbTABPUESS c ON a.puesto=c.id WHERE a.LOGIN='" & SqlText(cLOGIN) & "';"

            rtnValue = GetUsuario_(Q)
        Catch ex As Exception
            Throw New Exception(String.Format("GetUsuarioByLoginDbPass: {0}", ex.Message))
        Finally
        End Try

        Return rtnValue
    End Function

    ''' <summary>
    ''' DbMinetra lookup by LOGIN, with the position joined by CVEPUESS.
    ''' </summary>
    Public Shared Function GetUsuarioByLoginDbMinetra(ByVal cLOGIN As String) As CLS_USUARIO
        Dim rtnValue As CLS_USUARIO = Nothing
        Try
            Dim Q As String = String.Format("SELECT a.*,c.CVEPUESS, c.NIVEL as NIVEL2, c.DIAINI as DIAINI2, c.DIAFIN as DIAFIN2, c.HORAINI as HORAINI2, c.HORAFIN as HORAFIN2, c.DIAS as DIAS2 " _
                                & "FROM dbTABPASS a INNER JOIN dbTABPUESS c ON a.CVEPUESS=c.CVEPUESS WHERE a.LOGIN='{0}';", SqlText(cLOGIN))

            rtnValue = GetUsuarioDbMinetra_(Q)
        Catch ex As Exception
            Throw New Exception(String.Format("GetUsuarioByLoginDbMinetra: {0}", ex.Message))
        Finally
        End Try

        Return rtnValue
    End Function

    ''' <summary>
    ''' Pass-database lookup by exact NOMBREPW. Errors are shown and Nothing is returned, and when
    ''' several users share the name only the first row returned is mapped.
    ''' </summary>
    Public Shared Function GetUserByName_(ByVal cName As String) As CLS_USUARIO
        Dim rtnValue As CLS_USUARIO = Nothing
        Try
            Dim Q As String = "SELECT a.*,c.CVEPUESS, c.NIVEL as NIVEL2, c.DIAINI as DIAINI2, c.DIAFIN as DIAFIN2, c.HORAINI as HORAINI2, c.HORAFIN as HORAFIN2, c.DIAS as DIAS2 " _
                                & "FROM dbTABPASS a INNER JOIN dbTABPUESS c ON a.puesto=c.id WHERE a.NOMBREPW='" & SqlText(cName) & "';"

            rtnValue = GetUsuario_(Q)
            Return rtnValue
        Catch ex As Exception
            MessageBox.Show("Error 102:" & ex.Message)
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Dispatches on LoadFromDbMinetra without its own Try; both branches catch their errors and
    ''' return Nothing.
    ''' </summary>
    Public Shared Function GetUserById_(ByVal Id As Integer) As CLS_USUARIO

        If Not LoadFromDbMinetra Then
            Return GetUserByIdDbPass(Id)
        Else
            Return GetUserByIdDbMinetra(Id)
        End If

    End Function

    ''' <summary>
    ''' ID is compared with a quoted literal such as '5', which the server converts for the
    ''' comparison. Errors are shown and Nothing is returned.
    ''' </summary>
    Public Shared Function GetUserByIdDbPass(ByVal Id As Integer) As CLS_USUARIO

        Dim rtnValue As CLS_USUARIO = Nothing
        Try
            Dim Q As String = "SELECT a.*,c.CVEPUESS, c.NIVEL as NIVEL2, c.DIAINI as DIAINI2, c.DIAFIN as DIAFIN2, c.HORAINI as HORAINI2, c.HORAFIN as HORAFIN2, c.DIAS as DIAS2 " _
                                & "FROM dbTABPASS a INNER JOIN dbTABPUESS c ON a.puesto=c.id WHERE a.ID='" & Id & "';"

            rtnValue = GetUsuario_(Q)

        Catch ex As Exception
            MessageBox.Show("Error 102:" & ex.Message)

        End Try

        Return rtnValue
    End Function

    ''' <summary>
    ''' In DbMinetra the id argument is compared with CVE_ENC, the column GetUsuarioDbMinetra_ also
    ''' maps to ID.
    ''' </summary>
    Public Shared Function GetUserByIdDbMinetra(ByVal Id As Integer) As CLS_USUARIO

        Dim rtnValue As CLS_USUARIO = Nothing
        Try

            Dim Q As String = String.Format("SELECT a.*,c.CVEPUESS, c.NIVEL as NIVEL2, c.DIAINI as DIAINI2, c.DIAFIN as DIAFIN2, c.HORAINI as HORAINI2, c.HORAFIN as HORAFIN2, c.DIAS as DIAS2 " _
                                            & "FROM dbTABPASS a INNER JOIN dbTABPUESS c ON a.CVEPUESS=c.CVEPUESS WHERE a.CVE_ENC='{0}';", Id)

            rtnValue = GetUsuarioDbMinetra_(Q)

        Catch ex As Exception
            MessageBox.Show("Error 102:" & ex.Message)

        Finally
        End Try

        Return rtnValue
    End Function

    ''' <summary>
    ''' TOP 1 without ORDER BY leaves the choice of row to the server. Errors are shown and Nothing
    ''' is returned.
    ''' </summary>
    Public Shared Function GetFirstUser() As CLS_USUARIO
        Dim rtnValue As CLS_USUARIO = Nothing
        Try
            Dim Q As String = "SELECT top 1 a.*,c.CVEPUESS, c.NIVEL as NIVEL2, c.DIAINI as DIAINI2, c.DIAFIN as DIAFIN2, c.HORAINI as HORAINI2, c.HORAFIN as HORAFIN2, c.DIAS as DIAS2 " _
                                & "FROM dbTABPASS a INNER JOIN dbTABPUESS c ON a.puesto=c.id "

            rtnValue = GetUsuario_(Q)

        Catch ex As Exception
            MessageBox.Show("Error 102:" & ex.Message)

        Finally
        End Try

        Return rtnValue
    End Function

    ''' <summary>
    ''' Returns the user with the highest ID that has a matching position row.
    ''' </summary>
    Public Shared Function GetLastUser() As CLS_USUARIO
        Dim rtnValue As CLS_USUARIO = Nothing
        Try
            Dim Q As String = "SELECT top 1 a.*,c.CVEPUESS, c.NIVEL as NIVEL2, c.DIAINI as DIAINI2, c.DIAFIN as DIAFIN2, c.HORAINI as HORAINI2, c.HORAFIN as HORAFIN2, c.DIAS as DIAS2 " _
                   & "FROM dbTABPASS a INNER JOIN dbTABPUESS c ON a.puesto=c.id ORDER BY a.ID DESC"

            rtnValue = GetUsuario_(Q)

        Catch ex As Exception
            MessageBox.Show("Error 102:" & ex.Message)

        Finally
        End Try

        Return rtnValue
    End Function

    ''' <summary>
    ''' Maps the first row of a pass-database query into a user. It adds the group aggregates to the
    ''' row, copies the plain columns, then merges the user's own schedule with the position (suffix
    ''' 2) and group (suffix 3) schedules, and finally loads the group list and the permissions of
    ''' the current system. Returns Nothing when no row comes back or CONFIG or its pass connection
    ''' string is missing; errors are rethrown prefixed "GetUsuario_:".
    ''' </summary>
    Private Shared Function GetUsuario_(ByVal sql As String) As CLS_USUARIO

        Dim Usuarios = New CLS_USUARIO
        Dim Row As DataRow
        Dim dtGroups As DataTable

        Try

            ' Always True here, so every merge block below runs.
            Dim TodosLosDiasLaborables As Boolean = True

            ' Fallbacks for sources that fail to convert: start day 1, end day 31, both hours Now,
            ' and all seven days marked. A failed day source therefore widens the merged day range
            ' towards 1 to 31 and, for weekdays, marks the whole week.
            Dim LunesInicialN1 As Integer = 1
            Dim LunesInicialN2 As Integer = 1
            Dim LunesInicialN3 As Integer = 1

            Dim LunesFinalN1 As Integer = 31
            Dim LunesFinalN2 As Integer = 31
            Dim LunesFinalN3 As Integer = 31

            Dim HoraInicialN1 As Date = Now
            Dim HoraInicialN2 As Date = Now
            Dim HoraInicialN3 As Date = Now

            Dim HoraFinalN1 As Date = Now
            Dim HoraFinalN2 As Date = Now
            Dim HoraFinalN3 As Date = Now

            Dim m_DIAN1 As String = "*******"
            Dim m_DIAN2 As String = "*******"
            Dim m_DIAN3 As String = "*******"

            If CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(CONFIG.CONN_STRING_PASS) Then
                dtGroups = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_PASS)

                If Not dtGroups Is Nothing Then
                    If dtGroups.Rows.Count > 0 Then

                        Row = dtGroups.Rows(0)

                        ' GetUserGroupsDbPass adds GROUP_NAME and the suffix-3 columns to this
                        ' row's table and fills them, which must happen before the merges below
                        ' read NIVEL3, DIAINI3 and the rest.
                        Dim dtUserGroupsInfo = GetUserGroupsDbPass(Row)

                        Usuarios.m_ID = CInt(Row.Item("ID"))
                        Usuarios.m_INICIALES = CStr(Row.Item("INICPW"))
                        Usuarios.m_NOMBRE = CStr(Row.Item("NOMBREPW"))
                        Usuarios.m_LOGIN = CStr(Row.Item("LOGIN"))
                        ' PASET goes through Decodifica_ before being held in m_PASS; the writers
                        ' pass m_PASS through Codifica_ again when storing it.
                        Usuarios.m_PASS = Decodifica_(CStr(Row.Item("PASET")))
                        Usuarios.m_EMAIL = Row.Item("EMAIL").ToString.Trim

                        Usuarios.m_CODIGO = CStr(IIf(IsDBNull(Row.Item("CODIGO")), "", Row.Item("CODIGO")))
                        Usuarios.m_PUESTO = CInt(Row.Item("PUESTO"))

                        Usuarios.m_NIVEL = CInt(Row.Item("NIVEL"))
                        If TodosLosDiasLaborables = True Then
                            ' Level rule: 1 when the user, the position or the groups' minimum
                            ' level equals 1, otherwise 99, so any other value is discarded.
                            ' Example: NIVEL 5, NIVEL2 1, NIVEL3 99 gives 1, while NIVEL 5, NIVEL2
                            ' 3, NIVEL3 99 gives 99.
                            If Row("NIVEL") = 1 Or Row("NIVEL2") = 1 Or Row("NIVEL3") = 1 Then
                                Usuarios.m_NIVEL = 1
                            Else
                                Usuarios.m_NIVEL = 99
                            End If
                        End If

                        ' The start day is the smallest of the three sources. Example: DIAINI 5,
                        ' DIAINI2 1, DIAINI3 3 gives 1. Ties fall to the Else branch, which still
                        ' picks the minimum.
                        Usuarios.m_DIAINI = CInt(Row("DIAINI"))
                        If TodosLosDiasLaborables = True Then
                            Try
                                LunesInicialN1 = CInt(Row("DIAINI"))
                            Catch ex As Exception

                            End Try
                            Try
                                LunesInicialN2 = CInt(Row("DIAINI2"))
                            Catch ex As Exception

                            End Try
                            Try
                                LunesInicialN3 = CInt(Row("DIAINI3"))
                            Catch ex As Exception

                            End Try
                            If LunesInicialN1 < LunesInicialN2 Then
                                If LunesInicialN1 < LunesInicialN3 Then
                                    Usuarios.m_DIAINI = LunesInicialN1
                                Else
                                    Usuarios.m_DIAINI = LunesInicialN3
                                End If
                            Else
                                If LunesInicialN2 < LunesInicialN3 Then
                                    Usuarios.m_DIAINI = LunesInicialN2
                                Else
                                    Usuarios.m_DIAINI = LunesInicialN3
                                End If
                            End If
                        End If


                        ' The end day is the largest of the three. Example: DIAFIN 20, DIAFIN2 25,
                        ' DIAFIN3 31 gives 31. A source that fails to convert counts as 31, which
                        ' alone makes the result 31.
                        Usuarios.m_DIAFIN = CInt(Row("DIAFIN"))
                        If TodosLosDiasLaborables = True Then
                            Try
                                LunesFinalN1 = CInt(Row("DIAFIN"))
                            Catch ex As Exception

                            End Try
                            Try
                                LunesFinalN2 = CInt(Row("DIAFIN2"))
                            Catch ex As Exception

                            End Try
                            Try
                                LunesFinalN3 = CInt(Row("DIAFIN3"))
                            Catch ex As Exception

                            End Try
                            If LunesFinalN1 > LunesFinalN2 Then
                                If LunesFinalN1 > LunesFinalN3 Then
                                    Usuarios.m_DIAFIN = LunesFinalN1
                                Else
                                    Usuarios.m_DIAFIN = LunesFinalN3
                                End If
                            Else
                                If LunesFinalN2 > LunesFinalN3 Then
                                    Usuarios.m_DIAFIN = LunesFinalN2
                                Else
                                    Usuarios.m_DIAFIN = LunesFinalN3
                                End If
                            End If
                        End If

                        ' The start hour is the earliest of the three Date values. Whole Date
                        ' values are compared, so any date part a column carries takes part, and a
                        ' source that fails to convert stays at Now.
                        Usuarios.m_HORAINI = Row("HORAINI")
                        If TodosLosDiasLaborables = True Then

                            Try
                                HoraInicialN1 = CDate(Row("HORAINI"))
                            Catch ex As Exception

                            End Try
                            Try
                                HoraInicialN2 = CDate(Row("HORAINI2"))
                            Catch ex As Exception

                            End Try
                            Try
                                HoraInicialN3 = CDate(Row("HORAINI3"))
                            Catch ex As Exception

                            End Try
                            If HoraInicialN1 < HoraInicialN2 Then
                                If HoraInicialN1 < HoraInicialN3 Then
                                    Usuarios.m_HORAINI = HoraInicialN1
                                Else
                                    Usuarios.m_HORAINI = HoraInicialN3
                                End If
                            Else
                                If HoraInicialN2 < HoraInicialN3 Then
                                    Usuarios.m_HORAINI = HoraInicialN2
                                Else
                                    Usuarios.m_HORAINI = HoraInicialN3
                                End If
                            End If

                        End If

                        ' The end hour is the latest of the three. Example: on the same date,
                        ' HORAFIN 14:00, HORAFIN2 18:00 and HORAFIN3 16:00 give 18:00.
                        Usuarios.m_HORAFIN = Row("HORAFIN")
                        If TodosLosDiasLaborables = True Then
                            Try
                                HoraFinalN1 = CDate(Row("HORAFIN"))
                            Catch ex As Exception

                            End Try
                            Try
                                HoraFinalN2 = CDate(Row("HORAFIN2"))
                            Catch ex As Exception

                            End Try
                            Try
                                HoraFinalN3 = CDate(Row("HORAFIN3"))
                            Catch ex As Exception

                            End Try
                            If HoraFinalN1 > HoraFinalN2 Then
                                If HoraFinalN1 > HoraFinalN3 Then
                                    Usuarios.m_HORAFIN = HoraFinalN1
                                Else
                                    Usuarios.m_HORAFIN = HoraFinalN3
                                End If
                            Else
                                If HoraFinalN2 > HoraFinalN3 Then
                                    Usuarios.m_HORAFIN = HoraFinalN2
                                Else
                                    Usuarios.m_HORAFIN = HoraFinalN3
                                End If
                            End If

                        End If

                        ' Days are merged position by position: a day is worked if any source
                        ' marks it with '*', and any other character counts as a blank. Example:
                        ' "*****  ", "     * " and "       " give "****** ".
                        Usuarios.m_DIAS = Row("DIAS")
                        If TodosLosDiasLaborables = True Then
                            Dim DiasN3 As String = ""
                            Dim Conta As Integer
                            Try
                                m_DIAN1 = Row("DIAS").ToString
                                ' A DBNull converts to an empty string and is padded to seven
                                ' blanks, adding no days. The all-days default survives only when
                                ' reading the column throws; strings longer than seven count only
                                ' their first seven characters.
                                If m_DIAN1.Length < 7 Then
                                    m_DIAN1 = m_DIAN1.PadRight(7)
                                End If

                            Catch ex As Exception

                            End Try
                            Try
                                m_DIAN2 = Row("DIAS2").ToString
                                If m_DIAN2.Length < 7 Then
                                    m_DIAN2 = m_DIAN2.PadRight(7)
                                End If

                            Catch ex As Exception

                            End Try
                            Try
                                m_DIAN3 = Row("DIAS3").ToString
                                If m_DIAN3.Length < 7 Then
                                    m_DIAN3 = m_DIAN3.PadRight(7)
                                End If

                            Catch ex As Exception

                            End Try

                            For Conta = 0 To 6 Step 1
                                If m_DIAN1.Substring(Conta, 1) = "*" Or m_DIAN2.Substring(Conta, 1) = "*" Or m_DIAN3.Substring(Conta, 1) = "*" Then
                                    DiasN3 = DiasN3 & "*"
                                Else
                                    DiasN3 = DiasN3 & " "
                                End If

                            Next
                            Usuarios.m_DIAS = DiasN3
                        End If

                        ' Each weekday flag reads one position of the merged string, Monday first
                        ' as the field names run. A non-blank character sets the flag; a blank, or
                        ' a position past the end where Mid returns "", clears it.
                        Usuarios.m_PositionCode = Row("CVEPUESS").ToString.Trim
                        Usuarios.m_LUNES = IIf(Trim(Mid(Usuarios.m_DIAS, 1, 1)) = "", False, True)
                        Usuarios.m_MARTES = IIf(Trim(Mid(Usuarios.m_DIAS, 2, 1)) = "", False, True)
                        Usuarios.m_MIERCOLES = IIf(Trim(Mid(Usuarios.m_DIAS, 3, 1)) = "", False, True)
                        Usuarios.m_JUEVES = IIf(Trim(Mid(Usuarios.m_DIAS, 4, 1)) = "", False, True)
                        Usuarios.m_VIERNES = IIf(Trim(Mid(Usuarios.m_DIAS, 5, 1)) = "", False, True)
                        Usuarios.m_SABADO = IIf(Trim(Mid(Usuarios.m_DIAS, 6, 1)) = "", False, True)
                        Usuarios.m_DOMINGO = IIf(Trim(Mid(Usuarios.m_DIAS, 7, 1)) = "", False, True)
                        ' A blank USAR_EMAIL becomes 0; otherwise the trimmed text is stored in
                        ' m_UseEmail.
                        Usuarios.m_UseEmail = IIf(Row("USAR_EMAIL").ToString.Trim.Length = 0, 0, Row("USAR_EMAIL").ToString.Trim)

                        ' The object is new, so this Clear and the later one on m_GroupsInfo only
                        ' guarantee empty lists before the group loop fills them.
                        Usuarios.GroupsIds.Clear()

                        'Si se requiere activar este campo , primero se debe guardar la informacion encriptada
                        If Row.Table.Columns.Contains("ADUSERGUID") = True Then
                            ' A stored value that Decodifica_ cannot handle is swallowed and
                            ' leaves the GUID empty instead of failing the whole load.
                            If Not String.IsNullOrWhiteSpace(Row.Item("ADUSERGUID").ToString) Then
                                Try
                                    Usuarios.ADUserGUID = Decodifica_(Row.Item("ADUSERGUID").ToString)
                                Catch
                                    Usuarios.ADUserGUID = String.Empty
                                End Try
                            Else
                                Usuarios.ADUserGUID = String.Empty
                            End If
                        End If

                        ' GetUserGroups always returns at least one row: the "Grupo Default" row
                        ' with id 1 when the user has no groups. So Rows(0) exists, and a DBNull
                        ' id also falls back to 1.
                        Usuarios.m_GroupId = If(Not IsDBNull(dtUserGroupsInfo.Rows(0).Item("GROUP_ID")), dtUserGroupsInfo.Rows(0).Item("GROUP_ID"), 1)
                        Usuarios.m_GroupCode = dtUserGroupsInfo.Rows(0).Item("GROUP_NAME").ToString.Trim

                        Usuarios.m_GroupsInfo.Clear()
                        ' The group columns are renamed to the plain names ID, NIVEL, DIAS,
                        ' HORAFIN, HORAINI, DIAINI and DIAFIN before each row goes to
                        ' CLS_GROUP.GetEntityObject. After this the loop must read ID, not
                        ' GROUP_ID.
                        dtUserGroupsInfo.Columns("GROUP_ID").ColumnName = "ID"
                        dtUserGroupsInfo.Columns("NIVEL3").ColumnName = "NIVEL"
                        dtUserGroupsInfo.Columns("DIAS3").ColumnName = "DIAS"
                        dtUserGroupsInfo.Columns("HORAFIN3").ColumnName = "HORAFIN"
                        dtUserGroupsInfo.Columns("HORAINI3").ColumnName = "HORAINI"
                        dtUserGroupsInfo.Columns("DIAINI3").ColumnName = "DIAINI"
                        dtUserGroupsInfo.Columns("DIAFIN3").ColumnName = "DIAFIN"
                        For Each dr As DataRow In dtUserGroupsInfo.Rows
                            Usuarios.m_GroupsInfo.Add(CLS_GROUP.GetEntityObject(dr))
                            Usuarios.m_GroupsIds.Add(dr.Item("ID"))
                            Usuarios.m_GroupsNames.Add(dr.Item("GROUP_NAME").ToString)
                        Next

                        ' Permissions are loaded for the system whose CVESIS99 equals
                        ' CONFIG.CLAVE_SISTEMA, using this user's id, position and primary group.
                        ' With no matching system, the empty permissions from the constructor
                        ' remain. Reusing Row as the loop variable is harmless because all user
                        ' columns have already been read.
                        Dim dtSistemas As DataTable = CLS_SISTEMA.GetAllSistemas_
                        If dtSistemas IsNot Nothing Then
                            For Each Row In dtSistemas.Rows
                                If Row("CVESIS99") = CONFIG.CLAVE_SISTEMA Then
                                    Usuarios.m_PERMISOS = CLS_PERMISOS.GetAllPerms_(CInt(Row.Item("ID")), Usuarios.ID, Usuarios.Puesto, Usuarios.GroupId)
                                    Exit For
                                End If
                            Next
                        End If

                        Return Usuarios
                    Else
                        Return Nothing

                    End If

                End If
            End If


        Catch ex As Exception
            Throw New Exception(String.Format("GetUsuario_: {0}", ex.Message))
        Finally
        End Try

    End Function

    ''' <summary>
    ''' DbMinetra counterpart of GetUsuario_. The id comes from CVE_ENC; ClavePuesto, TELEFONO and
    ''' IS_SUPER_USER are read, while PUESTO and ADUSERGUID are not. Groups are looked up by
    ''' initials, only their names and ids are kept, and no permissions are loaded. Returns Nothing
    ''' when no row comes back or the DbMinetra connection string is blank; errors are rethrown
    ''' prefixed "GetUsuarioDbMinetra_:".
    ''' </summary>
    Public Shared Function GetUsuarioDbMinetra_(ByVal sql As String) As CLS_USUARIO

        Dim Usuarios = New CLS_USUARIO
        Dim Row As DataRow
        Dim dtGroups As DataTable

        Try

            Dim TodosLosDiasLaborables As Boolean = True

            Dim LunesInicialN1 As Integer = 1
            Dim LunesInicialN2 As Integer = 1
            Dim LunesInicialN3 As Integer = 1

            Dim LunesFinalN1 As Integer = 31
            Dim LunesFinalN2 As Integer = 31
            Dim LunesFinalN3 As Integer = 31

            Dim HoraInicialN1 As Date = Now
            Dim HoraInicialN2 As Date = Now
            Dim HoraInicialN3 As Date = Now

            Dim HoraFinalN1 As Date = Now
            Dim HoraFinalN2 As Date = Now
            Dim HoraFinalN3 As Date = Now

            Dim m_DIAN1 As String = "*******"
            Dim m_DIAN2 As String = "*******"
            Dim m_DIAN3 As String = "*******"

            ' The query runs on CONFIG_CORP.DbMinetraConnectionString, but CONFIG must also be set
            ' for this branch to run.
            If CONFIG IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(CONFIG_CORP.DbMinetraConnectionString) Then
                dtGroups = SqlHelper.ExecuteDatatable(sql, CONFIG_CORP.DbMinetraConnectionString)

                If Not dtGroups Is Nothing Then
                    If dtGroups.Rows.Count > 0 Then

                        Row = dtGroups.Rows(0)

                        ' Adds GROUP_NAME and the suffix-3 aggregates to the row, looking the
                        ' groups up by the row's INICPW.
                        Dim dtUserGroupsInfo = GetUserGroupsDbMinetra(Row)

                        Usuarios.m_ID = CInt(Row.Item("CVE_ENC"))
                        Usuarios.m_INICIALES = CStr(Row.Item("INICPW"))
                        Usuarios.m_NOMBRE = CStr(Row.Item("NOMBREPW"))
                        Usuarios.m_LOGIN = CStr(Row.Item("LOGIN"))
                        Usuarios.m_PASS = Decodifica_(CStr(Row.Item("PASET")))
                        Usuarios.m_EMAIL = Row.Item("EMAIL").ToString.Trim

                        Usuarios.m_CODIGO = CStr(IIf(IsDBNull(Row.Item("CODIGO")), "", Row.Item("CODIGO")))
                        Usuarios.ClavePuesto = Row("CVEPUESS").ToString.Trim
                        Usuarios.m_NIVEL = CInt(Row.Item("NIVEL"))
                        Usuarios.m_TELEFONO = If(IsDBNull(Row.Item("TELEFONO")), "", Row.Item("TELEFONO"))
                        ' CBool on a DBNull IS_SUPER_USER throws; the exception reaches the Catch,
                        ' and the whole load fails.
                        Usuarios.IsSuperUser = CBool(Row.Item("IS_SUPER_USER"))

                        If TodosLosDiasLaborables = True Then
                            ' Same merge rules as GetUsuario_ for level, day range, hours and
                            ' weekdays.
                            If Row("NIVEL") = 1 Or Row("NIVEL2") = 1 Or Row("NIVEL3") = 1 Then
                                Usuarios.m_NIVEL = 1
                            Else
                                Usuarios.m_NIVEL = 99
                            End If
                        End If

                        Usuarios.m_DIAINI = CInt(Row("DIAINI"))
                        If TodosLosDiasLaborables = True Then
                            Try
                                LunesInicialN1 = CInt(Row("DIAINI"))
                            Catch ex As Exception

                            End Try
                            Try
                                LunesInicialN2 = CInt(Row("DIAINI2"))
                            Catch ex As Exception

                            End Try
                            Try
                                LunesInicialN3 = CInt(Row("DIAINI3"))
                            Catch ex As Exception

                            End Try
                            If LunesInicialN1 < LunesInicialN2 Then
                                If LunesInicialN1 < LunesInicialN3 Then
                                    Usuarios.m_DIAINI = LunesInicialN1
                                Else
                                    Usuarios.m_DIAINI = LunesInicialN3
                                End If
                            Else
                                If LunesInicialN2 < LunesInicialN3 Then
                                    Usuarios.m_DIAINI = LunesInicialN2
                                Else
                                    Usuarios.m_DIAINI = LunesInicialN3
                                End If
                            End If
                        End If


                        Usuarios.m_DIAFIN = CInt(Row("DIAFIN"))
                        If TodosLosDiasLaborables = True Then
                            Try
                                LunesFinalN1 = CInt(Row("DIAFIN"))
                            Catch ex As Exception

                            End Try
                            Try
                                LunesFinalN2 = CInt(Row("DIAFIN2"))
                            Catch ex As Exception

                            End Try
                            Try
                                LunesFinalN3 = CInt(Row("DIAFIN3"))
                            Catch ex As Exception

                            End Try
                            If LunesFinalN1 > LunesFinalN2 Then
                                If LunesFinalN1 > LunesFinalN3 Then
                                    Usuarios.m_DIAFIN = LunesFinalN1
                                Else
                                    Usuarios.m_DIAFIN = LunesFinalN3
                                End If
                            Else
                                If LunesFinalN2 > LunesFinalN3 Then
                                    Usuarios.m_DIAFIN = LunesFinalN2
                                Else
                                    Usuarios.m_DIAFIN = LunesFinalN3
                                End If
                            End If
                        End If

                        Usuarios.m_HORAINI = Row("HORAINI")
                        If TodosLosDiasLaborables = True Then

                            Try
                                HoraInicialN1 = CDate(Row("HORAINI"))
                            Catch ex As Exception

                            End Try
                            Try
                                HoraInicialN2 = CDate(Row("HORAINI2"))
                            Catch ex As Exception

                            End Try
                            Try
                                HoraInicialN3 = CDate(Row("HORAINI3"))
                            Catch ex As Exception

                            End Try
                            If HoraInicialN1 < HoraInicialN2 Then
                                If HoraInicialN1 < HoraInicialN3 Then
                                    Usuarios.m_HORAINI = HoraInicialN1
                                Else
                                    Usuarios.m_HORAINI = HoraInicialN3
                                End If
                            Else
                                If HoraInicialN2 < HoraInicialN3 Then
                                    Usuarios.m_HORAINI = HoraInicialN2
                                Else
                                    Usuarios.m_HORAINI = HoraInicialN3
                                End If
                            End If

                        End If

                        Usuarios.m_HORAFIN = Row("HORAFIN")
                        If TodosLosDiasLaborables = True Then
                            Try
                                HoraFinalN1 = CDate(Row("HORAFIN"))
                            Catch ex As Exception

                            End Try
                            Try
                                HoraFinalN2 = CDate(Row("HORAFIN2"))
                            Catch ex As Exception

                            End Try
                            Try
                                HoraFinalN3 = CDate(Row("HORAFIN3"))
                            Catch ex As Exception

                            End Try
                            If HoraFinalN1 > HoraFinalN2 Then
                                If HoraFinalN1 > HoraFinalN3 Then
                                    Usuarios.m_HORAFIN = HoraFinalN1
                                Else
                                    Usuarios.m_HORAFIN = HoraFinalN3
                                End If
                            Else
                                If HoraFinalN2 > HoraFinalN3 Then
                                    Usuarios.m_HORAFIN = HoraFinalN2
                                Else
                                    Usuarios.m_HORAFIN = HoraFinalN3
                                End If
                            End If

                        End If

                        Usuarios.m_DIAS = Row("DIAS")
                        If TodosLosDiasLaborables = True Then
                            Dim DiasN3 As String = ""
                            Dim Conta As Integer
                            Try
                                m_DIAN1 = Row("DIAS").ToString
                                If m_DIAN1.Length < 7 Then
                                    m_DIAN1 = m_DIAN1.PadRight(7)
                                End If

                            Catch ex As Exception

                            End Try
                            Try
                                m_DIAN2 = Row("DIAS2").ToString
                                If m_DIAN2.Length < 7 Then
                                    m_DIAN2 = m_DIAN2.PadRight(7)
                                End If

                            Catch ex As Exception

                            End Try
                            Try
                                m_DIAN3 = Row("DIAS3").ToString
                                If m_DIAN3.Length < 7 Then
                                    m_DIAN3 = m_DIAN3.PadRight(7)
                                End If

                            Catch ex As Exception

                            End Try

                            For Conta = 0 To 6 Step 1
                                If m_DIAN1.Substring(Conta, 1) = "*" Or m_DIAN2.Substring(Conta, 1) = "*" Or m_DIAN3.Substring(Conta, 1) = "*" Then
                                    DiasN3 = DiasN3 & "*"
                                Else
                                    DiasN3 = DiasN3 & " "
                                End If

                            Next
                            Usuarios.m_DIAS = DiasN3
                        End If

                        ' GetUserGroupsDbMinetra set GROUP_NAME on the row to the first group's
                        ' name.
                        Usuarios.m_GroupCode = Row("GROUP_NAME").ToString.Trim
                        Usuarios.m_PositionCode = Row("CVEPUESS").ToString.Trim
                        Usuarios.m_LUNES = IIf(Trim(Mid(Usuarios.m_DIAS, 1, 1)) = "", False, True)
                        Usuarios.m_MARTES = IIf(Trim(Mid(Usuarios.m_DIAS, 2, 1)) = "", False, True)
                        Usuarios.m_MIERCOLES = IIf(Trim(Mid(Usuarios.m_DIAS, 3, 1)) = "", False, True)
                        Usuarios.m_JUEVES = IIf(Trim(Mid(Usuarios.m_DIAS, 4, 1)) = "", False, True)
                        Usuarios.m_VIERNES = IIf(Trim(Mid(Usuarios.m_DIAS, 5, 1)) = "", False, True)
                        Usuarios.m_SABADO = IIf(Trim(Mid(Usuarios.m_DIAS, 6, 1)) = "", False, True)
                        Usuarios.m_DOMINGO = IIf(Trim(Mid(Usuarios.m_DIAS, 7, 1)) = "", False, True)
                        Usuarios.m_UseEmail = IIf(Row("USAR_EMAIL").ToString.Trim.Length = 0, 0, Row("USAR_EMAIL").ToString.Trim)

                        Usuarios.GroupsIds.Clear()
                        ' One name and one id per relation; in DbMinetra the id is the group's
                        ' CVE_ENC, aliased as GROUP_ID.
                        For Each dr As DataRow In dtUserGroupsInfo.Rows
                            Usuarios.m_GroupsNames.Add(dr.Item("GROUP_NAME").ToString)
                            Usuarios.m_GroupsIds.Add(dr.Item("GROUP_ID"))
                        Next

                        Return Usuarios

                    Else
                        Return Nothing

                    End If

                End If
            End If


        Catch ex As Exception
            Throw New Exception(String.Format("GetUsuarioDbMinetra_: {0}", ex.Message))
        Finally
        End Try

        ' Reached when CONFIG is Nothing, the connection string is blank, or the query returns no
        ' table.
        Return Nothing
    End Function

    ''' <summary>
    ''' Instance method that maps a DbMinetra table whose rows are one user's group relations. User
    ''' fields and the schedule merge come from the first row, which must carry PUESTO, GROUP_ID,
    ''' GROUP_NAME and the suffix-2 and suffix-3 columns, and every row contributes its GROUP_ID. An
    ''' empty table gives Nothing; the table itself must not be Nothing.
    ''' </summary>
    Public Function GetEntityObjectDbMinetra(ByVal dt As DataTable) As CLS_USUARIO

        Dim Usuarios = New CLS_USUARIO
        Dim Row As DataRow

        If dt.Rows.Count > 0 Then
            Row = dt.Rows(0)

            Dim TodosLosDiasLaborables As Boolean = True

            Dim LunesInicialN1 As Integer = 1
            Dim LunesInicialN2 As Integer = 1
            Dim LunesInicialN3 As Integer = 1

            Dim LunesFinalN1 As Integer = 31
            Dim LunesFinalN2 As Integer = 31
            Dim LunesFinalN3 As Integer = 31

            Dim HoraInicialN1 As Date = Now
            Dim HoraInicialN2 As Date = Now
            Dim HoraInicialN3 As Date = Now

            Dim HoraFinalN1 As Date = Now
            Dim HoraFinalN2 As Date = Now
            Dim HoraFinalN3 As Date = Now

            Usuarios.m_ID = CInt(Row.Item("CVE_ENC"))
            Usuarios.m_INICIALES = CStr(Row.Item("INICPW"))
            Usuarios.m_NOMBRE = CStr(Row.Item("NOMBREPW"))
            Usuarios.m_LOGIN = CStr(Row.Item("LOGIN"))
            Usuarios.m_PASS = Decodifica_(CStr(Row.Item("PASET")))
            Usuarios.m_EMAIL = Row.Item("EMAIL").ToString.Trim

            Usuarios.m_CODIGO = CStr(IIf(IsDBNull(Row.Item("CODIGO")), "", Row.Item("CODIGO")))
            Usuarios.m_PUESTO = CInt(Row.Item("PUESTO"))

            Usuarios.m_NIVEL = CInt(Row.Item("NIVEL"))
            Usuarios.m_TELEFONO = If(IsDBNull(Row.Item("TELEFONO")), "", Row.Item("TELEFONO"))
            Usuarios.IsSuperUser = CBool(Row.Item("IS_SUPER_USER"))
            If TodosLosDiasLaborables = True Then
                ' NIVEL2 and NIVEL3 are read outside any Try here, so the table must have both
                ' columns, whereas the other suffixed columns may be missing.
                If Row("NIVEL") = 1 Or Row("NIVEL2") = 1 Or Row("NIVEL3") = 1 Then
                    Usuarios.m_NIVEL = 1
                Else
                    Usuarios.m_NIVEL = 99
                End If
            End If

            Usuarios.m_DIAINI = CInt(Row("DIAINI"))
            If TodosLosDiasLaborables = True Then
                Try
                    LunesInicialN1 = CInt(Row("DIAINI"))
                Catch ex As Exception

                End Try
                Try
                    LunesInicialN2 = CInt(Row("DIAINI2"))
                Catch ex As Exception

                End Try
                Try
                    LunesInicialN3 = CInt(Row("DIAINI3"))
                Catch ex As Exception

                End Try
                If LunesInicialN1 < LunesInicialN2 Then
                    If LunesInicialN1 < LunesInicialN3 Then
                        Usuarios.m_DIAINI = LunesInicialN1
                    Else
                        Usuarios.m_DIAINI = LunesInicialN3
                    End If
                Else
                    If LunesInicialN2 < LunesInicialN3 Then
                        Usuarios.m_DIAINI = LunesInicialN2
                    Else
                        Usuarios.m_DIAINI = LunesInicialN3
                    End If
                End If
            End If


            Usuarios.m_DIAFIN = CInt(Row("DIAFIN"))
            If TodosLosDiasLaborables = True Then
                Try
                    LunesFinalN1 = CInt(Row("DIAFIN"))
                Catch ex As Exception

                End Try
                Try
                    LunesFinalN2 = CInt(Row("DIAFIN2"))
                Catch ex As Exception

                End Try
                Try
                    LunesFinalN3 = CInt(Row("DIAFIN3"))
                Catch ex As Exception

                End Try
                If LunesFinalN1 > LunesFinalN2 Then
                    If LunesFinalN1 > LunesFinalN3 Then
                        Usuarios.m_DIAFIN = LunesFinalN1
                    Else
                        Usuarios.m_DIAFIN = LunesFinalN3
                    End If
                Else
                    If LunesFinalN2 > LunesFinalN3 Then
                        Usuarios.m_DIAFIN = LunesFinalN2
                    Else
                        Usuarios.m_DIAFIN = LunesFinalN3
                    End If
                End If
            End If


            Usuarios.m_HORAINI = Row("HORAINI")
            If TodosLosDiasLaborables = True Then

                Try
                    HoraInicialN1 = CDate(Row("HORAINI"))
                Catch ex As Exception

                End Try
                Try
                    HoraInicialN2 = CDate(Row("HORAINI2"))
                Catch ex As Exception

                End Try
                Try
                    HoraInicialN3 = CDate(Row("HORAINI3"))
                Catch ex As Exception

                End Try
                If HoraInicialN1 < HoraInicialN2 Then
                    If HoraInicialN1 < HoraInicialN3 Then
                        Usuarios.m_HORAINI = HoraInicialN1
                    Else
                        Usuarios.m_HORAINI = HoraInicialN3
                    End If
                Else
                    If HoraInicialN2 < HoraInicialN3 Then
                        Usuarios.m_HORAINI = HoraInicialN2
                    Else
                        Usuarios.m_HORAINI = HoraInicialN3
                    End If
                End If

            End If

            Usuarios.m_HORAFIN = Row("HORAFIN")
            If TodosLosDiasLaborables = True Then
                Try
                    HoraFinalN1 = CDate(Row("HORAFIN"))
                Catch ex As Exception

                End Try
                Try
                    HoraFinalN2 = CDate(Row("HORAFIN2"))
                Catch ex As Exception

                End Try
                Try
                    HoraFinalN3 = CDate(Row("HORAFIN3"))
                Catch ex As Exception

                End Try
                If HoraFinalN1 > HoraFinalN2 Then
                    If HoraFinalN1 > HoraFinalN3 Then
                        Usuarios.m_HORAFIN = HoraFinalN1
                    Else
                        Usuarios.m_HORAFIN = HoraFinalN3
                    End If
                Else
                    If HoraFinalN2 > HoraFinalN3 Then
                        Usuarios.m_HORAFIN = HoraFinalN2
                    Else
                        Usuarios.m_HORAFIN = HoraFinalN3
                    End If
                End If

            End If

            Usuarios.m_DIAS = Row("DIAS")
            If TodosLosDiasLaborables = True Then
                Dim DiasN3 As String = ""
                Dim Conta As Integer
                Dim m_DIAN1 = "*******"
                Dim m_DIAN2 = "*******"
                Dim m_DIAN3 = "*******"
                Try
                    m_DIAN1 = Row("DIAS").ToString
                    If m_DIAN1.Length < 7 Then
                        m_DIAN1 = m_DIAN1.PadRight(7)
                    End If
                Catch ex As Exception

                End Try
                Try
                    m_DIAN2 = Row("DIAS2").ToString
                    If m_DIAN2.Length < 7 Then
                        m_DIAN2 = m_DIAN2.PadRight(7)
                    End If
                Catch ex As Exception

                End Try
                Try
                    m_DIAN3 = Row("DIAS3").ToString
                    If m_DIAN3.Length < 7 Then
                        m_DIAN3 = m_DIAN3.PadRight(7)
                    End If
                Catch ex As Exception

                End Try


                For Conta = 0 To 6 Step 1
                    If m_DIAN1.Substring(Conta, 1) = "*" Or m_DIAN2.Substring(Conta, 1) = "*" Or m_DIAN3.Substring(Conta, 1) = "*" Then
                        DiasN3 = DiasN3 & "*"
                    Else
                        DiasN3 = DiasN3 & " "
                    End If

                Next
                Usuarios.m_DIAS = DiasN3
            End If

            ' A DBNull GROUP_ID falls back to group 1. IIf evaluates both branches, which is
            ' harmless for these values.
            Usuarios.m_GroupId = IIf(IsDBNull(Row.Item("GROUP_ID")), 1, Row.Item("GROUP_ID"))
            Usuarios.m_GroupCode = Row("GROUP_NAME").ToString.Trim
            Usuarios.m_PositionCode = Row("CVEPUESS").ToString.Trim
            Usuarios.m_LUNES = IIf(Trim(Mid(Usuarios.m_DIAS, 1, 1)) = "", False, True)
            Usuarios.m_MARTES = IIf(Trim(Mid(Usuarios.m_DIAS, 2, 1)) = "", False, True)
            Usuarios.m_MIERCOLES = IIf(Trim(Mid(Usuarios.m_DIAS, 3, 1)) = "", False, True)
            Usuarios.m_JUEVES = IIf(Trim(Mid(Usuarios.m_DIAS, 4, 1)) = "", False, True)
            Usuarios.m_VIERNES = IIf(Trim(Mid(Usuarios.m_DIAS, 5, 1)) = "", False, True)
            Usuarios.m_SABADO = IIf(Trim(Mid(Usuarios.m_DIAS, 6, 1)) = "", False, True)
            Usuarios.m_DOMINGO = IIf(Trim(Mid(Usuarios.m_DIAS, 7, 1)) = "", False, True)
            Usuarios.m_UseEmail = IIf(Row("USAR_EMAIL").ToString.Trim.Length = 0, 0, Row("USAR_EMAIL").ToString.Trim)

            Usuarios.GroupsIds.Clear()
            ' Each row adds its GROUP_ID in table order. Unlike the group loop in
            ' GetUsuarioDbMinetra_, no names are collected.
            For Each dr As DataRow In dt.Rows
                Usuarios.m_GroupsIds.Add(dr.Item("GROUP_ID"))
            Next

            Return Usuarios

        Else
            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Maps a single DbMinetra row carrying GROUP_ID, GROUP_NAME and the suffix-2 and suffix-3
    ''' schedule columns. It applies the same merges as the other readers but builds no group list.
    ''' NIVEL2 and NIVEL3 must exist because they are read outside a Try, and with no Try of its
    ''' own, errors propagate unwrapped.
    ''' </summary>
    Private Shared Function GetEntityDbMinetra(ByVal row As DataRow) As CLS_USUARIO

        Dim Usuarios = New CLS_USUARIO

        Dim TodosLosDiasLaborables As Boolean = True
        Dim LunesInicialN1 As Integer = 1
        Dim LunesInicialN2 As Integer = 1
        Dim LunesInicialN3 As Integer = 1

        Dim LunesFinalN1 As Integer = 31
        Dim LunesFinalN2 As Integer = 31
        Dim LunesFinalN3 As Integer = 31

        Dim HoraInicialN1 As Date = Now
        Dim HoraInicialN2 As Date = Now
        Dim HoraInicialN3 As Date = Now

        Dim HoraFinalN1 As Date = Now
        Dim HoraFinalN2 As Date = Now
        Dim HoraFinalN3 As Date = Now

        Dim m_DIAN1 As String = "*******"
        Dim m_DIAN2 As String = "*******"
        Dim m_DIAN3 As String = "*******"

        Usuarios.m_ID = CInt(row.Item("CVE_ENC"))
        Usuarios.m_INICIALES = CStr(row.Item("INICPW"))
        Usuarios.m_NOMBRE = CStr(row.Item("NOMBREPW"))
        Usuarios.m_LOGIN = CStr(row.Item("LOGIN"))
        Usuarios.m_PASS = Decodifica_(CStr(row.Item("PASET")))
        Usuarios.m_EMAIL = row.Item("EMAIL").ToString.Trim

        Usuarios.m_CODIGO = CStr(IIf(IsDBNull(row.Item("CODIGO")), "", row.Item("CODIGO")))
        Usuarios.m_PUESTO = CInt(row.Item("PUESTO"))

        Usuarios.m_NIVEL = CInt(row.Item("NIVEL"))
        Usuarios.m_TELEFONO = If(IsDBNull(row.Item("TELEFONO")), "", row.Item("TELEFONO"))
        Usuarios.IsSuperUser = CBool(row.Item("IS_SUPER_USER"))
        If TodosLosDiasLaborables = True Then
            If row("NIVEL") = 1 Or row("NIVEL2") = 1 Or row("NIVEL3") = 1 Then
                Usuarios.m_NIVEL = 1
            Else
                Usuarios.m_NIVEL = 99
            End If
        End If

        Usuarios.m_DIAINI = CInt(row("DIAINI"))
        If TodosLosDiasLaborables = True Then
            Try
                LunesInicialN1 = CInt(row("DIAINI"))
            Catch ex As Exception

            End Try
            Try
                LunesInicialN2 = CInt(row("DIAINI2"))
            Catch ex As Exception

            End Try
            Try
                LunesInicialN3 = CInt(row("DIAINI3"))
            Catch ex As Exception

            End Try
            If LunesInicialN1 < LunesInicialN2 Then
                If LunesInicialN1 < LunesInicialN3 Then
                    Usuarios.m_DIAINI = LunesInicialN1
                Else
                    Usuarios.m_DIAINI = LunesInicialN3
                End If
            Else
                If LunesInicialN2 < LunesInicialN3 Then
                    Usuarios.m_DIAINI = LunesInicialN2
                Else
                    Usuarios.m_DIAINI = LunesInicialN3
                End If
            End If
        End If


        Usuarios.m_DIAFIN = CInt(row("DIAFIN"))
        If TodosLosDiasLaborables = True Then
            Try
                LunesFinalN1 = CInt(row("DIAFIN"))
            Catch ex As Exception

            End Try
            Try
                LunesFinalN2 = CInt(row("DIAFIN2"))
            Catch ex As Exception

            End Try
            Try
                LunesFinalN3 = CInt(row("DIAFIN3"))
            Catch ex As Exception

            End Try
            If LunesFinalN1 > LunesFinalN2 Then
                If LunesFinalN1 > LunesFinalN3 Then
                    Usuarios.m_DIAFIN = LunesFinalN1
                Else
                    Usuarios.m_DIAFIN = LunesFinalN3
                End If
            Else
                If LunesFinalN2 > LunesFinalN3 Then
                    Usuarios.m_DIAFIN = LunesFinalN2
                Else
                    Usuarios.m_DIAFIN = LunesFinalN3
                End If
            End If
        End If

        Usuarios.m_HORAINI = row("HORAINI")
        If TodosLosDiasLaborables = True Then

            Try
                HoraInicialN1 = CDate(row("HORAINI"))
            Catch ex As Exception

            End Try
            Try
                HoraInicialN2 = CDate(row("HORAINI2"))
            Catch ex As Exception

            End Try
            Try
                HoraInicialN3 = CDate(row("HORAINI3"))
            Catch ex As Exception

            End Try
            If HoraInicialN1 < HoraInicialN2 Then
                If HoraInicialN1 < HoraInicialN3 Then
                    Usuarios.m_HORAINI = HoraInicialN1
                Else
                    Usuarios.m_HORAINI = HoraInicialN3
                End If
            Else
                If HoraInicialN2 < HoraInicialN3 Then
                    Usuarios.m_HORAINI = HoraInicialN2
                Else
                    Usuarios.m_HORAINI = HoraInicialN3
                End If
            End If

        End If

        Usuarios.m_HORAFIN = row("HORAFIN")
        If TodosLosDiasLaborables = True Then
            Try
                HoraFinalN1 = CDate(row("HORAFIN"))
            Catch ex As Exception

            End Try
            Try
                HoraFinalN2 = CDate(row("HORAFIN2"))
            Catch ex As Exception

            End Try
            Try
                HoraFinalN3 = CDate(row("HORAFIN3"))
            Catch ex As Exception

            End Try
            If HoraFinalN1 > HoraFinalN2 Then
                If HoraFinalN1 > HoraFinalN3 Then
                    Usuarios.m_HORAFIN = HoraFinalN1
                Else
                    Usuarios.m_HORAFIN = HoraFinalN3
                End If
            Else
                If HoraFinalN2 > HoraFinalN3 Then
                    Usuarios.m_HORAFIN = HoraFinalN2
                Else
                    Usuarios.m_HORAFIN = HoraFinalN3
                End If
            End If

        End If

        Usuarios.m_DIAS = row("DIAS")
        If TodosLosDiasLaborables = True Then
            Dim DiasN3 As String = ""
            Dim Conta As Integer


            Try
                m_DIAN1 = row("DIAS").ToString
                If m_DIAN1.Length < 7 Then
                    m_DIAN1 = m_DIAN1.PadRight(7)
                End If
            Catch ex As Exception

            End Try
            Try
                m_DIAN2 = row("DIAS2").ToString
                If m_DIAN2.Length < 7 Then
                    m_DIAN2 = m_DIAN2.PadRight(7)
                End If
            Catch ex As Exception

            End Try
            Try
                m_DIAN3 = row("DIAS3").ToString
                If m_DIAN3.Length < 7 Then
                    m_DIAN3 = m_DIAN3.PadRight(7)
                End If
            Catch ex As Exception

            End Try

            For Conta = 0 To 6 Step 1
                If m_DIAN1.Substring(Conta, 1) = "*" Or m_DIAN2.Substring(Conta, 1) = "*" Or m_DIAN3.Substring(Conta, 1) = "*" Then
                    DiasN3 = DiasN3 & "*"
                Else
                    DiasN3 = DiasN3 & " "
                End If

            Next
            Usuarios.m_DIAS = DiasN3
        End If

        Usuarios.m_GroupId = IIf(IsDBNull(row.Item("GROUP_ID")), 1, row.Item("GROUP_ID"))
        Usuarios.m_GroupCode = row("GROUP_NAME").ToString.Trim
        Usuarios.m_PositionCode = row("CVEPUESS").ToString.Trim
        Usuarios.m_LUNES = IIf(Trim(Mid(Usuarios.m_DIAS, 1, 1)) = "", False, True)
        Usuarios.m_MARTES = IIf(Trim(Mid(Usuarios.m_DIAS, 2, 1)) = "", False, True)
        Usuarios.m_MIERCOLES = IIf(Trim(Mid(Usuarios.m_DIAS, 3, 1)) = "", False, True)
        Usuarios.m_JUEVES = IIf(Trim(Mid(Usuarios.m_DIAS, 4, 1)) = "", False, True)
        Usuarios.m_VIERNES = IIf(Trim(Mid(Usuarios.m_DIAS, 5, 1)) = "", False, True)
        Usuarios.m_SABADO = IIf(Trim(Mid(Usuarios.m_DIAS, 6, 1)) = "", False, True)
        Usuarios.m_DOMINGO = IIf(Trim(Mid(Usuarios.m_DIAS, 7, 1)) = "", False, True)
        Usuarios.m_UseEmail = IIf(row("USAR_EMAIL").ToString.Trim.Length = 0, 0, row("USAR_EMAIL").ToString.Trim)

        Return Usuarios

    End Function

    ''' <summary>
    ''' Maps one pass-database row of the shape GetAllUsuario_(ConnectionString) selects: user
    ''' columns plus GROUP_ID, GROUP_NAME, CVEPUESS and the suffix-2 and suffix-3 schedule columns.
    ''' It applies the same merges as GetUsuario_ but loads no groups, GUID or permissions. A
    ''' Nothing row gives Nothing; errors are rethrown prefixed "InsertLocal:".
    ''' </summary>
    Public Shared Function GetEntityObject(ByVal row As DataRow) As CLS_USUARIO

        Dim Usuarios = New CLS_USUARIO

        Try

            If Not row Is Nothing Then
                Dim TodosLosDiasLaborables As Boolean = True
                Dim LunesInicialN1 As Integer = 1
                Dim LunesInicialN2 As Integer = 1
                Dim LunesInicialN3 As Integer = 1

                Dim LunesFinalN1 As Integer = 31
                Dim LunesFinalN2 As Integer = 31
                Dim LunesFinalN3 As Integer = 31

                Dim HoraInicialN1 As Date = Now
                Dim HoraInicialN2 As Date = Now
                Dim HoraInicialN3 As Date = Now

                Dim HoraFinalN1 As Date = Now
                Dim HoraFinalN2 As Date = Now
                Dim HoraFinalN3 As Date = Now

                Dim m_DIAN1 As String = "*******"
                Dim m_DIAN2 As String = "*******"
                Dim m_DIAN3 As String = "*******"

                Usuarios.m_ID = CInt(row.Item("ID"))
                Usuarios.m_INICIALES = CStr(row.Item("INICPW"))
                Usuarios.m_NOMBRE = CStr(row.Item("NOMBREPW"))
                Usuarios.m_LOGIN = CStr(row.Item("LOGIN"))
                Usuarios.m_PASS = Decodifica_(CStr(row.Item("PASET")))
                Usuarios.m_EMAIL = row.Item("EMAIL").ToString.Trim

                Usuarios.m_CODIGO = CStr(IIf(IsDBNull(row.Item("CODIGO")), "", row.Item("CODIGO")))
                Usuarios.m_PUESTO = CInt(row.Item("PUESTO"))

                Usuarios.m_NIVEL = CInt(row.Item("NIVEL"))
                If TodosLosDiasLaborables = True Then
                    If row("NIVEL") = 1 Or row("NIVEL2") = 1 Or row("NIVEL3") = 1 Then
                        Usuarios.m_NIVEL = 1
                    Else
                        Usuarios.m_NIVEL = 99
                    End If
                End If

                Usuarios.m_DIAINI = CInt(row("DIAINI"))
                If TodosLosDiasLaborables = True Then
                    Try
                        LunesInicialN1 = CInt(row("DIAINI"))
                    Catch ex As Exception

                    End Try
                    Try
                        LunesInicialN2 = CInt(row("DIAINI2"))
                    Catch ex As Exception

                    End Try
                    Try
                        LunesInicialN3 = CInt(row("DIAINI3"))
                    Catch ex As Exception

                    End Try
                    If LunesInicialN1 < LunesInicialN2 Then
                        If LunesInicialN1 < LunesInicialN3 Then
                            Usuarios.m_DIAINI = LunesInicialN1
                        Else
                            Usuarios.m_DIAINI = LunesInicialN3
                        End If
                    Else
                        If LunesInicialN2 < LunesInicialN3 Then
                            Usuarios.m_DIAINI = LunesInicialN2
                        Else
                            Usuarios.m_DIAINI = LunesInicialN3
                        End If
                    End If
                End If


                Usuarios.m_DIAFIN = CInt(row("DIAFIN"))
                If TodosLosDiasLaborables = True Then
                    Try
                        LunesFinalN1 = CInt(row("DIAFIN"))
                    Catch ex As Exception

                    End Try
                    Try
                        LunesFinalN2 = CInt(row("DIAFIN2"))
                    Catch ex As Exception

                    End Try
                    Try
                        LunesFinalN3 = CInt(row("DIAFIN3"))
                    Catch ex As Exception

                    End Try
                    If LunesFinalN1 > LunesFinalN2 Then
                        If LunesFinalN1 > LunesFinalN3 Then
                            Usuarios.m_DIAFIN = LunesFinalN1
                        Else
                            Usuarios.m_DIAFIN = LunesFinalN3
                        End If
                    Else
                        If LunesFinalN2 > LunesFinalN3 Then
                            Usuarios.m_DIAFIN = LunesFinalN2
                        Else
                            Usuarios.m_DIAFIN = LunesFinalN3
                        End If
                    End If
                End If

                Usuarios.m_HORAINI = row("HORAINI")
                If TodosLosDiasLaborables = True Then

                    Try
                        HoraInicialN1 = CDate(row("HORAINI"))
                    Catch ex As Exception

                    End Try
                    Try
                        HoraInicialN2 = CDate(row("HORAINI2"))
                    Catch ex As Exception

                    End Try
                    Try
                        HoraInicialN3 = CDate(row("HORAINI3"))
                    Catch ex As Exception

                    End Try
                    If HoraInicialN1 < HoraInicialN2 Then
                        If HoraInicialN1 < HoraInicialN3 Then
                            Usuarios.m_HORAINI = HoraInicialN1
                        Else
                            Usuarios.m_HORAINI = HoraInicialN3
                        End If
                    Else
                        If HoraInicialN2 < HoraInicialN3 Then
                            Usuarios.m_HORAINI = HoraInicialN2
                        Else
                            Usuarios.m_HORAINI = HoraInicialN3
                        End If
                    End If

                End If

                Usuarios.m_HORAFIN = row("HORAFIN")
                If TodosLosDiasLaborables = True Then
                    Try
                        HoraFinalN1 = CDate(row("HORAFIN"))
                    Catch ex As Exception

                    End Try
                    Try
                        HoraFinalN2 = CDate(row("HORAFIN2"))
                    Catch ex As Exception

                    End Try
                    Try
                        HoraFinalN3 = CDate(row("HORAFIN3"))
                    Catch ex As Exception

                    End Try
                    If HoraFinalN1 > HoraFinalN2 Then
                        If HoraFinalN1 > HoraFinalN3 Then
                            Usuarios.m_HORAFIN = HoraFinalN1
                        Else
                            Usuarios.m_HORAFIN = HoraFinalN3
                        End If
                    Else
                        If HoraFinalN2 > HoraFinalN3 Then
                            Usuarios.m_HORAFIN = HoraFinalN2
                        Else
                            Usuarios.m_HORAFIN = HoraFinalN3
                        End If
                    End If

                End If

                Usuarios.m_DIAS = row("DIAS")
                If TodosLosDiasLaborables = True Then
                    Dim DiasN3 As String = ""
                    Dim Conta As Integer
                    Try
                        m_DIAN1 = row("DIAS").ToString
                        If m_DIAN1.Length < 7 Then
                            m_DIAN1 = m_DIAN1.PadRight(7)
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        m_DIAN2 = row("DIAS2").ToString
                        If m_DIAN2.Length < 7 Then
                            m_DIAN2 = m_DIAN2.PadRight(7)
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        m_DIAN3 = row("DIAS3").ToString
                        If m_DIAN3.Length < 7 Then
                            m_DIAN3 = m_DIAN3.PadRight(7)
                        End If
                    Catch ex As Exception

                    End Try

                    For Conta = 0 To 6 Step 1
                        If m_DIAN1.Substring(Conta, 1) = "*" Or m_DIAN2.Substring(Conta, 1) = "*" Or m_DIAN3.Substring(Conta, 1) = "*" Then
                            DiasN3 = DiasN3 & "*"
                        Else
                            DiasN3 = DiasN3 & " "
                        End If

                    Next
                    Usuarios.m_DIAS = DiasN3
                End If

                ' A user without relations comes from that query with a DBNull GROUP_ID and is
                ' given group 1.
                Usuarios.m_GroupId = IIf(IsDBNull(row.Item("GROUP_ID")), 1, row.Item("GROUP_ID"))
                Usuarios.m_GroupCode = row("GROUP_NAME").ToString.Trim
                Usuarios.m_PositionCode = row("CVEPUESS").ToString.Trim
                Usuarios.m_LUNES = IIf(Trim(Mid(Usuarios.m_DIAS, 1, 1)) = "", False, True)
                Usuarios.m_MARTES = IIf(Trim(Mid(Usuarios.m_DIAS, 2, 1)) = "", False, True)
                Usuarios.m_MIERCOLES = IIf(Trim(Mid(Usuarios.m_DIAS, 3, 1)) = "", False, True)
                Usuarios.m_JUEVES = IIf(Trim(Mid(Usuarios.m_DIAS, 4, 1)) = "", False, True)
                Usuarios.m_VIERNES = IIf(Trim(Mid(Usuarios.m_DIAS, 5, 1)) = "", False, True)
                Usuarios.m_SABADO = IIf(Trim(Mid(Usuarios.m_DIAS, 6, 1)) = "", False, True)
                Usuarios.m_DOMINGO = IIf(Trim(Mid(Usuarios.m_DIAS, 7, 1)) = "", False, True)
                Usuarios.m_UseEmail = IIf(row("USAR_EMAIL").ToString.Trim.Length = 0, 0, row("USAR_EMAIL").ToString.Trim)

                Return Usuarios
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("InsertLocal: {0}", ex.Message))
        Finally

        End Try


    End Function


    ''' <summary>
    ''' Always reads the pass database, regardless of LoadFromDbMinetra. The subordinate walks rely
    ''' on the ID, IdJefe, InicPW and Login columns it returns.
    ''' </summary>
    Public Shared Function GetAllUsuario_() As DataTable

        Try

            Return GetAllUsuarioDbPass()


        Catch ex As Exception
            MessageBox.Show("GetAllUsuario_: " & ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Returns every dbTABPASS row from CONFIG.CONN_STRING_PASS, or Nothing after showing the
    ''' error.
    ''' </summary>
    Public Shared Function GetAllUsuarioDbPass() As DataTable

        Dim DT As DataTable = Nothing
        Try

            Dim GUSUARIOIDS_Q As String = "SELECT * FROM dbTABPASS"

            Dim DT_RESULT As DataTable = SqlHelper.ExecuteDatatable(GUSUARIOIDS_Q, CONFIG.CONN_STRING_PASS)

            DT = DT_RESULT

        Catch ex As Exception
            MessageBox.Show("GetAllUsuarioDbPass: " & ex.Message)
        End Try

        Return DT

    End Function

    ''' <summary>
    ''' Selects CVE_ENC again under the alias id, so the rows expose an id column as the pass table
    ''' does. Errors are shown and Nothing is returned.
    ''' </summary>
    Public Shared Function GetAllUsuarioDbMinetra() As DataTable

        Dim DT As DataTable = Nothing
        Try

            Dim GUSUARIOIDS_Q As String = "SELECT CVE_ENC AS id,* FROM dbTABPASS"

            Dim DT_RESULT As DataTable = SqlHelper.ExecuteDatatable(GUSUARIOIDS_Q, CONFIG_CORP.DbMinetraConnectionString)

            DT = DT_RESULT

        Catch ex As Exception
            MessageBox.Show("GetAllUsuarioDbMinetra: " & ex.Message)

        End Try

        Return DT

    End Function

    ''' <summary>
    ''' Returns one row per user and group. The FULL OUTER JOIN keeps users without relations (with
    ''' DBNull group columns), while the INNER JOIN on dbTABPUESS drops relation rows without a user
    ''' and users whose position has no row. Positions are aliased with suffix 2 and groups with
    ''' suffix 3, the names GetEntityObject reads. Errors are rethrown prefixed "GetAllUsuarios:".
    ''' </summary>
    Public Shared Function GetAllUsuario_(ByVal ConnectionString As String) As DataTable

        Dim DT As DataTable = Nothing

        Try
            Dim GUSUARIOS_Q As String = "SELECT a.*,b.GROUP_ID,c.CVEPUESS,d.GROUP_NAME, c.NIVEL as NIVEL2, c.DIAINI as DIAINI2, c.DIAFIN as DIAFIN2, c.HORAINI as HORAINI2, c.HORAFIN as HORAFIN2, c.DIAS as DIAS2, d.NIVEL as NIVEL3, d.DIAINI as DIAINI3, d.DIAFIN as DIAFIN3, d.HORAINI as HORAINI3, d.HORAFIN as HORAFIN3, d.DIAS as DIAS3 " & _
             "FROM dbTABPASS a FULL OUTER JOIN dbREL_GROUP_USER b ON a.id=b.user_id INNER JOIN dbTABPUESS c ON a.puesto=c.id LEFT OUTER JOIN dbGROUPS d ON b.GROUP_ID=d.id ;"

            Dim DT_RESULT As DataTable = SqlHelper.ExecuteDatatable(GUSUARIOS_Q, ConnectionString)

            DT = DT_RESULT

        Catch ex As Exception
            Throw New Exception(String.Format("GetAllUsuarios: ({0})", ex.Message))

        Finally
        End Try
        Return DT

    End Function

    ''' <summary>
    ''' Returns every dbTABPASS row read through CONFIG_CORP.DbMinetraConnectionString, or Nothing
    ''' after showing the error.
    ''' </summary>
    Public Shared Function GetAllUsuarioDbMinetra(ByVal ConnectionString As String) As DataTable

        Dim DT As DataTable = Nothing
        Try

            Dim GUSUARIOS_Q As String = "SELECT * " & _
             "FROM dbTABPASS"

            DT = SqlHelper.ExecuteDatatable(GUSUARIOS_Q, CONFIG_CORP.DbMinetraConnectionString)


        Catch ex As Exception
            MessageBox.Show("GetAllUsuarioDbMinetra: " & ex.Message)

        End Try

        Return DT

    End Function

    ''' <summary>
    ''' Looks for a configuration file belonging to this login. If it exists, it is read into a new
    ''' CLS_Config99, which becomes the global CONFIG only when its pass connection can be verified.
    ''' A missing file, or a verification that fails or throws, leaves CONFIG untouched; other
    ''' errors are written to the console and rethrown prefixed "xLogin.ChangeProjectByUser:".
    ''' </summary>
    Private Shared Sub ChangeProjectByUser(ByVal Login As String)
        Try
            Dim Temp As New CLS_Config99(Login)

            With Temp

                If File.Exists(Temp.ConfigFileName) Then

                    .Read()

                    ' The file's three connection strings are copied onto the CONN_STRING_*
                    ' properties the rest of the class reads. CLAVE_SISTEMA is carried over from
                    ' the current configuration, so GetUsuario_ keeps matching the same system's
                    ' permissions.
                    .CONN_STRING_SIST = .EstuderConnectionString
                    .CONN_STRING_PASS = .PassConnectionString
                    .CONN_STRING_BOOK = .SystemConnectionString
                    .CLAVE_SISTEMA = CONFIG.CLAVE_SISTEMA
                    Try
                        If SqlHelper.VerifyDatabaseConnection(.PassConnectionString) Then
                            CONFIG = Temp
                        End If
                    Catch
                    End Try

                End If
            End With
        Catch ex As Exception
            Dim Msg As String = String.Format("xLogin.ChangeProjectByUser: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Sub

    ''' <summary>
    ''' Lists users of the given groups whose PUESTO is 2, except the one with initials UsuarioAct;
    ''' a user in several of the groups appears once per group. IdGrup goes into the IN list as
    ''' written, so it must be a comma-separated list of ids: "3,7" gives IN (3,7). Since the WHERE
    ''' tests G.GROUP_ID, users without relations never qualify. Errors are shown and Nothing is
    ''' returned.
    ''' </summary>
    Public Shared Function GetAllUsuarioByIdGrupAndUser(ByVal IdGrup As String, ByVal UsuarioAct As String) As DataTable
        Dim Query As New StringBuilder
        Dim DT As DataTable = Nothing
        Try
            Query.AppendLine("SELECT U.ID,U.LOGIN,U.INICPW,U.NOMBREPW,CG.GROUP_NAME  FROM dbTABPASS U")
            Query.AppendLine("LEFT OUTER JOIN dbREL_GROUP_USER G ON G.USER_ID = U.ID ")
            Query.AppendLine("LEFT OUTER JOIN dbGROUPS CG on CG.ID =G.GROUP_ID ")
            Query.AppendFormat("WHERE G.GROUP_ID in ({0}) AND U.INICPW NOT IN ('{1}') and U.PUESTO in (2)", IdGrup, SqlText(UsuarioAct))

            Dim tDT As DataTable = SqlHelper.ExecuteDatatable(Query.ToString(), CONFIG.CONN_STRING_PASS)
            DT = tDT
        Catch ex As Exception
            MessageBox.Show("GetAllUsuarioByIdGrupAndUser: " & ex.Message)
        End Try
        Return DT
    End Function

    ''' <summary>
    ''' True when any dbTABPASS row on ConexionActiva has these initials. The join may repeat a user
    ''' once per group, which does not matter because only a count above zero is checked. Errors,
    ''' including a Nothing table, are shown and give False.
    ''' </summary>
    Public Shared Function GetUsuarioByInicialConexion(ByVal UsuarioAct As String, ByVal ConexionActiva As String) As Boolean
        Dim Query As New StringBuilder
        Dim Existe As Boolean = False

        Try
            Query.AppendLine("SELECT U.ID,U.LOGIN,U.INICPW,U.NOMBREPW  FROM dbTABPASS U")
            Query.AppendLine("LEFT OUTER JOIN dbREL_GROUP_USER G ON G.USER_ID = U.ID ")
            Query.AppendFormat("WHERE U.INICPW ='{0}'", SqlText(UsuarioAct))
            Dim tDT As DataTable = SqlHelper.ExecuteDatatable(Query.ToString(), ConexionActiva)
            If tDT.Rows.Count > 0 Then
                Existe = True
            Else
                Existe = False
            End If

        Catch ex As Exception
            MessageBox.Show("GetUsuarioByInicialConexion: " & ex.Message)
        End Try
        Return Existe
    End Function

    ''' <summary>
    ''' Prepares a value for a single-quoted SQL literal by doubling its quotes, so O'Hara becomes
    ''' O''Hara, and turns Nothing into an empty string. Numbers concatenated into the queries do
    ''' not pass through it.
    ''' </summary>
    Private Shared Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return String.Empty
        Return Value.Replace("'", "''")
    End Function

#End Region

#Region "UserGroups"

    ''' <summary>
    ''' Pass-database form: groups are found through USER_ID equal to the row's ID.
    ''' </summary>
    Private Shared Function GetUserGroupsDbPass(ByRef UserRow As DataRow) As DataTable
        Return GetUserGroups(UserRow, False)
    End Function

    ''' <summary>
    ''' DbMinetra form: groups are found through the row's INICPW and joined to dbGROUPS by
    ''' GROUP_NAME.
    ''' </summary>
    Private Shared Function GetUserGroupsDbMinetra(ByRef UserRow As DataRow) As DataTable
        Return GetUserGroups(UserRow, True)
    End Function

    ''' <summary>
    ''' Adds GROUP_NAME and six suffix-3 columns to the user row's table, fills them with aggregates
    ''' over the user's groups, and returns the group rows. The columns are added unconditionally,
    ''' so this can run only once per table; a second call on the same table throws for the
    ''' duplicate column names.
    ''' </summary>
    Private Shared Function GetUserGroups(ByRef UserRow As DataRow, IsDbMinetra As Boolean) As DataTable
        Dim UserTable = UserRow.Table

        UserTable.Columns.Add("GROUP_NAME", GetType(String))
        UserTable.Columns.Add("NIVEL3", GetType(Integer))
        UserTable.Columns.Add("DIAINI3", GetType(Integer))
        UserTable.Columns.Add("DIAFIN3", GetType(Integer))
        UserTable.Columns.Add("HORAINI3", GetType(String))
        UserTable.Columns.Add("HORAFIN3", GetType(String))
        UserTable.Columns.Add("DIAS3", GetType(String))

        Dim Sql As String = Nothing
        Dim dt As DataTable = Nothing
        If IsDbMinetra Then
            Sql = String.Format("select g.CVE_ENC AS GROUP_ID, g.GROUP_NAME, g.GROUP_DESCRIPTION, g.CREATE_DATE ,g.NIVEL as NIVEL3, g.DIAINI as DIAINI3, g.DIAFIN as DIAFIN3, g.HORAINI as HORAINI3, g.HORAFIN as HORAFIN3, g.DIAS as DIAS3 " _
                                            & "from dbGROUPS g INNER JOIN dbREL_GROUP_USER rg on g.GROUP_NAME = rg.GROUP_NAME where rg.INICPW = '{0}'", SqlText(UserRow("INICPW").ToString))
            dt = SqlHelper.ExecuteDatatable(Sql, CONFIG_CORP.DbMinetraConnectionString)
        Else
            ' The user id is written as a quoted literal in this query, for example '42'.
            Sql = String.Format("select g.ID AS GROUP_ID, g.GROUP_NAME,g.GROUP_DESCRIPTION, g.CREATE_DATE, g.NIVEL as NIVEL3, g.DIAINI as DIAINI3, g.DIAFIN as DIAFIN3, g.HORAINI as HORAINI3, g.HORAFIN as HORAFIN3, g.DIAS as DIAS3 " _
                                           & "from dbGROUPS g INNER JOIN dbREL_GROUP_USER rg on g.ID = rg.GROUP_ID where rg.USER_ID = '{0}'", UserRow("ID").ToString)
            dt = SqlHelper.ExecuteDatatable(Sql, CONFIG.CONN_STRING_PASS)
        End If

        ' A user without groups gets one synthetic row: id 1, "Grupo Default", level 99, days 1 to
        ' 31, hours 00:00:00 to 23:59:59 and seven blank days. In the merges this row never sets
        ' level 1 or adds a weekday, but it does widen the merged day range to 1 to 31.
        If dt Is Nothing OrElse Not dt.Rows.Count > 0 Then
            dt = New DataTable()
            dt.Columns.Add("GROUP_ID", GetType(Integer))
            dt.Columns.Add("GROUP_NAME", GetType(String))
            dt.Columns.Add("NIVEL3", GetType(Integer))
            dt.Columns.Add("DIAINI3", GetType(Integer))
            dt.Columns.Add("DIAFIN3", GetType(Integer))
            dt.Columns.Add("HORAINI3", GetType(String))
            dt.Columns.Add("HORAFIN3", GetType(String))
            dt.Columns.Add("DIAS3", GetType(String))

            dt.Rows.Add(New Object() {1, "Grupo Default", 99, 1, 31, "00:00:00", "23:59:59", "       "})
        End If
        ' GROUP_NAME takes the first group row's name, which the readers use as the user's group
        ' code.
        UserRow("GROUP_NAME") = dt.Rows(0)("GROUP_NAME")
        ' Aggregates over all group rows: lowest level, earliest start day, latest end day, and
        ' the MIN and MAX of the hour columns. Example: groups (NIVEL3 5, DIAINI3 3, DIAFIN3 20)
        ' and (1, 10, 28) give 1, 3 and 28. When the hours are HH:mm:ss strings, their text order
        ' equals time order.
        UserRow("NIVEL3") = dt.Compute("MIN(NIVEL3)", "")
        UserRow("DIAINI3") = dt.Compute("MIN(DIAINI3)", "")
        UserRow("DIAFIN3") = dt.Compute("MAX(DIAFIN3)", "")
        UserRow("HORAINI3") = dt.Compute("MIN(HORAINI3)", "")
        UserRow("HORAFIN3") = dt.Compute("MAX(HORAFIN3)", "")

        Dim dtUnionDias As New DataTable

        dtUnionDias.Columns.Add("Lunes", GetType(String))
        dtUnionDias.Columns.Add("Martes", GetType(String))
        dtUnionDias.Columns.Add("Miercoles", GetType(String))
        dtUnionDias.Columns.Add("Jueves", GetType(String))
        dtUnionDias.Columns.Add("Viernes", GetType(String))
        dtUnionDias.Columns.Add("Sabado", GetType(String))
        dtUnionDias.Columns.Add("Domingo", GetType(String))

        ' Each group's DIAS3 becomes seven cells: '*' for any non-blank character and ' ' for a
        ' blank. Characters past the seventh are ignored, and positions a shorter string does not
        ' reach stay DBNull.
        For Each dr As DataRow In dt.Rows
            Dim u As DataRow = dtUnionDias.NewRow()
            Dim it As Integer = 0
            For Each d As Char In dr("DIAS3").ToString
                If (it >= 7) Then
                    Exit For
                End If
                u(it) = If(String.IsNullOrWhiteSpace(d.ToString), " ", "*")
                it = it + 1
            Next

            dtUnionDias.Rows.Add(u)
        Next

        ' MAX over each weekday column yields '*' when any group marks that day, since '*' sorts
        ' above a blank. Example: "**     " and "    ** " give "**  ** ".
        Dim Lunes As String = dtUnionDias.Compute("MAX(Lunes)", "")
        Dim Martes As String = dtUnionDias.Compute("MAX(Martes)", "")
        Dim Miercoles As String = dtUnionDias.Compute("MAX(Miercoles)", "")
        Dim Jueves As String = dtUnionDias.Compute("MAX(Jueves)", "")
        Dim Viernes As String = dtUnionDias.Compute("MAX(Viernes)", "")
        Dim Sabado As String = dtUnionDias.Compute("MAX(Sabado)", "")
        Dim Domingo As String = dtUnionDias.Compute("MAX(Domingo)", "")

        ' DIAS3 is written last; at this point the row carries every suffix-3 value the merges
        ' read.
        UserRow("DIAS3") = String.Format("{0}{1}{2}{3}{4}{5}{6}", Lunes, Martes, Miercoles, Jueves, Viernes, Sabado, Domingo)

        Return dt
    End Function

#End Region

#Region "Active Directory User Login"

    ''' <summary>
    ''' Finds the first user whose stored ADUSERGUID equals the upper-cased Guid text passed through
    ''' Codifica_, the same transformation the write methods apply. It therefore matches stored
    ''' values only when they were saved from the same Guid text format. The row is mapped with
    ''' GetUsuario_; any error is swallowed, and an error or a missing user both give Nothing.
    ''' </summary>
    Public Shared Function GetUsuarioByActiveDirectoryGUID_(ByVal UserGUID As Guid) As CLS_USUARIO

        Dim rtnValue As CLS_USUARIO = Nothing
        Try
            Dim Q As String = "SELECT top 1 a.*,c.CVEPUESS, c.NIVEL as NIVEL2, c.DIAINI as DIAINI2, c.DIAFIN as DIAFIN2, c.HORAINI as HORAINI2, c.HORAFIN as HORAFIN2, c.DIAS as DIAS2 " _
                                & "FROM dbTABPASS a INNER JOIN dbTABPUESS c ON a.puesto=c.id WHERE a.ADUSERGUID='" & SqlText(Codifica_(UserGUID.ToString.ToUpper)) & "';"

            rtnValue = GetUsuario_(Q)

            Return rtnValue

        Catch

        Finally

        End Try

    End Function


#End Region


End Class
End Namespace
