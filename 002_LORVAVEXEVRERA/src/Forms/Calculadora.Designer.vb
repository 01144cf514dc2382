Namespace Forms
Partial Class Calculadora
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Modal Then Close() ' a shown dialog gives its owner back only when closed (Mono)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btn6 As System.Windows.Forms.Button
    Friend WithEvents btn5 As System.Windows.Forms.Button
    Friend WithEvents btn4 As System.Windows.Forms.Button
    Friend WithEvents txtdisplay As System.Windows.Forms.TextBox
    Friend WithEvents btn0 As System.Windows.Forms.Button
    Friend WithEvents btnclear As System.Windows.Forms.Button
    Friend WithEvents btnequal As System.Windows.Forms.Button
    Friend WithEvents btnpoint As System.Windows.Forms.Button
    Friend WithEvents btnnegative As System.Windows.Forms.Button
    Friend WithEvents btnsqrt As System.Windows.Forms.Button
    Friend WithEvents btninverse As System.Windows.Forms.Button
    Friend WithEvents btnlog As System.Windows.Forms.Button
    Friend WithEvents btnce As System.Windows.Forms.Button
    Friend WithEvents btnplu As System.Windows.Forms.Button
    Friend WithEvents btnmin As System.Windows.Forms.Button
    Friend WithEvents btnmc As System.Windows.Forms.Button
    Friend WithEvents btnmr As System.Windows.Forms.Button
    Friend WithEvents btnbacks As System.Windows.Forms.Button
    Friend WithEvents btnAceptar As System.Windows.Forms.Button
    Friend WithEvents btnSalir As System.Windows.Forms.Button
    Friend WithEvents btn7 As System.Windows.Forms.Button
    Friend WithEvents btn3 As System.Windows.Forms.Button
    Friend WithEvents btn2 As System.Windows.Forms.Button
    Friend WithEvents btn1 As System.Windows.Forms.Button
    Friend WithEvents btn9 As System.Windows.Forms.Button
    Friend WithEvents btn8 As System.Windows.Forms.Button
    Friend WithEvents btnplus As System.Windows.Forms.Button
    Friend WithEvents btnminus As System.Windows.Forms.Button
    Friend WithEvents btnmulti As System.Windows.Forms.Button
    Friend WithEvents btndiv As System.Windows.Forms.Button
    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Calculadora))
        Me.txtdisplay = New System.Windows.Forms.TextBox()
        Me.btn7 = New System.Windows.Forms.Button()
        Me.btn0 = New System.Windows.Forms.Button()
        Me.btn3 = New System.Windows.Forms.Button()
        Me.btn2 = New System.Windows.Forms.Button()
        Me.btn1 = New System.Windows.Forms.Button()
        Me.btn6 = New System.Windows.Forms.Button()
        Me.btn5 = New System.Windows.Forms.Button()
        Me.btn4 = New System.Windows.Forms.Button()
        Me.btn9 = New System.Windows.Forms.Button()
        Me.btn8 = New System.Windows.Forms.Button()
        Me.btnclear = New System.Windows.Forms.Button()
        Me.btnequal = New System.Windows.Forms.Button()
        Me.btnplus = New System.Windows.Forms.Button()
        Me.btnminus = New System.Windows.Forms.Button()
        Me.btnmulti = New System.Windows.Forms.Button()
        Me.btndiv = New System.Windows.Forms.Button()
        Me.btnpoint = New System.Windows.Forms.Button()
        Me.btnnegative = New System.Windows.Forms.Button()
        Me.btnsqrt = New System.Windows.Forms.Button()
        Me.btninverse = New System.Windows.Forms.Button()
        Me.btnlog = New System.Windows.Forms.Button()
        Me.btnbacks = New System.Windows.Forms.Button()
        Me.btnce = New System.Windows.Forms.Button()
        Me.btnplu = New System.Windows.Forms.Button()
        Me.btnmin = New System.Windows.Forms.Button()
        Me.btnmc = New System.Windows.Forms.Button()
        Me.btnmr = New System.Windows.Forms.Button()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.btnSalir = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtdisplay
        '
        Me.txtdisplay.BackColor = System.Drawing.Color.White
        Me.txtdisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtdisplay.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdisplay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtdisplay.Location = New System.Drawing.Point(8, 16)
        Me.txtdisplay.MaxLength = 25
        Me.txtdisplay.Name = "txtdisplay"
        Me.txtdisplay.Size = New System.Drawing.Size(232, 22)
        Me.txtdisplay.TabIndex = 0
        Me.txtdisplay.Text = ""
        Me.txtdisplay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btn7
        '
        Me.btn7.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn7.ForeColor = System.Drawing.Color.Navy
        Me.btn7.Location = New System.Drawing.Point(48, 96)
        Me.btn7.Name = "btn7"
        Me.btn7.Size = New System.Drawing.Size(32, 32)
        Me.btn7.TabIndex = 1
        Me.btn7.Text = "7"
        '
        'btn0
        '
        Me.btn0.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn0.ForeColor = System.Drawing.Color.Navy
        Me.btn0.Location = New System.Drawing.Point(48, 216)
        Me.btn0.Name = "btn0"
        Me.btn0.Size = New System.Drawing.Size(32, 32)
        Me.btn0.TabIndex = 2
        Me.btn0.Text = "0"
        '
        'btn3
        '
        Me.btn3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn3.ForeColor = System.Drawing.Color.Navy
        Me.btn3.Location = New System.Drawing.Point(128, 176)
        Me.btn3.Name = "btn3"
        Me.btn3.Size = New System.Drawing.Size(32, 32)
        Me.btn3.TabIndex = 3
        Me.btn3.Text = "3"
        '
        'btn2
        '
        Me.btn2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn2.ForeColor = System.Drawing.Color.Navy
        Me.btn2.Location = New System.Drawing.Point(88, 176)
        Me.btn2.Name = "btn2"
        Me.btn2.Size = New System.Drawing.Size(32, 32)
        Me.btn2.TabIndex = 4
        Me.btn2.Text = "2"
        '
        'btn1
        '
        Me.btn1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn1.ForeColor = System.Drawing.Color.Navy
        Me.btn1.Location = New System.Drawing.Point(48, 176)
        Me.btn1.Name = "btn1"
        Me.btn1.Size = New System.Drawing.Size(32, 32)
        Me.btn1.TabIndex = 5
        Me.btn1.Text = "1"
        '
        'btn6
        '
        Me.btn6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn6.ForeColor = System.Drawing.Color.Navy
        Me.btn6.Location = New System.Drawing.Point(128, 136)
        Me.btn6.Name = "btn6"
        Me.btn6.Size = New System.Drawing.Size(32, 32)
        Me.btn6.TabIndex = 6
        Me.btn6.Text = "6"
        '
        'btn5
        '
        Me.btn5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn5.ForeColor = System.Drawing.Color.Navy
        Me.btn5.Location = New System.Drawing.Point(88, 136)
        Me.btn5.Name = "btn5"
        Me.btn5.Size = New System.Drawing.Size(32, 32)
        Me.btn5.TabIndex = 7
        Me.btn5.Text = "5"
        '
        'btn4
        '
        Me.btn4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn4.ForeColor = System.Drawing.Color.Navy
        Me.btn4.Location = New System.Drawing.Point(48, 136)
        Me.btn4.Name = "btn4"
        Me.btn4.Size = New System.Drawing.Size(32, 32)
        Me.btn4.TabIndex = 8
        Me.btn4.Text = "4"
        '
        'btn9
        '
        Me.btn9.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn9.ForeColor = System.Drawing.Color.Navy
        Me.btn9.Location = New System.Drawing.Point(128, 96)
        Me.btn9.Name = "btn9"
        Me.btn9.Size = New System.Drawing.Size(32, 32)
        Me.btn9.TabIndex = 9
        Me.btn9.Text = "9"
        '
        'btn8
        '
        Me.btn8.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn8.ForeColor = System.Drawing.Color.Navy
        Me.btn8.Location = New System.Drawing.Point(88, 96)
        Me.btn8.Name = "btn8"
        Me.btn8.Size = New System.Drawing.Size(32, 32)
        Me.btn8.TabIndex = 10
        Me.btn8.Text = "8"
        '
        'btnclear
        '
        Me.btnclear.BackColor = System.Drawing.SystemColors.Control
        Me.btnclear.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnclear.ForeColor = System.Drawing.Color.DarkRed
        Me.btnclear.Location = New System.Drawing.Point(168, 56)
        Me.btnclear.Name = "btnclear"
        Me.btnclear.Size = New System.Drawing.Size(72, 32)
        Me.btnclear.TabIndex = 11
        Me.btnclear.Text = "&C"
        '
        'btnequal
        '
        Me.btnequal.BackColor = System.Drawing.SystemColors.Control
        Me.btnequal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnequal.ForeColor = System.Drawing.Color.DarkRed
        Me.btnequal.Location = New System.Drawing.Point(208, 216)
        Me.btnequal.Name = "btnequal"
        Me.btnequal.Size = New System.Drawing.Size(32, 32)
        Me.btnequal.TabIndex = 12
        Me.btnequal.Text = "="
        '
        'btnplus
        '
        Me.btnplus.BackColor = System.Drawing.SystemColors.Control
        Me.btnplus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnplus.ForeColor = System.Drawing.Color.DarkRed
        Me.btnplus.Location = New System.Drawing.Point(168, 216)
        Me.btnplus.Name = "btnplus"
        Me.btnplus.Size = New System.Drawing.Size(32, 32)
        Me.btnplus.TabIndex = 13
        Me.btnplus.Text = "+"
        '
        'btnminus
        '
        Me.btnminus.BackColor = System.Drawing.SystemColors.Control
        Me.btnminus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnminus.ForeColor = System.Drawing.Color.DarkRed
        Me.btnminus.Location = New System.Drawing.Point(168, 176)
        Me.btnminus.Name = "btnminus"
        Me.btnminus.Size = New System.Drawing.Size(32, 32)
        Me.btnminus.TabIndex = 14
        Me.btnminus.Text = "-"
        '
        'btnmulti
        '
        Me.btnmulti.BackColor = System.Drawing.SystemColors.Control
        Me.btnmulti.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnmulti.ForeColor = System.Drawing.Color.DarkRed
        Me.btnmulti.Location = New System.Drawing.Point(168, 136)
        Me.btnmulti.Name = "btnmulti"
        Me.btnmulti.Size = New System.Drawing.Size(32, 32)
        Me.btnmulti.TabIndex = 15
        Me.btnmulti.Text = "*"
        '
        'btndiv
        '
        Me.btndiv.BackColor = System.Drawing.SystemColors.Control
        Me.btndiv.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btndiv.ForeColor = System.Drawing.Color.DarkRed
        Me.btndiv.Location = New System.Drawing.Point(168, 96)
        Me.btndiv.Name = "btndiv"
        Me.btndiv.Size = New System.Drawing.Size(32, 32)
        Me.btndiv.TabIndex = 16
        Me.btndiv.Text = "/"
        '
        'btnpoint
        '
        Me.btnpoint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnpoint.ForeColor = System.Drawing.Color.Navy
        Me.btnpoint.Location = New System.Drawing.Point(128, 216)
        Me.btnpoint.Name = "btnpoint"
        Me.btnpoint.Size = New System.Drawing.Size(32, 32)
        Me.btnpoint.TabIndex = 17
        Me.btnpoint.Text = "."
        '
        'btnnegative
        '
        Me.btnnegative.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnnegative.ForeColor = System.Drawing.Color.Navy
        Me.btnnegative.Location = New System.Drawing.Point(88, 216)
        Me.btnnegative.Name = "btnnegative"
        Me.btnnegative.Size = New System.Drawing.Size(32, 32)
        Me.btnnegative.TabIndex = 18
        Me.btnnegative.Text = "+/-"
        '
        'btnsqrt
        '
        Me.btnsqrt.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnsqrt.ForeColor = System.Drawing.Color.Navy
        Me.btnsqrt.Location = New System.Drawing.Point(208, 96)
        Me.btnsqrt.Name = "btnsqrt"
        Me.btnsqrt.Size = New System.Drawing.Size(32, 32)
        Me.btnsqrt.TabIndex = 19
        Me.btnsqrt.Text = "sqrt"
        '
        'btninverse
        '
        Me.btninverse.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btninverse.ForeColor = System.Drawing.Color.Navy
        Me.btninverse.Location = New System.Drawing.Point(208, 176)
        Me.btninverse.Name = "btninverse"
        Me.btninverse.Size = New System.Drawing.Size(32, 32)
        Me.btninverse.TabIndex = 20
        Me.btninverse.Text = "1/x"
        '
        'btnlog
        '
        Me.btnlog.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnlog.ForeColor = System.Drawing.Color.Navy
        Me.btnlog.Location = New System.Drawing.Point(208, 136)
        Me.btnlog.Name = "btnlog"
        Me.btnlog.Size = New System.Drawing.Size(32, 32)
        Me.btnlog.TabIndex = 21
        Me.btnlog.Text = "Log"
        '
        'btnbacks
        '
        Me.btnbacks.BackColor = System.Drawing.SystemColors.Control
        Me.btnbacks.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnbacks.ForeColor = System.Drawing.Color.DarkRed
        Me.btnbacks.Location = New System.Drawing.Point(8, 56)
        Me.btnbacks.Name = "btnbacks"
        Me.btnbacks.Size = New System.Drawing.Size(88, 32)
        Me.btnbacks.TabIndex = 22
        Me.btnbacks.Text = "Backspace"
        '
        'btnce
        '
        Me.btnce.BackColor = System.Drawing.SystemColors.Control
        Me.btnce.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnce.ForeColor = System.Drawing.Color.DarkRed
        Me.btnce.Location = New System.Drawing.Point(96, 56)
        Me.btnce.Name = "btnce"
        Me.btnce.Size = New System.Drawing.Size(72, 32)
        Me.btnce.TabIndex = 23
        Me.btnce.Text = "&CE"
        '
        'btnplu
        '
        Me.btnplu.BackColor = System.Drawing.SystemColors.Control
        Me.btnplu.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnplu.ForeColor = System.Drawing.Color.DarkRed
        Me.btnplu.Location = New System.Drawing.Point(8, 96)
        Me.btnplu.Name = "btnplu"
        Me.btnplu.Size = New System.Drawing.Size(32, 32)
        Me.btnplu.TabIndex = 27
        Me.btnplu.Text = "M+"
        '
        'btnmin
        '
        Me.btnmin.BackColor = System.Drawing.SystemColors.Control
        Me.btnmin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnmin.ForeColor = System.Drawing.Color.DarkRed
        Me.btnmin.Location = New System.Drawing.Point(8, 136)
        Me.btnmin.Name = "btnmin"
        Me.btnmin.Size = New System.Drawing.Size(32, 32)
        Me.btnmin.TabIndex = 26
        Me.btnmin.Text = "M-"
        '
        'btnmc
        '
        Me.btnmc.BackColor = System.Drawing.SystemColors.Control
        Me.btnmc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnmc.ForeColor = System.Drawing.Color.DarkRed
        Me.btnmc.Location = New System.Drawing.Point(8, 176)
        Me.btnmc.Name = "btnmc"
        Me.btnmc.Size = New System.Drawing.Size(32, 32)
        Me.btnmc.TabIndex = 25
        Me.btnmc.Text = "MC"
        '
        'btnmr
        '
        Me.btnmr.BackColor = System.Drawing.SystemColors.Control
        Me.btnmr.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnmr.ForeColor = System.Drawing.Color.DarkRed
        Me.btnmr.Location = New System.Drawing.Point(8, 216)
        Me.btnmr.Name = "btnmr"
        Me.btnmr.Size = New System.Drawing.Size(32, 32)
        Me.btnmr.TabIndex = 24
        Me.btnmr.Text = "MR"
        '
        'btnAceptar
        '
        Me.btnAceptar.Location = New System.Drawing.Point(32, 288)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(88, 24)
        Me.btnAceptar.TabIndex = 28
        Me.btnAceptar.Text = "Aceptar"
        '
        'btnSalir
        '
        Me.btnSalir.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSalir.Location = New System.Drawing.Point(128, 288)
        Me.btnSalir.Name = "btnSalir"
        Me.btnSalir.Size = New System.Drawing.Size(88, 24)
        Me.btnSalir.TabIndex = 29
        Me.btnSalir.Text = "Salir"
        '
        'Calculadora
        '
        Me.AcceptButton = Me.btnAceptar
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.CancelButton = Me.btnSalir
        Me.ClientSize = New System.Drawing.Size(248, 254)
        Me.Controls.Add(Me.btnSalir)
        Me.Controls.Add(Me.btnAceptar)
        Me.Controls.Add(Me.btnplu)
        Me.Controls.Add(Me.btnmin)
        Me.Controls.Add(Me.btnmc)
        Me.Controls.Add(Me.btnmr)
        Me.Controls.Add(Me.btnce)
        Me.Controls.Add(Me.btnbacks)
        Me.Controls.Add(Me.btnlog)
        Me.Controls.Add(Me.btninverse)
        Me.Controls.Add(Me.btnsqrt)
        Me.Controls.Add(Me.btnnegative)
        Me.Controls.Add(Me.btnpoint)
        Me.Controls.Add(Me.btndiv)
        Me.Controls.Add(Me.btnmulti)
        Me.Controls.Add(Me.btnminus)
        Me.Controls.Add(Me.btnplus)
        Me.Controls.Add(Me.btnequal)
        Me.Controls.Add(Me.btnclear)
        Me.Controls.Add(Me.btn8)
        Me.Controls.Add(Me.btn9)
        Me.Controls.Add(Me.btn4)
        Me.Controls.Add(Me.btn5)
        Me.Controls.Add(Me.btn6)
        Me.Controls.Add(Me.btn1)
        Me.Controls.Add(Me.btn2)
        Me.Controls.Add(Me.btn3)
        Me.Controls.Add(Me.btn0)
        Me.Controls.Add(Me.btn7)
        Me.Controls.Add(Me.txtdisplay)
        Me.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Calculadora"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Calculadora"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
