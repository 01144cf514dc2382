' Keeps three SQL Server connections open together, each with its own ReadCommitted transaction,
' so that work across the three databases can be finished or abandoned as a group. The caller
' first calls StartConnectionsAndTransactions, then either CloseWithCommit or CloseWithRollBack.
' Both close methods close and dispose all three connections and clear SqlHelper.CHKConnections,
' so an instance is not meant to be used again after closing. Failures are rethrown as a plain
' Exception whose message starts with the method name; only the original message is carried over.
Imports System.Data.SqlClient
Imports DevExpress.XtraGrid.Views.Layout.ViewInfo
Imports LORVAVEX.EVRERA.DataAccess

Namespace Clases

    Public Class CLS_CHKConnections
        Property ConnectionEbook As SqlClient.SqlConnection
        Property TransactionEbook As SqlClient.SqlTransaction

        Property ConnectionEstuder As SqlClient.SqlConnection
        Property TransactionEstuder As SqlClient.SqlTransaction

        Property ConnectionPassword As SqlClient.SqlConnection
        Property TransactionPassword As SqlClient.SqlTransaction

        Public Sub StartConnectionsAndTransactions()
            Try

                ' All three connections are opened before any transaction begins, so a failed Open
                ' never leaves a transaction already started.
                Me.ConnectionEbook = New SqlConnection([GLOBAL].CONFIG.SystemConnectionString)
                Me.ConnectionEbook.Open()

                Me.ConnectionEstuder = New SqlConnection([GLOBAL].CONFIG.EstuderConnectionString)
                Me.ConnectionEstuder.Open()

                Me.ConnectionPassword = New SqlConnection([GLOBAL].CONFIG.PassConnectionString)
                Me.ConnectionPassword.Open()

                Me.TransactionEbook = Me.ConnectionEbook.BeginTransaction(IsolationLevel.ReadCommitted)
                Me.TransactionEstuder = Me.ConnectionEstuder.BeginTransaction(IsolationLevel.ReadCommitted)
                Me.TransactionPassword = Me.ConnectionPassword.BeginTransaction(IsolationLevel.ReadCommitted)
            Catch ex As Exception
                ' The null-conditional calls are needed because the failure may come before the
                ' later connections are assigned.
                Me.ConnectionEbook?.Dispose()
                Me.ConnectionEstuder?.Dispose()
                Me.ConnectionPassword?.Dispose()
                Throw New Exception($"StartConnectionsAndTransactions: {ex.Message}")
            End Try
        End Sub


        Public Sub CloseWithCommit()
            Try
                ' These commits run one after another, not as one transaction. If a later commit
                ' throws, the earlier ones stay committed, but every connection is still closed.
                Try
                    ' There are no null checks here, so StartConnectionsAndTransactions must have
                    ' succeeded first.
                    Me.TransactionEbook.Commit()
                    Me.TransactionEstuder.Commit()
                    Me.TransactionPassword.Commit()
                Finally
                    Me.ConnectionEbook.Close()
                    Me.ConnectionEbook.Dispose()

                    Me.ConnectionEstuder.Close()
                    Me.ConnectionEstuder.Dispose()

                    Me.ConnectionPassword.Close()
                    Me.ConnectionPassword.Dispose()

                    ' This clears the shared reference so SqlHelper no longer points at these
                    ' disposed connections.
                    SqlHelper.CHKConnections = Nothing
                End Try
            Catch ex As Exception
                Throw New Exception($"CloseWithCommit: {ex.Message}")
            End Try
        End Sub

        Public Sub CloseWithRollBack()
            Try
                ' If one rollback throws, the later rollbacks are skipped, but every connection is still closed.
                Try
                    ' The null-conditionals let this run even when a transaction was never
                    ' assigned.
                    Me.TransactionEbook?.Rollback()
                    Me.TransactionEstuder?.Rollback()
                    Me.TransactionPassword?.Rollback()
                Finally
                    Me.ConnectionEbook?.Close()
                    Me.ConnectionEbook?.Dispose()

                    Me.ConnectionEstuder?.Close()
                    Me.ConnectionEstuder?.Dispose()

                    Me.ConnectionPassword?.Close()
                    Me.ConnectionPassword?.Dispose()

                    SqlHelper.CHKConnections = Nothing
                End Try
            Catch ex As Exception
                Throw New Exception($"CloseWithRollBack: {ex.Message}")
            End Try
        End Sub
    End Class

End Namespace
