' Checks a license key against a license service while the user types it. On load, LoadControl
' creates a service proxy or keeps one already assigned, passes it any WebProxy, and shows whether
' the service answers. Each text change looks the key up, and validates it, only when the text is
' exactly 19 characters long. Success sets IsValid, shows the verified picture and raises
' LicenseValidated. Failures go through SetErrorMessage, which stores the message, clears IsValid
' and hides the picture.
Imports System.Windows.Forms
Imports System.Net

Namespace Controls
Public Class ValidateLicenseXtraUserControl
    ''' --------------------------------------------
    ''' License Management classes
    ''' --------------------------------------------

    Dim LicenseBAL As BusinessLayer.CLS_License

    ''' --------------------------------------------
    ''' Events
    ''' --------------------------------------------
    Public Event LicenseValidated(ByVal Sender As System.Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Set by every 19-character lookup, even when validation then fails.
    ''' </summary>
    Public Property LicenseInfo As EntityObjects.CLS_LicenseInfo

    Public Property IsValid As Boolean

    ''' <summary>
    ''' Holds the last message passed to SetErrorMessage.
    ''' </summary>
    Public Property ErrorMessage As String = "La licencia aun no ha sido validada."

    ''' <summary>
    ''' May be assigned before Load; LoadControl creates one only when it is still Nothing.
    ''' </summary>
    Public Property LicenseServiceProxy As LicenseCore.BusinessLayer.CLS_LicenseServiceProxy

    ''' <summary>
    ''' Copied to the service proxy only inside LoadControl, so it must be set before that runs.
    ''' </summary>
    Public Property Proxy As WebProxy

#Region "Control methods and handlers"

    Private Sub ValidateLicenseXtraUserControl_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            FindForm.Cursor = Cursors.WaitCursor
            LoadControl()

        Catch ex As Exception
            MessageBox.Show(String.Format("ValidateLicenseXtraUserControl_Load: {0}", ex.Message))
        Finally
            Me.SetProgramMessage("")
            FindForm.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub LicenseTextEdit_TextChanged(sender As System.Object, e As System.EventArgs) Handles LicenseTextEdit.TextChanged
        Try

            ' The length counts untrimmed text, so spaces count toward 19.
            If Me.LicenseTextEdit.Text.Length = 19 Then
                FindForm.Cursor = Cursors.WaitCursor
                Me.SetProgramMessage("Validando la licencia seleccionada...")

                Me.LicenseInfo = Me.LicenseServiceProxy.GetLicense(Me.LicenseTextEdit.Text.Trim())
                If Not Me.LicenseInfo Is Nothing Then
                    Try
                        ' A False result sets no message and leaves the "validating" text shown.
                        If Me.LicenseServiceProxy.ValidateLicense(Me.LicenseInfo) Then
                            Me.IsValid = True
                            Me.SetProgramMessage("Licencia Válida.")
                            Me.VerifiedPictureEdit.Visible = True
                            RaiseEvent LicenseValidated(Me, New System.EventArgs)
                        End If
                    Catch ex As Exception
                        Me.SetErrorMessage(ex.Message)
                    End Try
                Else
                    SetErrorMessage("La licencia especificada no existe.")
                End If
            Else

                ' The error is stored but the label is then cleared, so a partial key shows no red
                ' text.
                SetErrorMessage("Aun no ha completado la licencia.")
                Me.MessageLabelControl.Text = ""
                Me.IsValid = False

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            FindForm.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Always returns True; an unreachable service shows only in the label and a warning box.
    ''' </summary>
    Public Function LoadControl() As Boolean

        If Me.LicenseServiceProxy Is Nothing Then
            Me.LicenseServiceProxy = New BusinessLayer.CLS_LicenseServiceProxy()
        End If

        If Not Me.Proxy Is Nothing Then
            Me.LicenseServiceProxy.Proxy = Me.Proxy
        End If

        Me.SetProgramMessage("Obtieniendo informacion de servidor de licenciamiento.")
        Try
            Me.ServiceInfoLabelControl.Text = String.Format("Servidor: {0}", Me.LicenseServiceProxy.LicenseServiceActive().ToString())
        Catch ex As Exception
            Me.ServiceInfoLabelControl.Text = "Servicio NO Disponible"
            MessageBox.Show("El servicio de verificación de licenciamiento no está disponible. Verifique que tenga acceso a internet. Si continua recibiendo este mensaje contacte con su proveedor de producto Minetra.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Me.SetProgramMessage("")
        End Try

        Return True
    End Function

#Region "PrivateMethods"
    Private Sub SetProgramMessage(ByVal Message As String)
        Me.MessageLabelControl.ForeColor = Color.Black
        Me.MessageLabelControl.Text = Message
    End Sub

    ''' <summary>
    ''' Marking the control invalid and hiding the verified picture happen together only here.
    ''' </summary>
    Private Sub SetErrorMessage(ByVal Message As String)
        Me.MessageLabelControl.ForeColor = Color.Red
        Me.ErrorMessage = Message
        Me.MessageLabelControl.Text = Message
        Me.IsValid = False

        Me.VerifiedPictureEdit.Visible = False

    End Sub

#End Region

End Class
End Namespace
