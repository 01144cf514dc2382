' Closes the form when Escape reaches its KeyDown handler; two protected flags start True for
' derived forms.
Namespace WinForms
Public Class MinetraBaseXtraForm1
    Protected bStart As Boolean = True
    Protected bEnableEvents As Boolean = True

    Private Sub MinetraBaseXtraForm1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

End Class
End Namespace
