' Handles dbDBFILE01 rows attached to a menu item through IDPADRE01. It reuses the inherited
' parent, option and description fields. The constructor takes the parent item's ID, and Insert
' and Clear key on it. Insert writes one row through a data adapter, so the icon and file bytes go
' in as column values, not SQL text. Because Insert is not Overridable in the base class, this
' Insert hides it: a variable typed as CLS_ITEMS calls the base version, which writes to
' dbNIVMEN00.
Imports [GLOBAL]
Imports LORVAVEX.EVRERA.DataAccess

Namespace Classes
    Public Class CLS_ITEMS_FILE
        Inherits CLS_ITEMS

#Region "Campos"
        Private ARCHITEM00 As String
        Private TIPITEM00 As Integer
        Private PARITEM00 As String
        Private user00 As String
        Private fileLength00 As Integer
        Private fileDate00 As Date
        ''' <summary>
        ''' Raw bytes for ICONO01 and FILE01. When left Nothing, Insert does not set the column.
        ''' </summary>
        Public Icono() As Byte
        Public ActualFile() As Byte
#End Region

#Region "Propiedades"
        ''' <summary>
        ''' Only the parent ID is set here; the base class's parameterless New runs implicitly
        ''' first.
        ''' </summary>
        Public Sub New(IDparent As Integer)
            Me.Parent = IDparent
        End Sub

        Public Property Archivo() As String
            Get
                Return Me.ARCHITEM00
            End Get
            Set(ByVal value As String)
                Me.ARCHITEM00 = value
            End Set
        End Property

        Public Property Tipo() As Integer
            Get
                Return Me.TIPITEM00
            End Get
            Set(ByVal value As Integer)
                Me.TIPITEM00 = value
            End Set
        End Property

        Public Property FileLength() As Integer
            Get
                Return Me.fileLength00
            End Get
            Set(ByVal value As Integer)
                Me.fileLength00 = value
            End Set
        End Property

        Public Property Parametros() As String
            Get
                Return Me.PARITEM00
            End Get
            Set(ByVal value As String)
                Me.PARITEM00 = value
            End Set
        End Property

        Public Property User() As String
            Get
                Return Me.user00
            End Get
            Set(ByVal value As String)
                Me.user00 = value
            End Set
        End Property

        Public Property FileDate() As DateTime
            Get
                Return Me.fileDate00
            End Get
            Set(ByVal value As DateTime)
                Me.fileDate00 = value
            End Set
        End Property

#End Region

#Region "Métodos"

        ''' <summary>
        ''' Fill reads the existing rows so the table gets the column layout NewRow needs. The new
        ''' row is then added and handed to DataAdapter.Update to be written. No value is returned,
        ''' so the result is 0.
        ''' </summary>
        Public Function Insert() As Integer

            Dim d As CLS_DATA
            Dim t As New DataTable()
            Try
                d = New CLS_DATA(CONFIG.CONN_STRING_SIST)
                d.SetDataAdapter_("SELECT * FROM dbDBFILE01")
                d.DataAdapter.Fill(t)
                Dim row As DataRow = t.NewRow()
                ' The IDs are assigned as strings; the DataRow converts them to the column's type
                ' on assignment.
                row("IDPADRE01") = Me.IDPADRE00.ToString.Trim()
                row("TIPO01") = Me.TIPITEM00.ToString.Trim()
                row("ARCHIVO01") = Me.ARCHITEM00
                ' Mid keeps at most the first 30 characters, so a 45-character option text is
                ' stored as its first 30.
                row("DESCCT01") = Mid(Me.OPCITEM00, 1, 30)
                row("DESCLG01") = Me.DESITEM00
                row("PARAM01") = Me.PARITEM00
                If Not Me.Icono Is Nothing Then
                    row("ICONO01") = Me.Icono
                End If
                ' FHAALTA01 records the local clock time of insertion, not the file's own date.
                row("FHAALTA01") = Now
                row("USRALTA01") = Me.user00
                ' New DateTime() equals the value of an unset Date, so a date is written only if
                ' one was assigned. A length of 0 is treated the same way below.
                If Me.fileDate00 <> New DateTime() Then
                    row("FHAFILE01") = Me.fileDate00
                End If
                If Me.fileLength00 <> 0 Then
                    row("FILELEN01") = Me.fileLength00
                End If
                If Not Me.ActualFile Is Nothing Then
                    row("FILE01") = Me.ActualFile
                End If
                t.Rows.Add(row)
                d.DataAdapter.Update(t)
            Catch ex As Exception
                MessageBox.Show("Insert: " & ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Deletes all file rows of the parent ID given to the constructor. This is the same
        ''' statement Borrado_ runs for each deleted item.
        ''' </summary>
        Public Sub Clear()
            Try
                Dim sql As String = "DELETE FROM dbDBFILE01 WHERE IDPADRE01=" & Me.IDPADRE00.ToString & ";"
                Dim noRecords As Integer = SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_SIST)
            Catch ex As Exception
                MessageBox.Show("Insert: " & ex.Message)
            End Try
        End Sub
#End Region

#Region "Methods Shared"
        ''' <summary>
        ''' Reads an item's file rows straight from dbDBFILE01, every column included. Unlike
        ''' GetItemOptions_, it does not join them to their type rows.
        ''' </summary>
        Public Shared Function GetAllFiles_(Id As Integer) As DataTable
            Dim t As DataTable = Nothing
            Try
                Dim sql As String = "SELECT * FROM dbDBFILE01 WHERE IDPADRE01=" & Id.ToString & ";"
                t = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_SIST)
            Catch ex As Exception
                MessageBox.Show("GetAllFiles_: " & ex.Message)
            End Try
            Return t
        End Function

#End Region

    End Class
End Namespace
