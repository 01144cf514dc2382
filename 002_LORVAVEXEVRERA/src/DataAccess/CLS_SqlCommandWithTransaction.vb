' Runs several SQL statements on one open connection inside a single read-committed transaction.
' The constructor opens the connection and begins the transaction at once, and the Execute methods
' hand the transaction to SqlHelper so each statement joins it. The caller ends the work with
' CommitTransaction or RollBackTransaction, and each of these also closes the connection. Dispose
' releases the transaction and connection when neither method ran, for example after an exception
' inside a Using block.
Imports System
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data

Namespace DataAccess

    ''' <summary>
    ''' Class to manage Transactions.
    ''' IMPORTANT
    ''' Do not forget to call the CommitTransaction or RollbackTransaction method
    ''' </summary>
    Public Class CLS_SqlCommandWithTransaction
        Implements IDisposable

        Public Property Connection As SqlConnection
        Public Property Transaction As SqlTransaction

        Sub New(ByVal ConnectionString As String)
            CreateConnection(ConnectionString)
        End Sub

        ''' <summary>
        ''' If opening or beginning the transaction fails, the message is written to the console and
        ''' rethrown as a new Exception that carries only the original message text, so no instance
        ''' is returned.
        ''' </summary>
        Private Sub CreateConnection(ByVal ConnectionString As String)
            Try
                Connection = New SqlConnection(ConnectionString)
                Connection.Open()
                Transaction = Connection.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)
            Catch ex As Exception
                Dim msg = String.Format("CLS_SqlCommandWithTransaction.CreateConnection: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Only the transaction is passed on; a SqlTransaction exposes the Connection it belongs
        ''' to.
        ''' </summary>
        Public Function ExecuteDatable(ByVal SelectStatement As String) As DataTable
            Return SqlHelper.ExecuteDatatable(SelectStatement, Me.Transaction)
        End Function

        Public Function ExecuteScalar(ByVal SqlStatement As String) As Object
            Return SqlHelper.ExecuteScalar(SqlStatement, Me.Connection, Me.Transaction)
        End Function

        Public Function ExecuteNonQuery(ByVal SqlStatement As String) As Integer
            Return SqlHelper.ExecuteNonQuery(SqlStatement, Me.Connection, Me.Transaction, 0)
        End Function

        ''' <summary>
        ''' The connection is closed in Finally whether Commit succeeds or not, so the instance
        ''' cannot run further statements afterwards. A failed commit is rethrown with its message
        ''' prefixed by the class name.
        ''' </summary>
        Public Sub CommitTransaction()
            Try
                If Me.Transaction IsNot Nothing Then
                    Me.Transaction.Commit()
                    Me.Transaction.Dispose()
                End If
            Catch ex As Exception
                Dim msg = String.Format("CLS_SqlCommandWithTransaction.CreateConnection: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            Finally
                CloseConnection()
            End Try
        End Sub

        ''' <summary>
        ''' As with commit, the connection is closed in Finally, so a failed rollback still releases
        ''' it.
        ''' </summary>
        Public Sub RollBackTransaction()
            Try
                If Me.Transaction IsNot Nothing Then
                    Me.Transaction.Rollback()
                    Me.Transaction.Dispose()
                End If
            Catch ex As Exception
                Dim msg = String.Format("CLS_SqlCommandWithTransaction.RollBackTransaction: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            Finally
                CloseConnection()
            End Try
        End Sub

        ''' <summary>
        ''' The connection is closed and disposed only when its state is Open; any other state
        ''' leaves it for Dispose.
        ''' </summary>
        Private Sub CloseConnection()
            If Me.Connection IsNot Nothing AndAlso Me.Connection.State = ConnectionState.Open Then
                Me.Connection.Close()
                Me.Connection.Dispose()
            End If
        End Sub

#Region "IDisposable Support"

        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' The flag makes repeated Dispose calls do nothing. The transaction is disposed only
            ' when disposing is True, while the connection is closed and disposed in either case.
            ' Closing a connection with an uncommitted transaction ends that transaction without
            ' committing it.
            If Not Me.disposedValue Then
                If disposing Then
                    If Me.Transaction IsNot Nothing Then
                        Me.Transaction.Dispose()
                    End If
                End If

                If Me.Connection IsNot Nothing AndAlso Me.Connection.State = ConnectionState.Open Then
                    Me.Connection.Close()
                End If
                If Me.Connection IsNot Nothing Then Me.Connection.Dispose()
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class ' CLS_SqlCommandWithTransaction

End Namespace
