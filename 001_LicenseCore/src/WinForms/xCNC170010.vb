' Shows the license's secret question and, on Accept, asks the service proxy to recover the
' security code for the license, then closes with OK. The caller must set LicenseInfo and
' LicenseServiceProxy before the form loads, because both handlers read them. Both handlers clear
' bEnableEvents while they work and restore it in Finally, so events raised meanwhile return
' early.
Namespace WinForms
Public Class xCNC170010

#Region " PROPERTIES "

    Public Property LicenseInfo As EntityObjects.CLS_LicenseInfo
    Public Property LicenseServiceProxy As BusinessLayer.CLS_LicenseServiceProxy

#End Region


#Region " FORM HANDLERS "

    Private Sub xCNC170010_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The load work runs only while bStart is set, and clearing it keeps the work from running
        ' again on a later Load.
        If Not bStart Then Return
        bStart = False
        If Not bEnableEvents Then Return
        bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        FormNameBarStaticItem.Caption = Name

        Try

            ' The binding shows SecretQuestion from LicenseInfo, so it changes with that object.
            SecretQuestionTextEdit.DataBindings.Add("Text", LicenseInfo, "SecretQuestion")

        Catch ex As Exception
            MessageBox.Show(String.Format("xEBP170010_Load: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub AcceptSimpleButton_Click(sender As Object, e As EventArgs) Handles AcceptSimpleButton.Click

        If Not bEnableEvents Then Return
        bEnableEvents = False

        Me.Cursor = Cursors.WaitCursor

        Try

            Dim oLicense = New BusinessLayer.CLS_License

            ' Only the license Id is sent. If this call throws, the Catch shows the error and the
            ' dialog stays open without a result.
            LicenseServiceProxy.RecoverSecurityCode(LicenseInfo.Id)

            MessageBox.Show(String.Format("Codigo de seguridad enviado por correo electrónico a: [{0}]", LicenseInfo.Email), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' OK is set only after recovery succeeds, so callers can treat OK as "code sent".
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(String.Format("AcceptSimpleButton_Click: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

End Class
End Namespace
