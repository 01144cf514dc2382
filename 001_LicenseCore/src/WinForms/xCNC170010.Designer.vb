Namespace WinForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC170010
    Inherits LicenseCore.WinForms.eBookGeneralRibbonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC170010))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.InstructionsLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.SecretAnswerTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.SecretQuestionTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.SecretQuestionLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SecretAnswerLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CancelSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.AcceptSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.SecretAnswerTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecretQuestionTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecretQuestionLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecretAnswerLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(385, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.CancelSimpleButton)
        Me.ClientPanel.Controls.Add(Me.AcceptSimpleButton)
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Controls.Add(Me.InstructionsLabelControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(385, 149)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'InstructionsLabelControl
        '
        Me.InstructionsLabelControl.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.InstructionsLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.InstructionsLabelControl.Location = New System.Drawing.Point(12, 15)
        Me.InstructionsLabelControl.Name = "InstructionsLabelControl"
        Me.InstructionsLabelControl.Size = New System.Drawing.Size(366, 84)
        Me.InstructionsLabelControl.TabIndex = 0
        Me.InstructionsLabelControl.Text = "Para recibir el Codigo de Seguridad por correo electronico, favor presionar el bo" &
    "ton 'Enviar'.  El codigo llegara a la direccion de correo registrada en el siste" &
    "ma."
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.SecretAnswerTextEdit)
        Me.LayoutControl1.Controls.Add(Me.SecretQuestionTextEdit)
        Me.LayoutControl1.Location = New System.Drawing.Point(62, 69)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(401, 77)
        Me.LayoutControl1.TabIndex = 1
        Me.LayoutControl1.Text = "LayoutControl1"
        Me.LayoutControl1.Visible = False
        '
        'SecretAnswerTextEdit
        '
        Me.SecretAnswerTextEdit.Location = New System.Drawing.Point(126, 36)
        Me.SecretAnswerTextEdit.MenuManager = Me.RibbonControl
        Me.SecretAnswerTextEdit.Name = "SecretAnswerTextEdit"
        Me.SecretAnswerTextEdit.Properties.MaxLength = 50
        Me.SecretAnswerTextEdit.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SecretAnswerTextEdit.Size = New System.Drawing.Size(263, 20)
        Me.SecretAnswerTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = "Respuesta Secreta"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Especifique la respuesta a la pregunta secreta de tal forma que podamos corrobora" &
    "rlo y enviarle su código de seguridad."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "RalleNia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.SecretAnswerTextEdit.SuperTip = SuperToolTip1
        Me.SecretAnswerTextEdit.TabIndex = 5
        '
        'SecretQuestionTextEdit
        '
        Me.SecretQuestionTextEdit.Location = New System.Drawing.Point(126, 12)
        Me.SecretQuestionTextEdit.MenuManager = Me.RibbonControl
        Me.SecretQuestionTextEdit.Name = "SecretQuestionTextEdit"
        Me.SecretQuestionTextEdit.Properties.ReadOnly = True
        Me.SecretQuestionTextEdit.Size = New System.Drawing.Size(263, 20)
        Me.SecretQuestionTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem3.Text = "Pregunta Secreta"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Es la pregunta que usted ha establecido para poder recuperar su código de segurid" &
    "ad. Responda la pregunta en respuesta secreta para poder recibir su codigo de se" &
    "guridad."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "RalleNia"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.SecretQuestionTextEdit.SuperTip = SuperToolTip2
        Me.SecretQuestionTextEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[False]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.SecretQuestionLayoutControlItem, Me.SecretAnswerLayoutControlItem})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(401, 77)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'SecretQuestionLayoutControlItem
        '
        Me.SecretQuestionLayoutControlItem.Control = Me.SecretQuestionTextEdit
        Me.SecretQuestionLayoutControlItem.CustomizationFormText = "Pregunta Secreta:"
        Me.SecretQuestionLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.SecretQuestionLayoutControlItem.Name = "SecretQuestionLayoutControlItem"
        Me.SecretQuestionLayoutControlItem.Size = New System.Drawing.Size(381, 24)
        Me.SecretQuestionLayoutControlItem.Text = "Pregunta Secreta:"
        Me.SecretQuestionLayoutControlItem.TextSize = New System.Drawing.Size(110, 13)
        '
        'SecretAnswerLayoutControlItem
        '
        Me.SecretAnswerLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecretAnswerLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.SecretAnswerLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.SecretAnswerLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.SecretAnswerLayoutControlItem.Control = Me.SecretAnswerTextEdit
        Me.SecretAnswerLayoutControlItem.CustomizationFormText = "Respuesta Secreta:"
        Me.SecretAnswerLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.SecretAnswerLayoutControlItem.Name = "SecretAnswerLayoutControlItem"
        Me.SecretAnswerLayoutControlItem.Size = New System.Drawing.Size(381, 33)
        Me.SecretAnswerLayoutControlItem.Text = "Respuesta Secreta:"
        Me.SecretAnswerLayoutControlItem.TextSize = New System.Drawing.Size(110, 13)
        '
        'CancelSimpleButton
        '
        Me.CancelSimpleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelSimpleButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelSimpleButton.Image = My.Resources.Resources.Symbol_Delete_12x12
        Me.CancelSimpleButton.Location = New System.Drawing.Point(279, 104)
        Me.CancelSimpleButton.Name = "CancelSimpleButton"
        Me.CancelSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelSimpleButton.TabIndex = 5
        Me.CancelSimpleButton.Text = "Cancel"
        '
        'AcceptSimpleButton
        '
        Me.AcceptSimpleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AcceptSimpleButton.Image = My.Resources.Resources.Symbol_Check
        Me.AcceptSimpleButton.Location = New System.Drawing.Point(198, 104)
        Me.AcceptSimpleButton.Name = "AcceptSimpleButton"
        Me.AcceptSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.AcceptSimpleButton.TabIndex = 4
        Me.AcceptSimpleButton.Text = "Enviar"
        '
        'xCNC170010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(385, 229)
        Me.Name = "xCNC170010"
        Me.Text = "RECUPERACION DE CODIGO DE SEGURIDAD"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.SecretAnswerTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecretQuestionTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecretQuestionLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecretAnswerLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents InstructionsLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents SecretQuestionTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents SecretQuestionLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SecretAnswerTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents SecretAnswerLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CancelSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AcceptSimpleButton As DevExpress.XtraEditors.SimpleButton
End Class
End Namespace
