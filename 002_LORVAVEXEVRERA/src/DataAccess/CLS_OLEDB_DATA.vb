' Wraps an OLE DB connection, a data adapter and a command so callers can load and save table data
' through one object. The connection string is either given to the constructor or built from a row
' of an XML file. SetConnection_ turns that string into an OleDbConnection. SetDataAdapter_ then
' builds an adapter for a select query and derives insert, update and delete commands from it. The
' query-only SetDataAdapter_ creates the connection only when none is set yet, so a connection
' assigned through the Connection property takes precedence over the stored string.
Imports System.Data.OleDb
Imports System.IO
Imports System.Windows.Forms

Namespace DataAccess

    Public Class CLS_OLEDB_DATA

        Private oleCONN As OleDbConnection
        Private oleDA As OleDbDataAdapter
        Private oleCMDB As OleDbCommandBuilder
        Private oleCMD As OleDbCommand
        Private strCONN As String
        Private ds As DataSet

        Public Property Connection() As OleDbConnection
            Get
                Return oleCONN
            End Get
            Set(ByVal value As OleDbConnection)
                oleCONN = value
            End Set
        End Property

        Public ReadOnly Property DataAdapter() As OleDbDataAdapter
            Get
                Return oleDA
            End Get
        End Property

        Public Property Command() As OleDbCommand
            Get
                Return oleCMD
            End Get
            Set(ByVal value As OleDbCommand)
                oleCMD = value
            End Set
        End Property

        ''' <summary>
        ''' Each constructor creates an empty command, so Command is not Nothing right after
        ''' construction; the connection itself is created later by SetConnection_.
        ''' </summary>
        Public Sub New()
            oleCMD = New OleDbCommand
        End Sub

        Public Sub New(ByVal StringConnection As String)
            strCONN = StringConnection
            oleCMD = New OleDbCommand
        End Sub

        ''' <summary>
        ''' Registro is a zero-based row index into the first table read from PathConfig, and that
        ''' row must have SERVER, USUARIO, PASSWORD and DATABASE columns. When the file does not
        ''' exist, strCONN stays Nothing and only the command is created.
        ''' </summary>
        Public Sub New(ByVal PathConfig As String, ByVal Registro As Integer)
            Dim srv As String, usr As String, pwd As String, db As String
            If File.Exists(PathConfig) Then
                ds = New DataSet
                ds.ReadXml(PathConfig)
                srv = CStr(ds.Tables(0).Rows(Registro)("SERVER"))
                usr = CStr(ds.Tables(0).Rows(Registro)("USUARIO"))
                pwd = CStr(ds.Tables(0).Rows(Registro)("PASSWORD"))
                db = CStr(ds.Tables(0).Rows(Registro)("DATABASE"))
                ' SERVER and DATABASE are joined with no separator, so SERVER must end with the
                ' folder separator. For example, "C:\data\" and "app.mdb" give Data
                ' Source=C:\data\app.mdb.
                strCONN = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & srv & db & ";User ID=" & usr & ";Password=" & pwd
            End If

            oleCMD = New OleDbCommand
        End Sub

        Public Sub SetConnection_()
            SetConnection_(strCONN)
        End Sub

        ''' <summary>
        ''' If the string is rejected, the exception is dropped and oleCONN keeps its previous
        ''' value, which may be Nothing.
        ''' </summary>
        Public Sub SetConnection_(ByVal StringConnection As String)
            Try
                oleCONN = New OleDbConnection(StringConnection)
            Catch ex As Exception
            End Try
        End Sub

        Public Sub SetDataAdapter_(ByVal query As String)
            If oleCONN Is Nothing Then SetConnection_()
            SetDataAdapter_(query, oleCONN)
        End Sub

        Public Sub SetDataAdapter_(ByVal query As String, ByVal StringConnection As String)
            SetConnection_(StringConnection)
            SetDataAdapter_(query, oleCONN)
        End Sub

        ''' <summary>
        ''' The connection is not opened here, because the adapter opens and closes a closed
        ''' connection itself when it runs. Update and delete commands can only be generated when
        ''' the query returns a key or unique column. If any step throws, the exception is dropped,
        ''' and oleDA keeps the new adapter with whichever commands were assigned before the
        ''' failure.
        ''' </summary>
        Public Sub SetDataAdapter_(ByVal Query As String, ByVal Connection As OleDbConnection)
            Try
                oleDA = New OleDbDataAdapter(Query, Connection)
                oleCMDB = New OleDbCommandBuilder(oleDA)
                oleDA.InsertCommand = oleCMDB.GetInsertCommand()
                oleDA.UpdateCommand = oleCMDB.GetUpdateCommand()
                oleDA.DeleteCommand = oleCMDB.GetDeleteCommand()
            Catch ex As Exception
            End Try
        End Sub

    End Class

End Namespace
