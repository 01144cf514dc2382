Namespace WinForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MinetraGeneralXtraForm
    Inherits LicenseCore.WinForms.MinetraBaseXtraForm1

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
        Me.StatusMinetraXtraStatusBar = New LicenseCore.Controls.MinetraXtraStatusBar()
        Me.ProgressRepositoryItemProgressBar = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        CType(Me.ProgressRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusMinetraXtraStatusBar
        '
        Me.StatusMinetraXtraStatusBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StatusMinetraXtraStatusBar.FormName = "FormName"
        Me.StatusMinetraXtraStatusBar.Location = New System.Drawing.Point(0, 517)
        Me.StatusMinetraXtraStatusBar.Name = "StatusMinetraXtraStatusBar"
        Me.StatusMinetraXtraStatusBar.ProgramMessage = "ProgramMessage"
        '
        'ProgressRepositoryItemProgressBar
        '
        Me.ProgressRepositoryItemProgressBar.Name = "ProgressRepositoryItemProgressBar"
        Me.ProgressRepositoryItemProgressBar.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Solid
        Me.ProgressRepositoryItemProgressBar.Step = 1
        Me.StatusMinetraXtraStatusBar.ProgressRepositoryItemProgressBar = Me.ProgressRepositoryItemProgressBar
        Me.StatusMinetraXtraStatusBar.Size = New System.Drawing.Size(774, 27)
        Me.StatusMinetraXtraStatusBar.TabIndex = 0
        Me.StatusMinetraXtraStatusBar.UserName = "UserName"
        Me.StatusMinetraXtraStatusBar.Version = "10.0.30319.1"
        '
        'MinetraGeneralXtraForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.StatusMinetraXtraStatusBar)
        Me.KeyPreview = True
        Me.Name = "MinetraGeneralXtraForm"
        Me.ShowInTaskbar = True
        Me.Text = "PROGRAM NAME"
        CType(Me.ProgressRepositoryItemProgressBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents StatusMinetraXtraStatusBar As LicenseCore.Controls.MinetraXtraStatusBar
    Private WithEvents ProgressRepositoryItemProgressBar As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar

End Class
End Namespace
