Imports System.ComponentModel
Imports DevExpress.XtraEditors
Namespace WinForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseRegistrationForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenseRegistrationForm))
        Dim LicenciasProxy1 As New LicenseCore.BusinessLayer.CLS_LicenciasProxy()
        PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        InstructionsLabelControl = New DevExpress.XtraEditors.LabelControl()
        RadioGroup1 = New DevExpress.XtraEditors.RadioGroup()
        CancelSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        AcceptSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        ValidateLicenseSerialKeyXtraUserControl1 = New LicenseCore.Controls.ValidateLicenseSerialKeyXtraUserControl()
        CType(RibbonControl, ComponentModel.ISupportInitialize).BeginInit()
        CType(ClientPanel, ComponentModel.ISupportInitialize).BeginInit()
        ClientPanel.SuspendLayout()
        CType(GeneralSmallImageCollection, ComponentModel.ISupportInitialize).BeginInit()
        CType(RepositoryItemProgressBar1, ComponentModel.ISupportInitialize).BeginInit()
        CType(PanelControl1, ComponentModel.ISupportInitialize).BeginInit()
        PanelControl1.SuspendLayout()
        CType(RadioGroup1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' RibbonControl
        ' 
        RibbonControl.ExpandCollapseItem.Id = 0
        RibbonControl.Size = New Size(649, 49)
        ' 
        ' ClientPanel
        ' 
        ClientPanel.Controls.Add(ValidateLicenseSerialKeyXtraUserControl1)
        ClientPanel.Controls.Add(CancelSimpleButton)
        ClientPanel.Controls.Add(AcceptSimpleButton)
        ClientPanel.Controls.Add(RadioGroup1)
        ClientPanel.Controls.Add(PanelControl1)
        ClientPanel.Location = New Point(0, 49)
        ClientPanel.Size = New Size(649, 258)
        ' 
        ' GeneralSmallImageCollection
        ' 
        GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        ' 
        ' PanelControl1
        ' 
        PanelControl1.Appearance.BackColor = Color.White
        PanelControl1.Appearance.Options.UseBackColor = True
        PanelControl1.Controls.Add(InstructionsLabelControl)
        PanelControl1.Dock = DockStyle.Top
        PanelControl1.Location = New Point(0, 0)
        PanelControl1.Name = "PanelControl1"
        PanelControl1.Size = New Size(649, 66)
        PanelControl1.TabIndex = 0
        ' 
        ' InstructionsLabelControl
        ' 
        InstructionsLabelControl.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        InstructionsLabelControl.Appearance.Font = New Font("Tahoma", 10F)
        InstructionsLabelControl.AutoSizeMode = LabelAutoSizeMode.Vertical
        InstructionsLabelControl.Location = New Point(13, 16)
        InstructionsLabelControl.Name = "InstructionsLabelControl"
        InstructionsLabelControl.Size = New Size(624, 48)
        InstructionsLabelControl.TabIndex = 0
        InstructionsLabelControl.Text = resources.GetString("InstructionsLabelControl.Text")
        ' 
        ' RadioGroup1
        ' 
        RadioGroup1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        RadioGroup1.Location = New Point(71, 89)
        RadioGroup1.MenuManager = RibbonControl
        RadioGroup1.Name = "RadioGroup1"
        RadioGroup1.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Proyecto Demo"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Licencia Definitiva")})
        RadioGroup1.Size = New Size(501, 67)
        RadioGroup1.TabIndex = 1
        ' 
        ' CancelSimpleButton
        ' 
        CancelSimpleButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        CancelSimpleButton.DialogResult = DialogResult.Cancel
        CancelSimpleButton.Image = My.Resources.Resources.Symbol_Restricted_12x12
        CancelSimpleButton.Location = New Point(553, 222)
        CancelSimpleButton.Name = "CancelSimpleButton"
        CancelSimpleButton.Size = New Size(75, 23)
        CancelSimpleButton.TabIndex = 25
        CancelSimpleButton.Text = "Cancelar"
        ' 
        ' AcceptSimpleButton
        ' 
        AcceptSimpleButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        AcceptSimpleButton.Image = My.Resources.Resources.Symbol_Check
        AcceptSimpleButton.Location = New Point(472, 222)
        AcceptSimpleButton.Name = "AcceptSimpleButton"
        AcceptSimpleButton.Size = New Size(75, 23)
        AcceptSimpleButton.TabIndex = 24
        AcceptSimpleButton.Text = "Aceptar"
        ' 
        ' ValidateLicenseSerialKeyXtraUserControl1
        ' 
        ValidateLicenseSerialKeyXtraUserControl1.Enabled = False
        ValidateLicenseSerialKeyXtraUserControl1.ExpirationDate = New Date(CLng(0))
        ValidateLicenseSerialKeyXtraUserControl1.IsValid = False
        ValidateLicenseSerialKeyXtraUserControl1.LicenseServiceProxy = LicenciasProxy1
        ValidateLicenseSerialKeyXtraUserControl1.Location = New Point(110, 158)
        ValidateLicenseSerialKeyXtraUserControl1.Name = "ValidateSatelliteSerialKeyXtraUserControl1"
        ValidateLicenseSerialKeyXtraUserControl1.ProductUrl = "http://www.zalrevik.example"
        ValidateLicenseSerialKeyXtraUserControl1.ProgramCode = "Zalrevik"
        ValidateLicenseSerialKeyXtraUserControl1.SerialKey = ""
        ValidateLicenseSerialKeyXtraUserControl1.Size = New Size(301, 55)
        ValidateLicenseSerialKeyXtraUserControl1.TabIndex = 26
        ' 
        ' xCNC260010
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        CancelButton = CancelSimpleButton
        ClientSize = New Size(649, 338)
        Name = "xCNC260010"
        Text = "Registro de Proyecto en Zalrevik"
        CType(RibbonControl, ComponentModel.ISupportInitialize).EndInit()
        CType(ClientPanel, ComponentModel.ISupportInitialize).EndInit()
        ClientPanel.ResumeLayout(False)
        CType(GeneralSmallImageCollection, ComponentModel.ISupportInitialize).EndInit()
        CType(RepositoryItemProgressBar1, ComponentModel.ISupportInitialize).EndInit()
        CType(PanelControl1, ComponentModel.ISupportInitialize).EndInit()
        PanelControl1.ResumeLayout(False)
        CType(RadioGroup1.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Public WithEvents PanelControl1 As PanelControl
    Public WithEvents RadioGroup1 As DevExpress.XtraEditors.RadioGroup
    Public WithEvents CancelSimpleButton As DevExpress.XtraEditors.SimpleButton
    Public WithEvents AcceptSimpleButton As DevExpress.XtraEditors.SimpleButton
    Public WithEvents ValidateLicenseSerialKeyXtraUserControl1 As LicenseCore.Controls.ValidateLicenseSerialKeyXtraUserControl
    Public WithEvents InstructionsLabelControl As LabelControl
End Class
End Namespace
