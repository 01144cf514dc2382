' A memo-entry dialog that returns OK only after validation passes, while Cancel just closes it.
' The caller sets IsMandatory before showing the form; when it is True, validation rejects a memo
' whose EditValue is Nothing, shows a message and puts focus back on the editor.
Namespace Forms.Generic
Public Class xFrmSimpleMemoEditor

#Region "Properties"

    Private m_IsMandatory As Boolean

    Public Property IsMandatory As Boolean
        Get
            Return m_IsMandatory
        End Get
        Set(value As Boolean)
            m_IsMandatory = value
        End Set
    End Property


#End Region

#Region "Buttons"

    Private Sub CancelSimpleButton_Click(sender As Object, e As EventArgs) Handles CancelSimpleButton.Click
        ' DialogResult is not set to OK here, so the caller never sees OK from Cancel.
        Me.Close()
    End Sub

    Private Sub OKSimpleButton_Click(sender As Object, e As EventArgs) Handles OKSimpleButton.Click
        ' A failed check returns early, which keeps the dialog open for correction.
        If Not Me.FormIsValid() Then Exit Sub
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

#End Region


#Region "Methods"


    Private Function FormIsValid() As Boolean
        Try
            ' Validar campos obligatorios

            If Me.IsMandatory Then
                If Me.MemoEdit1.EditValue Is Nothing Then
                    MessageBox.Show("Debe seleccionar una opción.")
                    Me.MemoEdit1.Focus()
                    Return False
                End If
            End If

            ' Si ha llegado a este punto, los valores han pasado las validaciones.
            Return True

        Catch ex As Exception
            ' Any exception during validation counts as invalid, so the dialog cannot close with
            ' OK after an error.
            MessageBox.Show($"FormIsValid: {ex.Message}")
            Return False
        End Try
    End Function


#End Region

End Class
End Namespace
