' Spin-editor dialog whose OK button closes with DialogResult.OK only after validation, which
' rejects an empty EditValue when IsMandatory is set.
Imports DevExpress.Data
Namespace Forms.Generic
Public Class xFrmSimpleNumericEditor
    Private m_IsMandatory As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub CancelSimpleButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelSimpleButton.Click
        Me.Close()
    End Sub

    Private Sub OKSimpleButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKSimpleButton.Click
        ' When validation fails, the dialog stays open with focus moved to the editor.
        If Not Me.FormIsValid() Then
            Return
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Function FormIsValid() As Boolean

        Try
            If Me.IsMandatory Then
                If Me.EditorSpinEdit.EditValue Is Nothing Then
                    MessageBox.Show("Debe seleccionar una opción.")
                    Me.EditorSpinEdit.Focus()
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            ' After an exception no Return runs, so the function yields False and OK leaves the
            ' form open.
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
    End Function

    Public Property IsMandatory() As Boolean
        Get
            Return Me.m_IsMandatory
        End Get
        Set(ByVal value As Boolean)
            Me.m_IsMandatory = value
        End Set
    End Property
End Class
End Namespace
