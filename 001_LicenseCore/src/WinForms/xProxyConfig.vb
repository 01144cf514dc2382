' Dialog for entering proxy settings: on its first load it focuses the embedded control's proxy
' server field, and on accept it closes with OK only when that field has text. Both handlers share
' the bEnableEvents flag, clearing it while they work and restoring it in Finally so that guarded
' handlers cannot overlap.
Namespace WinForms
Public Class xProxyConfig


    Private Sub xProxyConfig_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' bStart limits this setup to the first Load and is cleared before anything else runs.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Me.Text = My.Resources.AssemblyName
                StatusMinetraXtraStatusBar.FormName = Me.Name
                Try
                    Me.ProxyConfigurationXtraUserControl1.ProxyServerTextEdit.Focus()
                Catch ex As Exception
                    MessageBox.Show(String.Format("xFrmSaveAs_Load: {0}", ex.Message))
                Finally
                    ' Runs even if focusing threw, so events, cursor and status message are always
                    ' restored.
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub AcceptSimpleButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AcceptSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Nothing or empty text keeps the dialog open; any other text, even spaces, closes
                ' it with OK.
                If Not String.IsNullOrEmpty(Me.ProxyConfigurationXtraUserControl1.ProxyServerTextEdit.Text) Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.Close()
                Else
                    MessageBox.Show("Debe especificar el servidor proxy.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.ProxyConfigurationXtraUserControl1.ProxyServerTextEdit.Focus()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("AcceptSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
End Class
End Namespace
