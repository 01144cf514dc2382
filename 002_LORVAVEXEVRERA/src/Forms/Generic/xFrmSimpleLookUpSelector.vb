' Modal dialog for choosing a value from a lookup editor; OK closes it with an OK result only
' after validation passes, and when IsMandatory is set a Nothing edit value blocks OK and
' refocuses the editor.
Namespace Forms.Generic
Public Class xFrmSimpleLookUpSelector

    Private m_IsMandatory As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property IsMandatory As Boolean
        Get
            Return m_IsMandatory
        End Get
        Set(value As Boolean)
            m_IsMandatory = value
        End Set
    End Property

    Private Sub CancelSimpleButton_Click(sender As Object, e As EventArgs) Handles CancelSimpleButton.Click
        Me.Close()
    End Sub

    Private Sub OKSimpleButton_Click(sender As Object, e As EventArgs) Handles OKSimpleButton.Click
        If Not FormIsValid() Then
            Return
        End If
        ' DialogResult is set before Close so the caller reads OK once the dialog returns.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Emptiness here is judged by EditValue being Nothing rather than by an index; exceptions are
    ''' reported to the user and yield False.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try

            If Me.IsMandatory Then
                If Me.LookUpEdit.EditValue Is Nothing Then
                    MessageBox.Show("Debe seleccionar una opción.")
                    Me.LookUpEdit.Focus()
                    Return False
                End If
            End If

            Return True

        Catch ex As Exception
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
        Return False
    End Function
End Class
End Namespace
