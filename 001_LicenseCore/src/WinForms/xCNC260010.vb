' Registers a license through a dialog where the user picks either the demo option (radio index 0)
' or a serial key (index 1) entered in an embedded validation control. The LicenseServiceProxy and
' SerialKey properties pass straight through to that control, so the caller can set them before
' showing the form and read them back afterwards. LimitarDemo has to be set before the form loads
' to remove the demo choice. Accept runs FormIsValid and closes the dialog with OK only when it
' succeeds.
Imports DevExpress.XtraEditors

Namespace WinForms
'-------------------------------------------------------
' Clase       : LicenseRegistrationForm (forma xCNC260010)
'
' Función     : Forma para validar el número de serie
'-------------------------------------------------------
Public Class LicenseRegistrationForm

    Private m_LimitarDemo as Boolean
'-----------------------------------
' Propiedades
'-----------------------------------
Public Property LicenseServiceProxy() As BusinessLayer.CLS_LicenciasProxy
  Get
    Return ValidateLicenseSerialKeyXtraUserControl1.LicenseServiceProxy
  End Get
  Set(ByVal value As BusinessLayer.CLS_LicenciasProxy)
    ValidateLicenseSerialKeyXtraUserControl1.LicenseServiceProxy = value
  End Set
End Property


Public Property SerialKey() As String
  Get
    Return ValidateLicenseSerialKeyXtraUserControl1.SerialKey
  End Get
  Set(ByVal value As String)
    ValidateLicenseSerialKeyXtraUserControl1.SerialKey = value
  End Set
End Property


''' <summary>
''' Only stored here; it is read once in the Load handler, so a value set after the form has loaded
''' has no effect.
''' </summary>
Public Property LimitarDemo() As Boolean
  Set(ByVal value As Boolean)
    m_LimitarDemo = value
  End Set
  Get
    Return m_LimitarDemo
  End Get
End Property

    ''' <summary>
    ''' Index 0 (demo) disables the serial key control and index 1 enables it; any other index
    ''' leaves the control as it is.
    ''' </summary>
    Private Sub RadioGroup1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RadioGroup1.SelectedIndexChanged
        Select Case RadioGroup1.SelectedIndex
            ' Demo
            Case 0
                ValidateLicenseSerialKeyXtraUserControl1.Enabled = False
            Case 1
                ValidateLicenseSerialKeyXtraUserControl1.Enabled = True

        End Select
    End Sub

    ''' <summary>
    ''' bEnableEvents keeps the handler from running again while it is busy. When validation throws,
    ''' the message is shown and the form stays open.
    ''' </summary>
    Private Sub AcceptSimpleButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AcceptSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Validando licencia...")
                If FormIsValid() Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            Catch ex As Exception
                Dim sMsg As String = ex.Message
                MessageBox.Show(sMsg)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

Private Sub xCNC260010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    If bStart Then
        bStart = False
        me.Cursor = Cursors.WaitCursor
        FormNameBarStaticItem.Caption = me.Name
        If bEnableEvents then
            bEnableEvents = False
            Try
                ' Setting SelectedIndex to 1 raises SelectedIndexChanged, which enables the key
                ' control, because that handler does not check bEnableEvents.
                if LimitarDemo then
                  RadioGroup1.Properties.Items(0).Enabled = false
                  RadioGroup1.SelectedIndex = 1
                End If
                SetProgramMessage("Ejecutando evento load...")
            Catch ex As Exception
                Dim sMsg As String = ex.Message
                MessageBox.Show(sMsg)
            Finally
                SetProgramMessage("")
                me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End If
End Sub

    ''' <summary>
    ''' Either returns True or throws. With index 0 it always returns True; with index 1 and a
    ''' control whose IsValid is False, it throws the message that the Accept handler displays.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Select Case RadioGroup1.SelectedIndex
            Case 1
                If Not ValidateLicenseSerialKeyXtraUserControl1.IsValid Then Throw New Exception("Debe especificar una licencia válida.")
        End Select
        Return True
    End Function

End Class
End Namespace
