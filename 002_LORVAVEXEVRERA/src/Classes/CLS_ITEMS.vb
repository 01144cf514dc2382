' Stores and reads the rows of dbNIVMEN00, which form a tree: each row's IDPADRE00 holds the ID of
' its parent row. An instance carries one row's values in its fields. Insert writes them as a new
' row and returns the new ID, and Update rewrites the row whose ID equals m_ID. Deleted removes a
' row with its whole subtree and the dbDBFILE01 rows attached to each node. Shared functions read
' single rows, children, parents and the dbDBEXEC02 lookup table without an instance. Every public
' method builds SQL as text, runs it through SqlHelper on CONFIG.CONN_STRING_SIST, and shows any
' exception in a message box instead of throwing it.
Imports [GLOBAL]
Imports LORVAVEX.EVRERA.DataAccess

Namespace Classes
    Public Class CLS_ITEMS

#Region "Campos"
        ''' <summary>
        ''' Key of the row that Update and the parameterless Deleted act on. It is Protected, like
        ''' the option, description and parent fields, so the derived file class can read these
        ''' values.
        ''' </summary>
        Protected m_ID As Integer
        Private CVEITEM00 As String
        Protected OPCITEM00 As String
        Protected DESITEM00 As String
        Private ACTITEM00 As Boolean
        Private ACCITEM00 As Boolean
        Private PERITEM00 As Integer
        Private SISITEM00 As Integer
        ''' <summary>
        ''' Parent row ID; GetMenu_ and Borrado_ find the children of a row by matching this value.
        ''' </summary>
        Protected IDPADRE00 As Integer
#End Region

#Region "Propiedades"
        Public Property ID() As Integer
            Get
                Return Me.m_ID
            End Get
            Set(ByVal value As Integer)
                Me.m_ID = value
            End Set
        End Property

        Public Property Parent() As Integer
            Get
                Return Me.IDPADRE00
            End Get
            Set(ByVal value As Integer)
                Me.IDPADRE00 = value
            End Set
        End Property

        Public Property Clave() As String
            Get
                Return Me.CVEITEM00
            End Get
            Set(ByVal value As String)
                Me.CVEITEM00 = value
            End Set
        End Property

        Public Property Opcion() As String
            Get
                Return Me.OPCITEM00
            End Get
            Set(ByVal value As String)
                Me.OPCITEM00 = value
            End Set
        End Property

        Public Property Descripcion() As String
            Get
                Return Me.DESITEM00
            End Get
            Set(ByVal value As String)
                Me.DESITEM00 = value
            End Set
        End Property

        Public Property Activo() As Boolean
            Get
                Return Me.ACTITEM00
            End Get
            Set(ByVal value As Boolean)
                Me.ACTITEM00 = value
            End Set
        End Property

        Public Property Acceso() As Boolean
            Get
                Return Me.ACCITEM00
            End Get
            Set(ByVal value As Boolean)
                Me.ACCITEM00 = value
            End Set
        End Property

        Public Property Permiso() As Integer
            Get
                Return Me.PERITEM00
            End Get
            Set(ByVal value As Integer)
                Me.PERITEM00 = value
            End Set
        End Property

        Public Property Sistema() As Integer
            Get
                Return Me.SISITEM00
            End Get
            Set(ByVal value As Integer)
                Me.SISITEM00 = value
            End Set
        End Property
#End Region

#Region "Métodos"
        Public Sub New()

        End Sub

        Public Sub New(Id As Integer)

        End Sub

        Public Function Insert() As Integer
            Try
                ' Each text field has its single quotes doubled, so it's becomes it''s inside the
                ' literal. Booleans are written as 1 or 0.
                Dim sql As String = "INSERT INTO dbNIVMEN00 (IDPADRE00,CLAVES00,OPCION00,DESCRI00,ACTIVA00,ACCESO00,PERMIT00,SISTEM00) " & _
                                    "VALUES(" & Me.IDPADRE00.ToString & ",'" & Replace(Me.CVEITEM00, "'", "''") & "','" & Replace(Me.OPCITEM00, "'", "''") & "','" & Replace(Me.DESITEM00, "'", "''") & "'," & _
                                    IIf(Me.ACTITEM00 = True, "1", "0") & "," & _
                                    IIf(Me.ACCITEM00 = True, "1", "0") & "," & _
                                    Me.PERITEM00.ToString & "," & _
                                     Me.SISITEM00.ToString & ") " & _
                                    "SELECT @@IDENTITY As 'Identity'"
                Return CInt(SqlHelper.ExecuteScalar(sql, CONFIG.CONN_STRING_SIST))
            Catch ex As Exception
                MessageBox.Show("Insert: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Overwrites every column of the row with ID = m_ID, so ID must be set beforehand. It
        ''' returns the rows-affected count from ExecuteNonQuery, which is 0 when no row has that ID
        ''' and also 0 after a shown error.
        ''' </summary>
        Public Function Update() As Integer
            Try
                Dim sql As String = "UPDATE dbNIVMEN00" _
                                    & " SET IDPADRE00=" & Me.IDPADRE00.ToString _
                                    & ",CLAVES00='" & Replace(Me.CVEITEM00, "'", "''") _
                                    & "',OPCION00='" & Replace(Me.OPCITEM00, "'", "''") _
                                    & "',DESCRI00='" & Replace(Me.DESITEM00, "'", "''") _
                                    & "',ACTIVA00=" & IIf(Me.ACTITEM00 = True, "1", "0") & "," & _
                                      "ACCESO00=" & IIf(Me.ACCITEM00 = True, "1", "0") & "," & _
                                      "PERMIT00=" & Me.PERITEM00.ToString & "," & _
                                      "SISTEM00=" & Me.SISITEM00.ToString & _
                                      " WHERE ID=" & Me.m_ID & ";"
                Return SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_SIST)
            Catch ex As Exception
                MessageBox.Show("Update: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Removes the current row, identified by m_ID, together with all of its descendants.
        ''' </summary>
        Public Sub Deleted()
            Me.Deleted(Me.m_ID)
        End Sub

        ''' <summary>
        ''' Errors rethrown from any depth of Borrado_ end up here and are shown. Rows deleted
        ''' before the failure are not restored by this code.
        ''' </summary>
        Public Sub Deleted(Id As Integer)
            Try
                Borrado_(Id)
            Catch ex As Exception
                MessageBox.Show("Insert: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Deletes an item and everything below it. Children are removed recursively before the
        ''' item's own row, so no row is left pointing at a deleted parent. An error in any call is
        ''' passed up to the caller, so a failing child stops the deletion and the parent row is
        ''' kept.
        ''' </summary>
        Private Sub Borrado_(id As Integer)
            Try

                ' Example: item 5 has children 8 and 9, and 9 has child 12. The deletions then run
                ' as files and row of 8, of 12, of 9, and last of 5.
                Dim sql As String = "SELECT ID FROM dbNIVMEN00 WHERE IDPADRE00=" & id.ToString & ";"
                Dim t As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_SIST)
                ' If the child query yields no table, nothing is deleted for this id, not even its
                ' own row.
                If Not t Is Nothing Then
                    If t.Rows.Count > 0 Then
                        For Each r As DataRow In t.Rows
                            Borrado_(CInt(r("ID")))
                        Next
                    End If
                    ' Attached files in dbDBFILE01 are removed for every item, with or without
                    ' children.
                    sql = "DELETE FROM dbDBFILE01 WHERE IDPADRE01=" & id.ToString & ";"
                    Dim noRecords As Integer = SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_SIST)
                    sql = "DELETE FROM dbNIVMEN00 WHERE ID=" & id.ToString & ";"
                    Dim noRecords2 As Integer = SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_SIST)
                End If

            Catch ex As Exception
                ' A bare Throw rethrows the same exception and keeps its original stack trace.
                Throw
            End Try
        End Sub

#End Region

#Region "shared methods"
        ''' <summary>
        ''' Returns only the direct children of the given parent ID, not the deeper levels, sorted
        ''' by CLAVES00. After a shown error it returns Nothing.
        ''' </summary>
        Public Shared Function GetMenu_(Id As Integer) As DataTable
            Dim t As DataTable = Nothing
            Try
                Dim sql As String = "SELECT * FROM dbNIVMEN00 WHERE IDPADRE00=" & Id.ToString & " ORDER BY CLAVES00;"
                t = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_SIST)
            Catch ex As Exception
                MessageBox.Show("GetMenu_: " & ex.Message)
            End Try
            Return t
        End Function

        ''' <summary>
        ''' Looks up a row by its CLAVES00 text. If several rows share the key, the first row
        ''' returned wins. No match gives Nothing. A Nothing argument makes cClave.ToString throw;
        ''' that is caught and shown, and the function also returns Nothing.
        ''' </summary>
        Public Shared Function GetItemByClave_(cClave As String) As DataRow
            Dim r As DataRow = Nothing
            Try
                Dim sql As String = "SELECT * FROM dbNIVMEN00 WHERE CLAVES00='" & Replace(cClave.ToString, "'", "''") & "';"
                Dim t As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_SIST)
                If Not t Is Nothing Then
                    If t.Rows.Count > 0 Then
                        r = t.Rows(0)
                    Else
                        r = Nothing
                    End If
                Else
                    r = Nothing
                End If
            Catch ex As Exception
                MessageBox.Show("GetItemByClave_: " & ex.Message)
            End Try
            Return r
        End Function

        ''' <summary>
        ''' Returns the whole dbDBEXEC02 table, the same table GetItemOptions_ joins to through
        ''' TIPO01.
        ''' </summary>
        Public Shared Function GetTiposArchivo_() As DataTable
            Dim t As DataTable = Nothing
            Try
                Dim sql As String = "SELECT * FROM dbDBEXEC02;"
                t = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_SIST)
            Catch ex As Exception
                MessageBox.Show("GetItemOptions_: " & ex.Message)
            End Try
            Return t
        End Function

        ''' <summary>
        ''' Returns the trimmed TIPO02 text of one dbDBEXEC02 row. An unknown id gives an empty
        ''' string, while a shown error leaves the result Nothing, so the two cases stay
        ''' distinguishable.
        ''' </summary>
        Public Shared Function GetTipoArchivobyId_(idTipo As Integer) As String
            Dim t As String = Nothing
            Try
                Dim sql As String = "SELECT TIPO02 FROM dbDBEXEC02 WHERE ID = " & idTipo & ";"
                Dim d As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_SIST)
                If Not d Is Nothing AndAlso d.Rows.Count > 0 Then
                    t = d.Rows(0)("TIPO02").ToString.Trim
                Else
                    t = ""
                End If
            Catch ex As Exception
                MessageBox.Show("GetItemOptions_: " & ex.Message)
            End Try
            Return t
        End Function

        ''' <summary>
        ''' Lists the dbDBFILE01 rows of an item, each extended with TIPO02, RUTA02 and ICON02 from
        ''' its type row. Because the join is an inner join, file rows whose TIPO01 matches no
        ''' dbDBEXEC02 ID are left out.
        ''' </summary>
        Public Shared Function GetItemOptions_(Id As Integer, includeFile As Boolean) As DataTable
            Dim t As DataTable = Nothing
            Try
                Dim sql As String = "SELECT     dbo.dbDBFILE01.id, dbo.dbDBFILE01.IDPADRE01,dbo.dbDBFILE01.tipo01,dbo.dbDBFILE01.archivo01," _
                                    & "dbo.dbDBFILE01.DESCCT01,dbo.dbDBFILE01.DESCLG01,dbo.dbDBFILE01.PARAM01,dbo.dbDBFILE01.ICONO01," _
                                    & "dbo.dbDBFILE01.FHAALTA01,dbo.dbDBFILE01.FHAMOD01,dbo.dbDBFILE01.USRALTA01,dbo.dbDBFILE01.USRMOD01," _
                                    & "dbo.dbDBFILE01.FHAFILE01,dbo.dbDBFILE01.FILELEN01,"
                ' FILE01, which Insert in the derived class fills with the file's bytes, is
                ' selected only on request. The comma after each column piece keeps the list valid
                ' whether or not it is added.
                If includeFile Then
                    sql += "dbo.dbDBFILE01.FILE01,"
                End If
                sql += "dbo.dbDBEXEC02.TIPO02, " & _
                                    "dbo.dbDBEXEC02.RUTA02, dbo.dbDBEXEC02.ICON02 " & _
                                    "FROM dbo.dbDBFILE01 INNER JOIN dbo.dbDBEXEC02 ON dbo.dbDBFILE01.TIPO01 = dbo.dbDBEXEC02.ID " & _
                                    "WHERE(dbo.dbDBFILE01.IDPADRE01 = " & Id.ToString & ")"
                t = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_SIST)
            Catch ex As Exception
                MessageBox.Show("GetItemOptions_: " & ex.Message)
            End Try
            Return t
        End Function

        ''' <summary>
        ''' Returns the parent of the given row, or 0 when no row has that ID. After a shown error p
        ''' keeps its default 0, so 0 also covers a failed lookup.
        ''' </summary>
        Public Shared Function GetPadre_(Id As Integer) As Integer
            Dim p As Integer
            Dim t As DataTable
            Try
                Dim sql As String = "SELECT IDPADRE00 FROM dbNIVMEN00 WHERE ID=" & Id.ToString
                t = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_SIST)
                If t.Rows.Count > 0 Then
                    p = CInt(t.Rows(0)("IDPADRE00"))
                Else
                    p = 0
                End If

            Catch ex As Exception
                MessageBox.Show("GetPadre_: " & ex.Message)
            End Try
            Return p
        End Function

        ''' <summary>
        ''' Returns every row of the table as a flat list sorted by CLAVES00. The tree shape is
        ''' present only in the IDPADRE00 column.
        ''' </summary>
        Public Shared Function GetMenu() As DataTable
            Dim t As DataTable = Nothing
            Try
                Dim sql As String = "SELECT * FROM dbNIVMEN00 ORDER BY CLAVES00;"
                t = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_SIST)
            Catch ex As Exception
                MessageBox.Show("CLS_ITEM.GetMenu: " & ex.Message)
            End Try
            Return t
        End Function

        ''' <summary>
        ''' CInt converts the text before it enters the SQL, so "12.6" queries ID 13. Text like
        ''' "abc" throws in CInt; that is caught and shown, and the function returns Nothing.
        ''' </summary>
        Public Shared Function GetItemById_(id As String) As DataRow
            Dim r As DataRow = Nothing
            Try
                Dim sql As String = "SELECT * FROM dbNIVMEN00 WHERE id=" & CInt(id).ToString & ";"
                Dim t As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_SIST)
                If Not t Is Nothing Then
                    If t.Rows.Count > 0 Then
                        r = t.Rows(0)
                    Else
                        r = Nothing
                    End If
                Else
                    r = Nothing
                End If
            Catch ex As Exception
                MessageBox.Show("GetItemById_: " & ex.Message)
            End Try
            Return r
        End Function

#End Region


    End Class
End Namespace
