' Holds one set of numbered permission flags for a single system and moves it between memory and
' three tables, keyed by user, by position or by group. The indexer reads and writes the flags.
' Each save method first deletes the stored rows for its key and system, then inserts one row per
' flag that is on. The shared loaders run a query and set a flag for each PERMISO value returned.
' GetAllPerms_ merges the user, position and group sources into one object, so a flag set by any
' of them stays set.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Classes

Namespace Classes
<Serializable()>
Public Class CLS_PERMISOS
    ''' <summary>
    ''' The array has 101 slots (0 to 100). The save methods write all 101, and Copy carries all 101.
    ''' </summary>
    Private _PERMIT(100) As Boolean
    ''' <summary>
    ''' System key written to CVESIST on every save; the loaders fill it with the numeric system id
    ''' as text.
    ''' </summary>
    Private _SISTEMA As String
    Private _IDSIST As Integer

    ''' <summary>
    ''' An index outside 0 to 100 raises IndexOutOfRangeException, so a stored PERMISO above 100
    ''' makes a load fail instead of being ignored.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As Boolean
        Get
            Return _PERMIT(Index)
        End Get
        Set(ByVal value As Boolean)
            _PERMIT(Index) = value
        End Set
    End Property

    Public Property Sistema() As String
        Get
            Return _SISTEMA
        End Get
        Set(ByVal value As String)
            _SISTEMA = value
        End Set
    End Property

    ''' <summary>
    ''' Assigns the system first, so the rows are replaced under cSistema rather than the Sistema
    ''' held before the call.
    ''' </summary>
    Public Function Save(ByVal UserID As Integer, ByVal cSistema As String) As Integer
        _SISTEMA = cSistema
        Return Save(UserID)
    End Function

    ''' <summary>
    ''' Replaces the user's stored flags for the current Sistema. The result is the row count of the
    ''' last command only: with flags 3 and 7 set it is the count from the insert for 7, and with no
    ''' flags set it is the number of rows deleted.
    ''' </summary>
    Public Function Save(ByVal UserID As Integer) As Integer
        Try
            Dim sql As String
            Dim CommandsEjecutados As Integer
            Dim I As Integer
            ' Doubling single quotes keeps a quote inside Sistema from ending the SQL string
            ' literal.
            sql = "DELETE FROM dbTABPERMIT WHERE CVESIST='" & Replace(Me.Sistema, "'", "''") & "' AND CVEUSER=" & UserID.ToString & ";"
            ' Deleting first makes flags switched off since the last save disappear; without it,
            ' old rows would stay next to the new ones.
            CommandsEjecutados = DataAccess.SqlHelper.ExecuteNonQuery(sql, [GLOBAL].CONFIG.CONN_STRING_PASS)
            ' Walks every slot, but only true flags produce a row, so a stored row means the
            ' permission is granted.
            For I = 0 To 100 Step 1
                If Me(I) Then
                    sql = "INSERT INTO dbTABPERMIT" _
                          & " (CVEUSER,CVESIST,PERMISO)" _
                          & " VALUES (" & UserID.ToString & ",'" _
                          & Replace(Me.Sistema, "'", "''") & "'," _
                          & I.ToString & ")"
                    CommandsEjecutados = DataAccess.SqlHelper.ExecuteNonQuery(sql, [GLOBAL].CONFIG.CONN_STRING_PASS)

                End If
            Next
            Return CommandsEjecutados
        Catch ex As Exception
            ' Any failure is shown in a message box and reported as 0, the same value a save with
            ' nothing deleted and nothing inserted returns.
            MessageBox.Show("Error 101:" & ex.Message)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Removes the user's flags for every system because the filter has no CVESIST. On error it
    ''' shows a message and returns the default 0.
    ''' </summary>
    Public Function DeleteByUser(ByVal UserId As Integer) As Integer
        Try
            Dim sql As String
            Dim CommandsEjecutados As Integer
            sql = "DELETE FROM dbTABPERMIT WHERE CVEUSER=" & UserId.ToString & ";"
            CommandsEjecutados = DataAccess.SqlHelper.ExecuteNonQuery(sql, [GLOBAL].CONFIG.CONN_STRING_PASS)
            Return CommandsEjecutados
        Catch ex As Exception
            MessageBox.Show("DeleteByUser: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same delete-then-insert pattern as Save, against dbROLPERMIT keyed by CVEPUES;
    ''' GetPermisosByPuestoAndSystem_ and GetAllPerms_ read these rows back.
    ''' </summary>
    Public Function SetPermisosPuesto_(ByVal PuestoID As Integer) As Integer
        Try
            Dim sql As String
            Dim CommandsEjecutados As Integer
            Dim I As Integer
            sql = "DELETE FROM dbROLPERMIT WHERE CVESIST='" & Replace(Me.Sistema, "'", "''") & "' AND CVEPUES=" & PuestoID.ToString & ";"
            CommandsEjecutados = DataAccess.SqlHelper.ExecuteNonQuery(sql, [GLOBAL].CONFIG.CONN_STRING_PASS)
            For I = 0 To 100 Step 1
                If Me(I) Then
                    sql = "INSERT INTO dbROLPERMIT" _
                          & " (CVEPUES,CVESIST,PERMISO)" _
                          & " VALUES (" & PuestoID.ToString & ",'" _
                          & Replace(Me.Sistema, "'", "''") & "'," _
                          & I.ToString & ")"
                    CommandsEjecutados = DataAccess.SqlHelper.ExecuteNonQuery(sql, [GLOBAL].CONFIG.CONN_STRING_PASS)

                End If
            Next
            Return CommandsEjecutados
        Catch ex As Exception
            MessageBox.Show("SetPermisosPuesto_: " & ex.Message)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Group counterpart writing dbGROUPPERMIT keyed by GROUP_ID, the table GetAllPerms_ reads for
    ''' each of a user's groups.
    ''' </summary>
    Public Function SetPermGroup_(ByVal GroupID As Integer) As Integer
        Try
            Dim sql As String
            Dim CommandsEjecutados As Integer
            Dim I As Integer
            sql = "DELETE FROM dbGROUPPERMIT WHERE CVESIST='" & Replace(Me.Sistema, "'", "''") & "' AND GROUP_ID=" & GroupID.ToString & ";"
            CommandsEjecutados = DataAccess.SqlHelper.ExecuteNonQuery(sql, [GLOBAL].CONFIG.CONN_STRING_PASS)
            For I = 0 To 100 Step 1
                If Me(I) Then
                    sql = "INSERT INTO dbGROUPPERMIT" _
                          & " (GROUP_ID,CVESIST,PERMISO)" _
                          & " VALUES (" & GroupID.ToString & ",'" _
                          & Replace(Me.Sistema, "'", "''") & "'," _
                          & I.ToString & ")"
                    CommandsEjecutados = DataAccess.SqlHelper.ExecuteNonQuery(sql, [GLOBAL].CONFIG.CONN_STRING_PASS)

                End If
            Next
            Return CommandsEjecutados
        Catch ex As Exception
            MessageBox.Show("SetPermGroup_: " & ex.Message)
            Return 0
        End Try

    End Function


    ''' <summary>
    ''' Returns a new object with its own flag array, so editing the copy leaves this instance
    ''' unchanged. On error it shows a message and returns Nothing.
    ''' </summary>
    Public Function Copy() As CLS_PERMISOS
        Try
            Dim PTMP As New CLS_PERMISOS
            PTMP.Sistema = Me.Sistema
            For I As Integer = 0 To 100
                PTMP.Item(I) = Me.Item(I)
            Next
            Return PTMP
        Catch ex As Exception
            MessageBox.Show("Error 107:" & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Same steps as Save(UserID), but every command runs against the connection string passed in
    ''' instead of the configured one.
    ''' </summary>
    Public Function SavePermisos(ByVal UserID As Integer, ByVal ConexionStringsP As String) As Integer
        Try
            Dim sql As String
            Dim CommandsEjecutados As Integer
            Dim I As Integer
            sql = "DELETE FROM dbTABPERMIT WHERE CVESIST='" & Replace(Me.Sistema, "'", "''") & "' AND CVEUSER=" & UserID.ToString & ";"
              CommandsEjecutados = DataAccess.SqlHelper.ExecuteNonQuery(sql , ConexionStringsP)
            For I = 0 To 100 Step 1
                If Me(I) Then
                    sql = "INSERT INTO dbTABPERMIT" _
                          & " (CVEUSER,CVESIST,PERMISO)" _
                          & " VALUES (" & UserID.ToString & ",'" _
                          & Replace(Me.Sistema, "'", "''") & "'," _
                          & I.ToString & ")"
                    CommandsEjecutados = DataAccess.SqlHelper.ExecuteNonQuery(sql , ConexionStringsP)

                End If
            Next
            Return CommandsEjecutados
        Catch ex As Exception
            MessageBox.Show("Error 101:" & ex.Message)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Reads the definition rows in dbPERMISOS for one permission number in one system. On error it
    ''' shows a message and returns Nothing.
    ''' </summary>
    Public Shared Function GetPermitById_(ByVal PermitId As Integer, ByVal nIDSIST As Integer) As DataTable
        Dim sql As String

        Try
            sql = "SELECT * FROM dbPERMISOS WHERE CVESIST=" & nIDSIST.ToString & " and permiso=" & PermitId & ";"

            Return DataAccess.SqlHelper.ExecuteDatatable(sql , [GLOBAL].CONFIG.CONN_STRING_PASS)
        Catch ex As Exception
            MessageBox.Show("Error en GetPermitById_:" & ex.Message)
        End Try
    End Function

    Public Shared Function GetAllPermisosBySystem_(ByVal nIDSIST As Integer) As DataTable
        Dim sql As String

        sql = "SELECT * FROM dbPERMISOS WHERE CVESIST=" & nIDSIST.ToString & ";"

        Return DataAccess.SqlHelper.ExecuteDatatable(sql , [GLOBAL].CONFIG.CONN_STRING_PASS)

    End Function

    ''' <summary>
    ''' Returns the user's flag rows for all systems, since no CVESIST filter is applied.
    ''' </summary>
    Public Shared Function GetAllPermisosByUser_(ByVal nIDUSER As Integer) As DataTable
        Dim sql As String

        sql = "SELECT * FROM dbTABPERMIT WHERE CVEUSER=" & nIDUSER.ToString & ";"

        Return DataAccess.SqlHelper.ExecuteDatatable(sql , [GLOBAL].CONFIG.CONN_STRING_PASS)

    End Function

    ''' <summary>
    ''' Unions three sources, and loading only ever sets flags to True. Example: the user row grants
    ''' 2, the position grants 5 and one group grants 2 and 9, giving flags 2, 5 and 9.
    ''' </summary>
    Public Shared Function GetAllPerms_(ByVal nIDSIST As Integer, ByVal nIDUSER As Integer, ByVal PositionId As Integer, ByVal GroupId As Integer) As CLS_PERMISOS
        Dim mPermit As New CLS_PERMISOS
        Dim sql As String
        Dim vGroups As List(Of Integer)
         sql = "SELECT * FROM dbTABPERMIT WHERE CVESIST=" & nIDSIST.ToString & " AND CVEUSER=" & nIDUSER.ToString & ";"
        ' GetPermits_ catches its own errors, so a failing query keeps the flags gathered so far
        ' and the merge goes on.
        GetPermits_(sql, nIDSIST, mPermit)
        sql = "SELECT * FROM dbROLPERMIT WHERE CVESIST=" & nIDSIST.ToString & " AND CVEPUES=" & PositionId & ";"
        GetPermits_(sql, nIDSIST, mPermit)
        vGroups =  CLS_GROUP.GroupsIdsByUserId(nIDUSER)
        ' When the group lookup gives Nothing, only the user and position flags are returned.
        If vGroups IsNot Nothing Then
            For Each i As Integer In vGroups
                sql = "SELECT * FROM dbGroupPERMIT WHERE CVESIST=" & nIDSIST.ToString & " AND GROUP_ID=" & i & ";"
                GetPermits_(sql, nIDSIST, mPermit)
            Next
        End If

        Return mPermit

    End Function

    ''' <summary>
    ''' This loader and the two after it build a fresh object from one table each, unlike
    ''' GetAllPerms_, which merges several.
    ''' </summary>
    Public Shared Function GetPermisosByUserAndSystem_(ByVal nIDSIST As Integer, ByVal nIDUSER As Integer) As CLS_PERMISOS
        Dim sql As String
        sql = "SELECT * FROM dbTABPERMIT WHERE CVESIST=" & nIDSIST.ToString & " AND CVEUSER=" & nIDUSER.ToString & ";"
        Return GetPermisos_(sql, nIDSIST)
    End Function

    Public Shared Function GetPermisosByPuestoAndSystem_(ByVal nIDSIST As Integer, ByVal nID_PUES As Integer) As CLS_PERMISOS
        Dim sql As String
        sql = "SELECT * FROM dbROLPERMIT WHERE CVESIST=" & nIDSIST.ToString & " AND CVEPUES=" & nID_PUES.ToString & ";"
        Return GetPermisos_(sql, nIDSIST)
    End Function

    Public Shared Function GetPermByGroupAndSystem_(ByVal nIDSIST As Integer, ByVal GroupId As Integer) As CLS_PERMISOS
        Dim sql As String
        sql = "SELECT * FROM dbGROUPPERMIT WHERE CVESIST=" & nIDSIST.ToString & " AND GROUP_ID=" & GroupId.ToString & ";"
        Return GetPermisos_(sql, nIDSIST)
    End Function
    ''' <summary>
    ''' Has no Try, so a query error or a PERMISO outside 0 to 100 reaches the caller. A Nothing
    ''' table gives an object with every flag off.
    ''' </summary>
    Private Shared Function GetPermisos_(ByVal sql As String, ByVal nIDSIST As Integer) As CLS_PERMISOS
        Dim mTABLEPERMISOS As DataTable = DataAccess.SqlHelper.ExecuteDatatable(sql , [GLOBAL].CONFIG.CONN_STRING_PASS)
        Dim mPermit As New CLS_PERMISOS
        ' Filling Sistema from the numeric id lets GetIndexByID_ match the set later against an
        ' integer.
        mPermit.Sistema = nIDSIST
        If mTABLEPERMISOS IsNot Nothing Then
            For Each rowtmp As DataRow In mTABLEPERMISOS.Rows
                ' The PERMISO value is used directly as the slot index.
                mPermit(rowtmp("PERMISO")) = True

            Next
        End If
        Return mPermit

    End Function

    ''' <summary>
    ''' Adds to an existing object instead of creating one. Errors are shown and swallowed, so the
    ''' caller keeps going with what it has.
    ''' </summary>
    Private Shared Sub GetPermits_(ByVal sql As String, ByVal nIDSIST As Integer, ByRef mPermit As CLS_PERMISOS)
        Try
            Dim mTABLEPERMISOS As DataTable = DataAccess.SqlHelper.ExecuteDatatable(sql , [GLOBAL].CONFIG.CONN_STRING_PASS)

            mPermit.Sistema = nIDSIST
            If mTABLEPERMISOS IsNot Nothing Then
                For Each rowtmp As DataRow In mTABLEPERMISOS.Rows
                    mPermit(rowtmp("PERMISO")) = True
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Error en GetPermits_: " & ex.Message)
        End Try

    End Sub
End Class
End Namespace
