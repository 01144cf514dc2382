' Shows the comment history for one folio and lets the user add a new comment to it. The caller
' must set qFolio and userInitials before the form loads, because both the load query and the
' insert use them. On load, getPrevComments builds the history text; saving inserts a row and
' closes the form.
Imports System.Data.SqlClient

Namespace Forms
Public Class Comment
    Public qFolio As Integer
    Public userInitials As String
    Dim prevComments As String

    Private Sub btnReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReturn.Click
        Me.Dispose()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        saveNewComment()
    End Sub

    Sub saveNewComment()
        Dim sQuery As String

        sQuery = "INSERT into dbCOMMENTS (folio,[user],fecha_alta,[comment]) values (@folio,@user,getDate(),@comment); select @@identity;"
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim id As Integer
            Using conn As New SqlConnection([GLOBAL].CONFIG.CONN_STRING_PASS)
                Using cmd As New SqlCommand(sQuery, conn)
                    cmd.Parameters.AddWithValue("@folio", qFolio)
                    ' A Nothing userInitials is stored as an empty string rather than as a
                    ' database null.
                    cmd.Parameters.AddWithValue("@user", If(userInitials, ""))
                    cmd.Parameters.AddWithValue("@comment", txtNewComment.Text.Trim)
                    conn.Open()
                    ' The trailing select @@identity makes ExecuteScalar return the new row's id.
                    id = CInt(cmd.ExecuteScalar())
                End Using
            End Using
            If id > 0 Then
                MessageBox.Show("Comentario grabado correctamente")
            End If
            ' The form is disposed after any insert that doesn't throw. On an exception the form
            ' stays open, so the typed text is kept.
            Me.Dispose()
        Catch ex As Exception
            MessageBox.Show("Error en saveNewComment: " & ex.Message, "Aviso")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub Comment_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        prevComments = getPrevComments()
        txtPastComment.Text = prevComments
    End Sub

    Private Function getPrevComments() As String
        Dim strOutput As String = ""
        Dim sQuery As String = ""
        Dim sSelect As String
        Dim dt As New DataTable()
        Dim dtAdapter As SqlDataAdapter
        Dim i As Integer

        sSelect = "select * from dbCOMMENTS where folio=" & qFolio & " order by id;"
        Try
            dtAdapter = New SqlDataAdapter(sSelect, [GLOBAL].CONFIG.CONN_STRING_PASS)
            dtAdapter.Fill(dt)
            ' The counter runs from 1 so it can number the comments, and rows are read at i - 1.
            ' With two rows the headers are "Comentario 1" and "Comentario 2".
            For i = 1 To dt.Rows.Count
                strOutput = strOutput & "**** Comentario " & i & vbNewLine
                strOutput = strOutput & "Autor: " & dt.Rows(i - 1)("USER").ToString.Trim & " Fecha: " & Format(dt.Rows(i - 1)("FECHA_ALTA"), "dd/MM/yyyy") & vbNewLine
                strOutput = strOutput & "Texto: " & dt.Rows(i - 1)("COMMENT").ToString.Trim & vbNewLine & vbNewLine
            Next
            ' sQuery is set only after the loop finishes, so any error makes the function return
            ' an empty string.
            sQuery = strOutput
        Catch ex As Exception
            MessageBox.Show("Error en funcion getPrevComments: " & ex.Message)
            Exit Try
        End Try
        Return sQuery
    End Function

    Private Sub Comment_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Dispose()
        End If
    End Sub
End Class
End Namespace
