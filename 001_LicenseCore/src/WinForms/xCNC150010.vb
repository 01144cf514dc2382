' Drives a wizard page that collects and stores a license security code through an embedded user
' control. The form holds the license and a service proxy and hands both to that control. When the
' page is validated, pending edits are committed and the control's own check decides whether the
' wizard may move on. When the page is committed, the control saves the security information.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraBars
Imports DevExpress.XtraPrinting
Imports LicenseCore.EntityObjects
Imports LicenseCore.BusinessLayer

Namespace WinForms
Public Class xCNC150010

    Private m_LicenseInfo As CLS_LicenseInfo
    ''' <summary>
    ''' Setting the license also passes it to the security-code control, so the form and the control
    ''' work on the same object.
    ''' </summary>
    Public Property LicenseInfo() As CLS_LicenseInfo
        Get
            Return m_LicenseInfo
        End Get
        Set(ByVal value As CLS_LicenseInfo)
            m_LicenseInfo = value
            Me.SecurityCodeXtraUserControl1.LicenseInfo = value
        End Set
    End Property

    Private m_LicenseServiceProxy As LicenseCore.BusinessLayer.CLS_LicenseServiceProxy
    ''' <summary>
    ''' The proxy is only stored here; it reaches the control just before each validation and
    ''' commit, so whichever proxy is set before those steps is the one used.
    ''' </summary>
    Public Property LicenseServiceProxy() As LicenseCore.BusinessLayer.CLS_LicenseServiceProxy
        Get
            Return m_LicenseServiceProxy
        End Get
        Set(ByVal value As LicenseCore.BusinessLayer.CLS_LicenseServiceProxy)
            m_LicenseServiceProxy = value
        End Set
    End Property

    Private Sub xCNC150010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The load work runs once, because bStart is cleared on first entry.
        If Not bStart Then Exit Sub
        bStart = False

        ' bEnableEvents guards against re-entry: handlers that fire while it is False return at
        ' once, and each Finally block sets it back to True even on error.
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Me.FormNameBarStaticItem.Caption = Me.Name
        Try
        Finally
            SetProgramMessage("")
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub SecurityCodeWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles SecurityCodeWizardPage.PageValidating
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Validando la configuración...")

            ' Pending edits are pushed into the control's data first so that DataIsValid checks
            ' the current values.
            Me.SecurityCodeXtraUserControl1.EndCurrentEdit()
            Me.SecurityCodeXtraUserControl1.LicenseServiceProxy = Me.m_LicenseServiceProxy
            ' A False result keeps the wizard on this page; if an exception is thrown, e.Valid is
            ' not assigned here.
            e.Valid = Me.SecurityCodeXtraUserControl1.DataIsValid()

        Catch ex As Exception
            MessageBox.Show(String.Format("SecurityCodeWizardPage_PageValidating: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub SecurityCodeWizardPage_PageCommit(sender As Object, e As EventArgs) Handles SecurityCodeWizardPage.PageCommit
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Me.Cursor = Cursors.WaitCursor
        Try
            SetProgramMessage("Guardando el código de seguridad...")

            Me.SecurityCodeXtraUserControl1.LicenseServiceProxy = Me.m_LicenseServiceProxy
            ' Saving happens only at commit, which follows a successful validation.
            Me.SecurityCodeXtraUserControl1.SaveSecurityInfo()

        Catch ex As Exception
            MessageBox.Show(String.Format("SecurityCodeWizardPage_PageCommit: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub
End Class
End Namespace
