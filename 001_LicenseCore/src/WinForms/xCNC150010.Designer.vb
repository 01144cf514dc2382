Namespace WinForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC150010
    Inherits LicenseCore.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC150010))
        Me.InitialConfigWizardControl = New DevExpress.XtraWizard.WizardControl()
        Me.WelcomeWelcomeWizardPage = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.SecurityCodeWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.SecurityCodeXtraUserControl1 = New LicenseCore.Controls.SecurityCodeXtraUserControl()
        Me.FinCompletionWizardPage = New DevExpress.XtraWizard.CompletionWizardPage()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InitialConfigWizardControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InitialConfigWizardControl.SuspendLayout()
        Me.SecurityCodeWizardPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        '
        '
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.ExpandCollapseItem.Name = ""
        Me.RibbonControl.Size = New System.Drawing.Size(782, 49)
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.InitialConfigWizardControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(782, 499)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'InitialConfigWizardControl
        '
        Me.InitialConfigWizardControl.Controls.Add(Me.WelcomeWelcomeWizardPage)
        Me.InitialConfigWizardControl.Controls.Add(Me.SecurityCodeWizardPage)
        Me.InitialConfigWizardControl.Controls.Add(Me.FinCompletionWizardPage)
        Me.InitialConfigWizardControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InitialConfigWizardControl.FinishText = "&Finalizar"
        Me.InitialConfigWizardControl.HeaderImage = My.Resources.Resources.LogoMinetra2
        Me.InitialConfigWizardControl.HelpText = "&Ayuda"
        Me.InitialConfigWizardControl.Image = My.Resources.Resources.LogoMinetra
        Me.InitialConfigWizardControl.ImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.InitialConfigWizardControl.Location = New System.Drawing.Point(0, 0)
        Me.InitialConfigWizardControl.Name = "InitialConfigWizardControl"
        Me.InitialConfigWizardControl.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWelcomeWizardPage, Me.SecurityCodeWizardPage, Me.FinCompletionWizardPage})
        Me.InitialConfigWizardControl.Size = New System.Drawing.Size(782, 499)
        Me.InitialConfigWizardControl.Text = "Asistente de configuracion inicial de su licencia."
        Me.InitialConfigWizardControl.TitleImage = My.Resources.Resources.LogoMinetra2
        '
        'WelcomeWelcomeWizardPage
        '
        Me.WelcomeWelcomeWizardPage.IntroductionText = resources.GetString("WelcomeWelcomeWizardPage.IntroductionText")
        Me.WelcomeWelcomeWizardPage.Name = "WelcomeWelcomeWizardPage"
        Me.WelcomeWelcomeWizardPage.ProceedText = "Para continuar, haga click en Siguiente"
        Me.WelcomeWelcomeWizardPage.Size = New System.Drawing.Size(565, 366)
        Me.WelcomeWelcomeWizardPage.Text = "Bienvenido al asistente de configuracion inicial"
        '
        'SecurityCodeWizardPage
        '
        Me.SecurityCodeWizardPage.Controls.Add(Me.SecurityCodeXtraUserControl1)
        Me.SecurityCodeWizardPage.DescriptionText = "Mediante esta opcion podra establecer el codigo de seguridad para proteger su lice" &
    "ncia."
        Me.SecurityCodeWizardPage.Name = "SecurityCodeWizardPage"
        Me.SecurityCodeWizardPage.Size = New System.Drawing.Size(750, 354)
        Me.SecurityCodeWizardPage.Text = "Establecer el codigo de seguridad"
        '
        'SecurityCodeXtraUserControl1
        '
        Me.SecurityCodeXtraUserControl1.LicenseInfo = Nothing
        Me.SecurityCodeXtraUserControl1.Location = New System.Drawing.Point(194, 58)
        Me.SecurityCodeXtraUserControl1.Name = "SecurityCodeXtraUserControl1"
        Me.SecurityCodeXtraUserControl1.Size = New System.Drawing.Size(350, 148)
        Me.SecurityCodeXtraUserControl1.TabIndex = 0
        '
        'FinCompletionWizardPage
        '
        Me.FinCompletionWizardPage.FinishText = "Haz finalizado satisfactoriamente este asistente."
        Me.FinCompletionWizardPage.Name = "FinCompletionWizardPage"
        Me.FinCompletionWizardPage.ProceedText = "Para cerrar el asistente, haz click en Finalizar"
        Me.FinCompletionWizardPage.Size = New System.Drawing.Size(565, 366)
        Me.FinCompletionWizardPage.Text = "Configuracion inicial completada"
        '
        'xCNC150010
        '
        Me.AllowGenericDocumentation = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.Name = "xCNC150010"
        Me.ShowInTaskbar = True
        Me.Text = "ASISTENTE DE CONFIGURACION INICIAL"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InitialConfigWizardControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InitialConfigWizardControl.ResumeLayout(False)
        Me.SecurityCodeWizardPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents InitialConfigWizardControl As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWelcomeWizardPage As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents SecurityCodeWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents FinCompletionWizardPage As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents SecurityCodeXtraUserControl1 As LicenseCore.Controls.SecurityCodeXtraUserControl
End Class
End Namespace
