' Provides shared OLE DB shortcuts that fill a DataTable from a query, run a non-query statement,
' and read a scalar. Each operation has two overloads. One takes a connection string, opens its
' own connection, delegates to the other overload and disposes the connection afterwards. The
' other runs on a connection the caller supplies and leaves it as it was. Errors are shown to the
' user in a message box instead of being thrown, so callers learn of a failure only from the
' returned value.
Imports System.Data 
Imports System.Data.OleDb
Imports System.Windows.Forms

Namespace DataAccess

    ''' <summary>
    ''' OledbHelper - Contenedor de las operaciones más comunes con OleDb
    ''' </summary>
    Public Class OledbHelper

        ''' <summary>
        ''' ExecutaDatatable_ - retorna un representativo del objeto DataTable
        ''' </summary>
        Public Shared Function ExecutaDatatable_(ByVal strconn As String, ByVal sql As String) As DataTable
            Dim dt As DataTable = Nothing
            Dim cn As New OleDbConnection(strconn)

            Try
                cn.Open()
                ' Errors while filling are caught and shown by the inner overload, so the catch
                ' below only reports failures to open; in both cases dt stays Nothing.
                dt = ExecutaDatatable_(cn, sql)
            Catch ex As Exception
                MessageBox.Show("ExecutaDatatable_: " & ex.Message)
            Finally
                cn.Dispose()
            End Try

            Return dt

        End Function

        ''' <summary>
        ''' Returns Nothing on failure rather than an empty table, because tbl is assigned to dt
        ''' only after Fill completes. Fill opens and closes a closed connection by itself, so cn
        ''' need not be open.
        ''' </summary>
        Public Shared Function ExecutaDatatable_(ByVal cn As OleDbConnection, ByVal sql As String) As DataTable
            Dim dt As DataTable = Nothing
            Dim da As OleDbDataAdapter = Nothing
            Dim tbl As New DataTable

            Try
                da = New OleDbDataAdapter(sql, cn)
                da.Fill(tbl)
                dt = tbl

            Catch ex As Exception
                MessageBox.Show(String.Format("ExecutaDatatable_: {0}", ex.Message))
            End Try

            Return dt

        End Function

        Public Shared Function ExecutaNoQuery_(ByVal strconn As String, ByVal sql As String) As Integer
            Dim i As Integer
            Dim cn As New OleDbConnection(strconn)

            Try
                cn.Open()
                ' If Open fails, the message is shown and control leaves the Try without a Return,
                ' so the function returns the Integer default of 0. A failing statement returns -1
                ' from the inner overload.
                i = ExecutaNoQuery_(cn, sql)
                Return i
            Catch ex As Exception
                MessageBox.Show("ExecutaNoQuery_: " & ex.Message)
            Finally
                cn.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' cn must already be open, since ExecuteNonQuery does not open it. The result is the
        ''' affected row count, or -1 after the error has been shown.
        ''' </summary>
        Public Shared Function ExecutaNoQuery_(ByVal cn As OleDbConnection, ByVal sql As String) As Integer
            Dim cmd As New OleDbCommand()
            Dim rows As Integer

            Try
                cmd.Connection = cn
                cmd.CommandText = sql
                rows = cmd.ExecuteNonQuery()

                Return rows
            Catch ex As Exception
                MessageBox.Show("ExecutaNoQuery_: " & ex.Message)
                Return -1
            End Try

        End Function

        Public Shared Function ExecutaScalar_(ByVal strconn As String, ByVal sql As String) As Object
            Dim obj As Object = Nothing
            Dim cn As New OleDbConnection(strconn)

            Try
                cn.Open()
                obj = ExecutaScalar_(cn, sql)
            Catch ex As Exception
                MessageBox.Show("ExecutaScalar_: " & ex.Message)
            Finally
                cn.Dispose()
            End Try

            Return obj

        End Function

        ''' <summary>
        ''' Nothing comes back both on failure and when the query returns no rows, so the two cases
        ''' look the same to the caller. A NULL in the first column comes back as DBNull.Value.
        ''' </summary>
        Public Shared Function ExecutaScalar_(ByVal cn As OleDbConnection, ByVal sql As String) As Object
            Dim obj As Object = Nothing
            Dim cmd As OleDbCommand

            Try
                cmd = New OleDbCommand(sql, cn)
                obj = cmd.ExecuteScalar()
            Catch ex As Exception
                MessageBox.Show("ExecutaScalar_: " & ex.Message)
            End Try

            Return obj

        End Function

    End Class

End Namespace
