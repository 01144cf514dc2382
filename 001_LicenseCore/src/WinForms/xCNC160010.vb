' Asks the user for a security code and checks it against the one held in the license info,
' recording whether the administrator was validated. The caller sets LicenseInfo and
' LicenseServiceProxy before showing the form, then reads AdminHasBeenValidated after it closes.
' Each handler uses the shared bEnableEvents flag so that only one handler runs at a time, and
' restores it in a Finally block. A link opens xCNC170010 for code recovery using the same license
' info and proxy.
Namespace WinForms
Public Class xCNC160010
  Private m_AdminHasBeenValidated As Boolean
  Private m_LicenseInfo As EntityObjects.CLS_LicenseInfo
  Private m_LicenseServiceProxy As BusinessLayer.CLS_LicenseServiceProxy
#Region "Properties"
  ''' <summary>
  ''' Becomes True only when a matching code is accepted and False after a rejected attempt. Closing
  ''' by any other path leaves whatever value it already had.
  ''' </summary>
  Property AdminHasBeenValidated As Boolean
    Set(ByVal value As Boolean)
      m_AdminHasBeenValidated = value
    End Set
    Get
      Return m_AdminHasBeenValidated
    End Get
  End Property
  Property LicenseInfo As EntityObjects.CLS_LicenseInfo
    Set(ByVal value As EntityObjects.CLS_LicenseInfo)
      m_LicenseInfo = value
    End Set
    Get
      Return m_LicenseInfo
    End Get
  End Property
  Property LicenseServiceProxy As BusinessLayer.CLS_LicenseServiceProxy
    Set(ByVal value As BusinessLayer.CLS_LicenseServiceProxy)
      m_LicenseServiceProxy = value
    End Set
    Get
      Return m_LicenseServiceProxy
    End Get
  End Property
#End Region
#Region "Form's Events Handler"
  Private Sub xCNC160010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    ' bStart limits this body to the first Load.
    If bStart Then
      bStart = False
      If bEnableEvents Then
        bEnableEvents = False
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        FormNameBarStaticItem.Caption = Name 'Put the form's name on the ribbon control
        Try
        Finally
          SetProgramMessage("") 'Clear the program message
          bEnableEvents = True
          Cursor = Cursors.Default
        End Try
      End If
    End If
  End Sub
  Private Sub RecoverSecurityCodeLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles RecoverSecurityCodeLinkLabel.LinkClicked
    ' While a handler is running, bEnableEvents is False, so clicks in that time are ignored.
    ' Clearing it before Try and restoring it in Finally keeps the guard from staying stuck after
    ' an exception.
    If bEnableEvents Then
      bEnableEvents = False
      Cursor = System.Windows.Forms.Cursors.WaitCursor
      Try
        Using xCNC170010 As New xCNC170010 With {.LicenseInfo = LicenseInfo, .LicenseServiceProxy = m_LicenseServiceProxy}
          xCNC170010.ShowDialog(Me)
        End Using
      Catch ex As Exception
        MessageBox.Show(String.Format("RecoverSecurityCodeLinkLabel_LinkClicked: {0}", ex.Message))
      Finally
        SetProgramMessage("")
        bEnableEvents = True
        Cursor = Cursors.Default
      End Try
    End If
  End Sub
  Private Sub AcceptSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptSimpleButton.Click
    If bEnableEvents Then
      bEnableEvents = False
      Cursor = System.Windows.Forms.Cursors.WaitCursor
      Try
        SetProgramMessage("Validando codigo de seguridad...")
        ' The comparison is case-sensitive and only the typed text is trimmed. A stored "Ab12"
        ' accepts " Ab12 " but rejects "ab12". A Nothing LicenseInfo always counts as a rejection.
        If LicenseInfo IsNot Nothing AndAlso String.Compare(LicenseInfo.SecurityCode, SecurityCodeTextEdit.Text.Trim, False) = 0 Then 'If the security code matches
          AdminHasBeenValidated = True
          Me.DialogResult = System.Windows.Forms.DialogResult.OK
          Me.Close()
        Else
          MessageBox.Show("El código de seguridad especificado es inválido.")
          SecurityCodeTextEdit.Focus()
          ' Selecting the text lets the user retype the code straight away.
          SecurityCodeTextEdit.SelectAll()
          AdminHasBeenValidated = False
        End If
      Catch ex As Exception
        MessageBox.Show(String.Format("AcceptSimpleButton_Click: {0}", ex.Message))
      Finally
        SetProgramMessage("")
        bEnableEvents = True
        Cursor = Cursors.Default
      End Try
    End If
  End Sub
  Private Sub SelectProjectSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectProjectSimpleButton.Click
    ' Closes without validating and without setting DialogResult to OK.
    Me.Close()
  End Sub
#End Region
End Class
End Namespace
