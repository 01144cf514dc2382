Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ayudaMultiplex
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grbBotones As System.Windows.Forms.GroupBox
    Friend WithEvents grpAreaTrabajo As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents btnAceptar As System.Windows.Forms.Button
    Friend WithEvents lsvAyuda As System.Windows.Forms.ListView
    Friend WithEvents btnDesSelect As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ayudaMultiplex))
        Me.grbBotones = New System.Windows.Forms.GroupBox()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.grpAreaTrabajo = New System.Windows.Forms.GroupBox()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.btnDesSelect = New System.Windows.Forms.Button()
        Me.lsvAyuda = New System.Windows.Forms.ListView()
        Me.grbBotones.SuspendLayout()
        Me.grpAreaTrabajo.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbBotones
        '
        Me.grbBotones.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grbBotones.Controls.Add(Me.btnAceptar)
        Me.grbBotones.Controls.Add(Me.btnCancelar)
        Me.grbBotones.Location = New System.Drawing.Point(8, 280)
        Me.grbBotones.Name = "grbBotones"
        Me.grbBotones.Size = New System.Drawing.Size(320, 56)
        Me.grbBotones.TabIndex = 0
        Me.grbBotones.TabStop = False
        '
        'btnAceptar
        '
        Me.btnAceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAceptar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAceptar.Image = CType(resources.GetObject("btnAceptar.Image"), System.Drawing.Image)
        Me.btnAceptar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAceptar.Location = New System.Drawing.Point(96, 16)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(104, 32)
        Me.btnAceptar.TabIndex = 1
        Me.btnAceptar.Text = "      &Aceptar"
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelar.Image = CType(resources.GetObject("btnCancelar.Image"), System.Drawing.Image)
        Me.btnCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancelar.Location = New System.Drawing.Point(208, 16)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(104, 32)
        Me.btnCancelar.TabIndex = 0
        Me.btnCancelar.Text = "     &Cancelar"
        '
        'grpAreaTrabajo
        '
        Me.grpAreaTrabajo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpAreaTrabajo.Controls.Add(Me.btnSelect)
        Me.grpAreaTrabajo.Controls.Add(Me.btnDesSelect)
        Me.grpAreaTrabajo.Controls.Add(Me.lsvAyuda)
        Me.grpAreaTrabajo.Location = New System.Drawing.Point(8, 0)
        Me.grpAreaTrabajo.Name = "grpAreaTrabajo"
        Me.grpAreaTrabajo.Size = New System.Drawing.Size(320, 280)
        Me.grpAreaTrabajo.TabIndex = 1
        Me.grpAreaTrabajo.TabStop = False
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelect.Location = New System.Drawing.Point(8, 248)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(152, 24)
        Me.btnSelect.TabIndex = 2
        Me.btnSelect.Text = "Seleccionar Todo"
        '
        'btnDesSelect
        '
        Me.btnDesSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDesSelect.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDesSelect.Location = New System.Drawing.Point(168, 248)
        Me.btnDesSelect.Name = "btnDesSelect"
        Me.btnDesSelect.Size = New System.Drawing.Size(144, 24)
        Me.btnDesSelect.TabIndex = 1
        Me.btnDesSelect.Text = "Deseleccionar Todo"
        '
        'lsvAyuda
        '
        Me.lsvAyuda.AllowColumnReorder = True
        Me.lsvAyuda.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lsvAyuda.CheckBoxes = True
        Me.lsvAyuda.FullRowSelect = True
        Me.lsvAyuda.Location = New System.Drawing.Point(8, 16)
        Me.lsvAyuda.Name = "lsvAyuda"
        Me.lsvAyuda.Size = New System.Drawing.Size(304, 224)
        Me.lsvAyuda.TabIndex = 0
        Me.lsvAyuda.View = System.Windows.Forms.View.Details
        '
        'ayudaMultiplex
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(336, 340)
        Me.Controls.Add(Me.grpAreaTrabajo)
        Me.Controls.Add(Me.grbBotones)
        Me.Name = "ayudaMultiplex"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ayuda"
        Me.TopMost = True
        Me.grbBotones.ResumeLayout(False)
        Me.grpAreaTrabajo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
