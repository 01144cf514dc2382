' Holds a SQL Server connection, a data adapter and a command so table data can be loaded and
' saved through one object. The connection string is given to the constructor or built from a row
' of an XML settings file. SetConnection_ creates the SqlConnection from that string.
' SetDataAdapter_ builds an adapter for a select query, with generated insert, update and delete
' commands that use bracket-quoted names. The query-only SetDataAdapter_ creates the connection
' itself when none exists, so calling SetConnection_ first is optional.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms

Namespace DataAccess

    Public Class CLS_SQL_DATA

        Private sqlCONN As SqlConnection
        Private sqlDA As SqlDataAdapter
        Private sqlCMDB As SqlCommandBuilder
        Private sqlCMD As SqlCommand
        Private strCONN As String
        Private ds As DataSet

        Public Property Connection() As SqlConnection
            Get
                Return sqlCONN
            End Get
            Set(ByVal value As SqlConnection)
                sqlCONN = value
            End Set
        End Property

        Public ReadOnly Property DataAdapter() As SqlDataAdapter
            Get
                Return sqlDA
            End Get
        End Property

        Public Property Command() As SqlCommand
            Get
                Return sqlCMD
            End Get
            Set(ByVal value As SqlCommand)
                sqlCMD = value
            End Set
        End Property

        ''' <summary>
        ''' Every constructor creates an empty SqlCommand; no constructor creates the connection.
        ''' </summary>
        Public Sub New()
            sqlCMD = New SqlCommand
        End Sub

        Public Sub New(ByVal StringConnection As String)
            strCONN = StringConnection
            sqlCMD = New SqlCommand
        End Sub

        ''' <summary>
        ''' Registro selects a zero-based row of the first table read from PathConfig. When the file
        ''' is missing, strCONN stays Nothing.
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
                ' A value holding ';' or '=' is quoted, so it stays one value. For example,
                ' SERVER "srv01", USUARIO "app", PASSWORD "p" and DATABASE "ventas" give
                ' "server=srv01;uid=app;pwd=p;database=ventas".
                strCONN = SqlHelper.SqlLoginConnectionString(srv, usr, pwd, db)
            End If
            sqlCMD = New SqlCommand
        End Sub

        Public Sub SetConnection_()
            SetConnection_(strCONN)
        End Sub

        ''' <summary>
        ''' Construction errors are dropped, and sqlCONN then keeps whatever it held before.
        ''' </summary>
        Public Sub SetConnection_(ByVal StringConnection As String)
            Try
                sqlCONN = New SqlConnection(StringConnection)
            Catch ex As Exception
            End Try
        End Sub

        Public Sub SetDataAdapter_(ByVal query As String)
            ' A connection that already exists, including one assigned through the Connection
            ' property, is reused instead of the stored string.
            If sqlCONN Is Nothing Then SetConnection_()
            SetDataAdapter_(query, sqlCONN)
        End Sub

        Public Sub SetDataAdapter_(ByVal query As String, ByVal StringConnection As String)
            SetConnection_(StringConnection)
            SetDataAdapter_(query, sqlCONN)
        End Sub

        Public Sub SetDataAdapter_(ByVal query As String, ByVal Connection As SqlConnection)
            Try
                sqlDA = New SqlDataAdapter(query, Connection)

                ' Bracket quoting keeps the generated statements valid for names with spaces or
                ' reserved words. For example, a column Order Date is written as [Order Date].
                sqlCMDB = New SqlCommandBuilder(sqlDA)
                With sqlCMDB
                    .QuotePrefix = "["
                    .QuoteSuffix = "]"
                End With
                ' Update and delete commands need the select to return a primary key or unique
                ' column. On any failure the exception is dropped, and sqlDA keeps the adapter
                ' with whatever commands were already set.
                sqlDA.InsertCommand = sqlCMDB.GetInsertCommand()
                sqlDA.UpdateCommand = sqlCMDB.GetUpdateCommand()
                sqlDA.DeleteCommand = sqlCMDB.GetDeleteCommand()
            Catch ex As Exception
            End Try
        End Sub

        Public Sub SetCommand_(ByVal query As String)
            If sqlCMD Is Nothing Then SetConnection_()
        End Sub


    End Class

End Namespace
