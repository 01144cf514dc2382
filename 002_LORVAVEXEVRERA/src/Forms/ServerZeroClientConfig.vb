' A dialog that edits a connection settings object. On load it copies Enabled, HostName and Port
' into the editors. On accept it validates the inputs, writes them back to the same property and
' closes with OK. If the caller did not assign ConnectionInfo, a new default instance is created
' on load, and Cancel writes nothing back.
Imports LORVAVEX.EVRERA.BusinessLayer

Namespace Forms
Public Class ServerZeroClientConfig

#Region "Declaraciones"
    Public Property ConnectionInfo As CLS_ServerZeroClient.ConnectionInfo

#End Region

#Region "Eventos"
    Private Sub ServerZeroClientConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Creating a default here keeps the accept handler from failing on Nothing.
            If ConnectionInfo Is Nothing Then
                ConnectionInfo = New CLS_ServerZeroClient.ConnectionInfo
            End If
            EnabledcheckEdit.Checked = ConnectionInfo.Enabled
            HostNametextEdit.Text = ConnectionInfo.HostName
            PortspinEdit.Value = ConnectionInfo.Port

        Catch ex As Exception
            MessageBox.Show($"ServerZeroClientConfig_Load: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub EnabledcheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles EnabledcheckEdit.CheckedChanged
        Try
            layoutControlItem1.Enabled = EnabledcheckEdit.Checked
            layoutControlItem2.Enabled = EnabledcheckEdit.Checked

        Catch ex As Exception
            MessageBox.Show($"EnabledcheckEdit_CheckedChanged: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    Private Sub AceptarsimpleButton_Click(sender As Object, e As EventArgs) Handles AceptarsimpleButton.Click
        Try
            AceptarsimpleButton.Focus()
            If FormIsValid() Then

                ConnectionInfo.Enabled = EnabledcheckEdit.Checked
                ConnectionInfo.HostName = HostNametextEdit.Text.Trim
                ' Convert.ToInt32 rounds a fractional decimal to the nearest even integer, e.g.
                ' 8080.5 becomes 8080.
                ConnectionInfo.Port = Convert.ToInt32(PortspinEdit.Value)
                ' Setting DialogResult closes a modal dialog; when validation fails the form stays
                ' open.
                DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            MessageBox.Show($"AceptarsimpleButton_Click: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub CancelarsimpleButton_Click(sender As Object, e As EventArgs) Handles CancelarsimpleButton.Click
        Try
            DialogResult = DialogResult.Cancel
        Catch ex As Exception
            MessageBox.Show($"CancelarsimpleButton_Click: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region

#Region "Métodos"
    ''' <summary>
    ''' Each failed check throws and is caught here, so only the first problem is shown, with focus
    ''' on its field, and the caller just gets False. The host is checked before the port.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrWhiteSpace(HostNametextEdit.Text) Then
                HostNametextEdit.Focus()
                Throw New Exception("No se ha capturado el nombre del host o Ip.")
            End If

            ' Both ends are allowed: 0 and 65535 pass, 65536 fails.
            If PortspinEdit.Value < 0 OrElse PortspinEdit.Value > 65535 Then
                PortspinEdit.Focus()
                Throw New Exception("El puerto no se encuentra en un rango válido [0-65535].")
            End If


            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Try
    End Function

#End Region

End Class
End Namespace
