' Shows a dialog that gets a license validated. The service proxy set on the form is passed to an
' embedded validation control. When Accept finds that control valid, the form copies the control's
' license info into LicenseInfo, sets DialogResult to OK and closes; otherwise it shows the
' control's error message and stays open. Other handlers open help, a purchase page, or a proxy
' settings dialog whose values go to the control before it reloads. Most handlers clear
' bEnableEvents while they run and restore it in Finally, so events raised during that work are
' ignored.
#Region " Imports "

Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports LicenseCore.EntityObjects
Imports LicenseCore.BusinessLayer

#End Region

Namespace WinForms
Public Class xCNC140010

#Region " Properties "

    ''' <summary>
    ''' Holds whatever the caller set until Accept succeeds, when it is replaced with the validation
    ''' control's license info.
    ''' </summary>
    Private m_LicenseInfo As CLS_LicenseInfo
    Public Property LicenseInfo() As CLS_LicenseInfo
        Get
            Return m_LicenseInfo
        End Get
        Set(ByVal value As CLS_LicenseInfo)
            m_LicenseInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Has no backing field; the label's text is the stored value.
    ''' </summary>
    Public Property UserLogin() As String
        Get
            Return UserLabelControl.Text

        End Get
        Set(ByVal value As String)
            UserLabelControl.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to the validation control, so the form keeps no copy and the control
    ''' sees a new proxy at once.
    ''' </summary>
    Public Property LicenseServiceProxy() As CLS_LicenseServiceProxy
        Get
            Return Me.ValidateLicenseXtraUserControl1.LicenseServiceProxy
        End Get
        Set(ByVal value As CLS_LicenseServiceProxy)
            Me.ValidateLicenseXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property

#End Region

#Region " Window's Form Constructors and Destructors "

    ''' <summary>
    ''' bStart lets this setup run only on the first Load, and clearing bEnableEvents stops guarded
    ''' handlers from acting on events raised while the form is shown.
    ''' </summary>
    Private Sub xCNC140010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor

                'Almacenamos el nombre del formulario en la barra de status.
                Me.FormNameBarStaticItem.Caption = Name
                Me.UserNameBarStaticItem.Caption = ""

                'Mostramos el formulario
                Me.Show()

                Try


                Finally
                    ' Finally restores the status text, the flag and the cursor even if setup
                    ' throws.
                    SetProgramMessage("")
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End If

    End Sub

#End Region

#Region " Window's Form Buttons Events "

    Private Sub AcceptSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptSimpleButton.Click

        'Titulo Ventan mensaje no debe incluir MyBase.Name
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try

                ' Only a valid control state ends the dialog, so a caller that gets DialogResult
                ' OK can read LicenseInfo.
                If Me.ValidateLicenseXtraUserControl1.IsValid Then
                    Me.LicenseInfo = Me.ValidateLicenseXtraUserControl1.LicenseInfo
                    DialogResult = System.Windows.Forms.DialogResult.OK
                    Close()
                Else
                    ' The dialog stays open on an invalid state, so the user can correct the data
                    ' and press Accept again.
                    MessageBox.Show(String.Format("No es posible continuar. {0}" _
                                                  , Me.ValidateLicenseXtraUserControl1.ErrorMessage) _
                                    , "Importante" _
                                    , MessageBoxButtons.OK _
                                    , MessageBoxIcon.Warning)
                End If

            Catch ex As Exception
                ' An exception is reported with the handler's name and does not close the dialog.
                MessageBox.Show(String.Format("AcceptSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If

    End Sub

    Private Sub NewLicenseLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles NewLicenseLinkLabel.LinkClicked

        ' Runs without the bEnableEvents guard, so it works even while another handler is busy.
        LORVAVEX.EVRERA.Funciones.OpenFileOrLink("http://www.licencias.example/CompraLicencias/Default.aspx?CatId=1")

    End Sub

    Private Sub HelpSimpleButton_Click(sender As System.Object, e As System.EventArgs) Handles HelpSimpleButton.Click

        If bEnableEvents Then
            bEnableEvents = False

            Try

                SetProgramMessage("Ejecutando la ayuda de este formulario...")
                ' A null or empty UrlDocumentation opens nothing, though the status message is
                ' still shown and then cleared.
                If Not String.IsNullOrEmpty(UrlDocumentation) Then
                    LORVAVEX.EVRERA.Funciones.OpenFileOrLink(UrlDocumentation)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    Private Sub ProxyConfigSimpleButton_Click(sender As System.Object, e As System.EventArgs) Handles ProxyConfigSimpleButton.Click

        If bEnableEvents Then
            bEnableEvents = False

            Try

                SetProgramMessage("Abriendo la configuracón del proxy...")

                Dim xProxyConfig As New xProxyConfig

                ' The proxy is replaced only when the settings dialog returns OK; cancelling keeps
                ' the current proxy.
                If xProxyConfig.ShowDialog = System.Windows.Forms.DialogResult.OK Then

                    ' The arguments are user name, password and domain, in the order the
                    ' NetworkCredential constructor expects.
                    Dim Cred As New System.Net.NetworkCredential(xProxyConfig.ProxyConfigurationXtraUserControl1.ProxyUserName _
                                                                 , xProxyConfig.ProxyConfigurationXtraUserControl1.ProxyPass _
                                                                 , xProxyConfig.ProxyConfigurationXtraUserControl1.ProxyDomain)

                    Me.ValidateLicenseXtraUserControl1.Proxy = New System.Net.WebProxy(xProxyConfig.ProxyConfigurationXtraUserControl1.ProxyServer, xProxyConfig.ProxyConfigurationXtraUserControl1.ProxyPort)
                    ' Credentials go onto the new WebProxy instance, after it has been assigned to
                    ' the control.
                    Me.ValidateLicenseXtraUserControl1.Proxy.Credentials = Cred

                End If

                ' Runs whether or not the settings were accepted, so the control always reloads
                ' with its current proxy.
                Me.ValidateLicenseXtraUserControl1.LoadControl()

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try

        End If

    End Sub

#End Region

End Class
End Namespace
