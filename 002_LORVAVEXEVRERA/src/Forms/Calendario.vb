' Shows a modal calendar and, only if the user confirms with Enter, writes the first selected day
' into the passed TextBox as a short date string or into the passed DateTimePicker as its value.
Imports LORVAVEX.EVRERA.Forms.main
Imports LORVAVEX.EVRERA.Classes

Namespace Forms
Public Class Calendario
    Dim bAceptar As Boolean = False

    Public Function Fecha_(Optional ByVal obj As Object = Nothing) As Date
        Dim txt As New System.Windows.Forms.TextBox()
        Dim dtp As New System.Windows.Forms.DateTimePicker()
        ShowDialog()
        ' Only Enter (bAceptar) hands the date over; Esc leaves the caller's value.
        If Not (obj Is Nothing) And bAceptar Then
            ' Types are matched exactly against throwaway instances, so a subclass of either
            ' control falls through both branches and is left unchanged.
            If obj.GetType Is txt.GetType Then
                obj.text = calCalendario.SelectionStart.ToShortDateString()
            ElseIf obj.GetType Is dtp.GetType Then
                obj.value = calCalendario.SelectionStart
            End If
        End If
        txt.Dispose()
        dtp.Dispose()
    End Function
    Private Sub calCalendario_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles calCalendario.KeyPress
        Select Case e.KeyChar
            ' The flag must be set before disposing: disposing closes the form, ShowDialog in
            ' Fecha_ returns, and only then is bAceptar read.
            Case ChrW(13) : bAceptar = True : Me.Dispose(True)
        End Select
    End Sub

    Private Sub calCalendario_DateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles calCalendario.DateChanged
    End Sub
End Class
End Namespace
