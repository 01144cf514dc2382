Namespace WinForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC140010
    Inherits eBookGeneralRibbonForm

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
        Me.components = New System.ComponentModel.Container()
        Dim LicenseServiceProxy2 As LicenseCore.BusinessLayer.CLS_LicenseServiceProxy = New LicenseCore.BusinessLayer.CLS_LicenseServiceProxy()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC140010))
        Me.ValidateLicenseXtraUserControl1 = New LicenseCore.Controls.ValidateLicenseXtraUserControl()
        Me.BannerPictureEdit = New DevExpress.XtraEditors.PictureEdit()
        Me.AcceptSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.CancelSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.InstructionLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.NewLicenseLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.UserLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.HelpSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.ProxyConfigSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BannerPictureEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(577, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ProxyConfigSimpleButton)
        Me.ClientPanel.Controls.Add(Me.HelpSimpleButton)
        Me.ClientPanel.Controls.Add(Me.UserLabelControl)
        Me.ClientPanel.Controls.Add(Me.NewLicenseLinkLabel)
        Me.ClientPanel.Controls.Add(Me.InstructionLabelControl)
        Me.ClientPanel.Controls.Add(Me.CancelSimpleButton)
        Me.ClientPanel.Controls.Add(Me.AcceptSimpleButton)
        Me.ClientPanel.Controls.Add(Me.BannerPictureEdit)
        Me.ClientPanel.Controls.Add(Me.ValidateLicenseXtraUserControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(577, 261)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'ValidateLicenseXtraUserControl1
        '
        Me.ValidateLicenseXtraUserControl1.ErrorMessage = "La licencia aun no ha sido validada."
        Me.ValidateLicenseXtraUserControl1.IsValid = False
        Me.ValidateLicenseXtraUserControl1.LicenseInfo = Nothing
        LicenseServiceProxy2.ActiveService = LicenseCore.BusinessLayer.CLS_LicenseServiceProxy.eActiveService.Minetra_Com_Mx
        LicenseServiceProxy2.Proxy = Nothing
        Me.ValidateLicenseXtraUserControl1.LicenseServiceProxy = LicenseServiceProxy2
        Me.ValidateLicenseXtraUserControl1.Location = New System.Drawing.Point(84, 109)
        Me.ValidateLicenseXtraUserControl1.Name = "ValidateLicenseXtraUserControl1"
        Me.ValidateLicenseXtraUserControl1.Proxy = Nothing
        Me.ValidateLicenseXtraUserControl1.Size = New System.Drawing.Size(409, 98)
        Me.ValidateLicenseXtraUserControl1.TabIndex = 0
        '
        'BannerPictureEdit
        '
        Me.BannerPictureEdit.BackgroundImage = My.Resources.Resources.banner_lorvavex
        Me.BannerPictureEdit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.BannerPictureEdit.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPictureEdit.EditValue = My.Resources.Resources.banner_lorvavex
        Me.BannerPictureEdit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.BannerPictureEdit.Location = New System.Drawing.Point(0, 0)
        Me.BannerPictureEdit.MenuManager = Me.RibbonControl
        Me.BannerPictureEdit.Name = "BannerPictureEdit"
        Me.BannerPictureEdit.Properties.PictureStoreMode = DevExpress.XtraEditors.Controls.PictureStoreMode.Image
        Me.BannerPictureEdit.Properties.ReadOnly = True
        Me.BannerPictureEdit.Properties.ShowMenu = False
        Me.BannerPictureEdit.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Stretch
        Me.BannerPictureEdit.Size = New System.Drawing.Size(577, 75)
        Me.BannerPictureEdit.TabIndex = 1
        '
        'AcceptSimpleButton
        '
        Me.AcceptSimpleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AcceptSimpleButton.ImageOptions.Image = My.Resources.Resources.Symbol_Check
        Me.AcceptSimpleButton.Location = New System.Drawing.Point(391, 225)
        Me.AcceptSimpleButton.Name = "AcceptSimpleButton"
        Me.AcceptSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.AcceptSimpleButton.TabIndex = 2
        Me.AcceptSimpleButton.Text = "Aceptar"
        '
        'CancelSimpleButton
        '
        Me.CancelSimpleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelSimpleButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelSimpleButton.ImageOptions.Image = My.Resources.Resources.Symbol_Restricted_12x12
        Me.CancelSimpleButton.Location = New System.Drawing.Point(472, 225)
        Me.CancelSimpleButton.Name = "CancelSimpleButton"
        Me.CancelSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelSimpleButton.TabIndex = 3
        Me.CancelSimpleButton.Text = "Cancelar"
        '
        'InstructionLabelControl
        '
        Me.InstructionLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InstructionLabelControl.Appearance.ForeColor = System.Drawing.Color.Red
        Me.InstructionLabelControl.Appearance.Options.UseFont = True
        Me.InstructionLabelControl.Appearance.Options.UseForeColor = True
        Me.InstructionLabelControl.Location = New System.Drawing.Point(42, 90)
        Me.InstructionLabelControl.Name = "InstructionLabelControl"
        Me.InstructionLabelControl.Size = New System.Drawing.Size(252, 13)
        Me.InstructionLabelControl.TabIndex = 4
        Me.InstructionLabelControl.Text = "Es importante que tenga conexión a internet"
        '
        'NewLicenseLinkLabel
        '
        Me.NewLicenseLinkLabel.AutoSize = True
        Me.NewLicenseLinkLabel.Location = New System.Drawing.Point(172, 194)
        Me.NewLicenseLinkLabel.Name = "NewLicenseLinkLabel"
        Me.NewLicenseLinkLabel.Size = New System.Drawing.Size(200, 13)
        Me.NewLicenseLinkLabel.TabIndex = 5
        Me.NewLicenseLinkLabel.TabStop = True
        Me.NewLicenseLinkLabel.Text = "Aun no tienes una licencia? Obtenla aqui"
        '
        'UserLabelControl
        '
        Me.UserLabelControl.Location = New System.Drawing.Point(306, 90)
        Me.UserLabelControl.Name = "UserLabelControl"
        Me.UserLabelControl.Size = New System.Drawing.Size(82, 13)
        Me.UserLabelControl.TabIndex = 6
        Me.UserLabelControl.Text = "UserLabelControl"
        '
        'HelpSimpleButton
        '
        Me.HelpSimpleButton.ImageOptions.ImageIndex = 0
        Me.HelpSimpleButton.ImageOptions.ImageList = Me.SmallImageCollection
        Me.HelpSimpleButton.Location = New System.Drawing.Point(300, 222)
        Me.HelpSimpleButton.Name = "HelpSimpleButton"
        Me.HelpSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.HelpSimpleButton.TabIndex = 7
        Me.HelpSimpleButton.Text = "Ayuda"
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "Help.png")
        Me.SmallImageCollection.Images.SetKeyName(1, "Symbol Configuration.png")
        '
        'ProxyConfigSimpleButton
        '
        Me.ProxyConfigSimpleButton.ImageOptions.ImageIndex = 1
        Me.ProxyConfigSimpleButton.ImageOptions.ImageList = Me.SmallImageCollection
        Me.ProxyConfigSimpleButton.Location = New System.Drawing.Point(219, 222)
        Me.ProxyConfigSimpleButton.Name = "ProxyConfigSimpleButton"
        Me.ProxyConfigSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.ProxyConfigSimpleButton.TabIndex = 8
        Me.ProxyConfigSimpleButton.Text = "Proxy"
        '
        'xCNC140010
        '
        Me.AcceptButton = Me.AcceptSimpleButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.CancelButton = Me.CancelSimpleButton
        Me.ClientSize = New System.Drawing.Size(577, 341)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "xCNC140010"
        Me.Text = "VALIDACION DE LICENCIAMIENTO"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        Me.ClientPanel.PerformLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BannerPictureEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BannerPictureEdit As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents ValidateLicenseXtraUserControl1 As LicenseCore.Controls.ValidateLicenseXtraUserControl
    Friend WithEvents CancelSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AcceptSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents InstructionLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents NewLicenseLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents UserLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents HelpSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents ProxyConfigSimpleButton As DevExpress.XtraEditors.SimpleButton
End Class
End Namespace
