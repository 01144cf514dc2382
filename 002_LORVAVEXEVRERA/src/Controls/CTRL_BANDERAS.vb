' A Windows Forms user control for creating, editing or viewing one CLS_MENSAJE reminder that is
' addressed to a user. The constructor used and its arguments decide the mode that Load sets up: a
' new record, an edit of record _ID, or a locked view with Next/Prev buttons. The recipient's user
' ID is kept in txtIniciales.Tag, which the lookup handlers fill and btnGrabar requires. Saving
' copies the fields into mAVISO, shifts the time and dates through SetHoraAviso_, and then calls
' Save or Update. Each way out raises an event to the host and then disposes the control.
Imports LORVAVEX.EVRERA.Classes

Namespace Controls
Public Class CTRL_BANDERAS

    ''' <summary>
    ''' 0 means a new record. A positive value names the stored record that ShowAviso_ loads, and it
    ''' is the only case in which btnBorrar deletes.
    ''' </summary>
    Dim _ID As Integer = 0
    ''' <summary>
    ''' The handlers below raise these three events and then dispose this control, so the host has
    ''' to do its work inside its handler.
    ''' </summary>
    Public Event RegresarClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event NextClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event PrevClick(ByVal sender As Object, ByVal e As System.EventArgs)

    Private mUSER As CLS_USUARIO
    Private mAVISO As CLS_MENSAJE
    Private dtAVISOS As DataTable
    ''' <summary>
    ''' Load fills this only in the two editable modes. The LostFocus lookups that query it are
    ''' skipped when bBLOQUEO is set, so the locked view never reads it.
    ''' </summary>
    Private dtUSUARIOS As DataTable
    ''' <summary>
    ''' Load sets this. btnGrabar uses it to choose between Update (True) and Save (False).
    ''' </summary>
    Private bEDITAR As Boolean = False
    Private bBLOQUEO As Boolean = False
    ''' <summary>
    ''' Set to False while a help dialog runs, so that a LostFocus raised when the dialog takes
    ''' focus skips its lookup and warning.
    ''' </summary>
    Private lContinua As Boolean = True
    ''' <summary>
    ''' Load reads firstRecord and lastRecord once, so the host must set them before the control
    ''' loads for them to disable Prev or Next.
    ''' </summary>
    Public firstRecord As Boolean = False
    Public lastRecord As Boolean = False

#Region "Constructor"

    ''' <summary>
    ''' Builds the new-record mode: _ID is 0 and mAVISO is an empty message.
    ''' </summary>
    Public Sub New(ByVal User As CLS_USUARIO)
        'Este llamado es exigido por el Diseñador de Windows Forms.
        InitializeComponent()

        mUSER = User

        mAVISO = New CLS_MENSAJE
        _ID = 0
    End Sub

    ''' <summary>
    ''' Bloqueo = True gives the locked view whatever the id is. mAVISO.Id is preset so the object
    ''' refers to that record even if ShowAviso_ finds nothing to replace it with.
    ''' </summary>
    Public Sub New(ByVal User As CLS_USUARIO, ByVal IdBandera As Integer, ByVal Bloqueo As Boolean)
        'Este llamado es exigido por el Diseñador de Windows Forms.
        InitializeComponent()
        mUSER = User
        _ID = IdBandera
        mAVISO = New CLS_MENSAJE
        mAVISO.Id = IdBandera
        bBLOQUEO = Bloqueo
    End Sub

#End Region

#Region "Load"

    Private Sub CTRL_BANDERAS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' There are three modes. With no lock and id 0 the form is blank. With no lock and id
            ' > 0 the record is loaded for editing. With the lock, everything is read-only.
            If Not bBLOQUEO And _ID = 0 Then
                dtUSUARIOS = EVRERA.Classes.CLS_USUARIO.GetAllUsuario_()
                btnBorrar.Enabled = False
                btnImprimir.Enabled = False
                btnTodo.Enabled = False
                cmbAviso.SelectedIndex = 0
                txtIniciales.Focus()
                bEDITAR = False
            ElseIf Not bBLOQUEO And _ID > 0 Then
                dtUSUARIOS = EVRERA.Classes.CLS_USUARIO.GetAllUsuario_()
                btnImprimir.Enabled = False
                btnTodo.Enabled = False
                ' ShowAviso_ loads the stored Hora, which is already the shifted warning time.
                ' Index 0 (no lead) is then selected, so saving again without touching the list
                ' keeps that time unchanged.
                ShowAviso_()
                cmbAviso.SelectedIndex = 0
                txtIniciales.Focus()
                bEDITAR = True
            Else
                btnGrabar.Enabled = False
                btnImprimir.Enabled = False
                btnTodo.Enabled = False
                txtIniciales.ReadOnly = True
                txtNombre.ReadOnly = True
                txtAsunto.ReadOnly = True
                txtUbicacion.ReadOnly = True
                dtpInicio.Enabled = False
                numHour.Enabled = False
                numMinute.Enabled = False
                txtMensaje.ReadOnly = True
                pnlNextPrev.Visible = True
                If firstRecord Then btnPrev.Enabled = False
                If lastRecord Then btnNext.Enabled = False
                ShowAviso_()
                ' Only display takes place here, because btnGrabar is disabled in this mode.
                cmbAviso.SelectedIndex = 1
            End If
        Catch ex As Exception
            MessageBox.Show("CTRL_BANDERAS_Load: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "KeyDown"

    Private Sub CTRL_BANDERAS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            RaiseEvent RegresarClick(sender, New System.EventArgs)
            Me.Dispose(True)
        End If
    End Sub

#End Region

#Region "Avisos"

    Private Sub btnGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGrabar.Click
        Try

            ' Tag holds the ID that a lookup found. An empty Tag or a Tag of 0 means no user was
            ' matched. A non-numeric Tag makes CInt throw, which the Catch reports.
            If String.IsNullOrEmpty(CStr(txtIniciales.Tag)) OrElse CInt(txtIniciales.Tag) = 0 Then
                MessageBox.Show("Usuario no registrado", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtIniciales.Focus()
                Exit Sub
            End If
            mAVISO.Destino = CInt(txtIniciales.Tag)
            mAVISO.NombreOrigen = txtNombre.Text
            mAVISO.Origen = mUSER.ID
            mAVISO.Sender = mUSER.Nombre
            mAVISO.TipoMsg = "A"
            mAVISO.Status = "N"
            mAVISO.Linea2 = txtAsunto.Text
            mAVISO.Linea3 = txtUbicacion.Text
            mAVISO.Linea1 = txtMensaje.Text
            mAVISO.FechaInicio = dtpInicio.Value
            ' Both dates start as the chosen day, and SetHoraAviso_ may move both of them back one
            ' day.
            mAVISO.FechaFin = dtpInicio.Value

            ' Year 1 is only a carrier for the hour and minute, because SetHoraAviso_ reads only
            ' its TimeOfDay.
            Dim time As New Date(1, 1, 1, CInt(numHour.Value), CInt(numMinute.Value), 0)
            ' This must run after FechaInicio and FechaFin are assigned above. It moves those
            ' dates itself, and assigning them afterwards would undo the shift.
            mAVISO.Hora = SetHoraAviso_(time)

            If Not bEDITAR Then
                mAVISO.Save()

                MessageBox.Show("Su recordatorio ha sido programado.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)

                btnRegresar.PerformClick()

            Else

                'Actualización
                mAVISO.Update()

                MessageBox.Show("Su recordatorio ha sido actualizado.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)

                btnRegresar.PerformClick()
            End If

        Catch ex As Exception
            MessageBox.Show("btnGrabar_Click:" & ex.Message)
        End Try
    End Sub

    Private Sub btnAyuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub btnBorrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBorrar.Click
        Try

            If MessageBox.Show("¿Desea borrar el recordatorio?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                ' In new-record mode _ID is 0, so confirming does nothing.
                If _ID > 0 Then

                    mAVISO.Delete()

                    MessageBox.Show(" Recordatorio borrado", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    RaiseEvent RegresarClick(Me, New System.EventArgs)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("btnBorrar_Click_ :" & ex.Message)
        End Try
    End Sub

    Private Sub btnImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImprimir.Click
    End Sub

    Private Sub btnTodo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTodo.Click
    End Sub

    Private Sub btnRegresar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegresar.Click
        RaiseEvent RegresarClick(sender, New System.EventArgs)
        Me.Dispose(True)
    End Sub

    Private Sub btnSiguiente_Click(ByVal sender As Object, ByVal e As EventArgs)
        If BindingContext(dtAVISOS).Position < dtAVISOS.Rows.Count - 1 Then
            Dim pos As System.Int32
            BindingContext(dtAVISOS).Position += 1
            pos = BindingContext(dtAVISOS).Position
        End If
    End Sub

    Private Sub btnAnterior_Click(ByVal sender As Object, ByVal e As EventArgs)
        If BindingContext(dtAVISOS).Position > 0 Then
            Dim Pos As System.Int32
            BindingContext(dtAVISOS).Position -= 1
            Pos = BindingContext(dtAVISOS).Position
        End If
    End Sub

#End Region

#Region "Funciones"

    ''' <summary>
    ''' Turns the meeting time into the time the warning fires, using the lead chosen in cmbAviso.
    ''' For indexes 0 to 3 the time of day moves, and both dates move back one day only when the
    ''' lead crosses midnight: 09:10 with "30
    ''' minutos" gives "08:40:00". For index 4 the time is kept and both dates are moved back one
    ''' day, with their time part cleared. Index 5 (the blank item) and -1 match no Case, so valor
    ''' keeps its zero default and the time comes back unchanged.
    ''' </summary>
    Private Function SetHoraAviso_(ByVal time As Date) As String
        Dim valor As System.TimeSpan
        ' Worked example: 00:20 with index 3 (1 hora) gives 00:20 − 1:00 = −00:40. That is
        ' negative, so 24 hours are added, the result is 23:40:00, and both dates go back one day.
        Select Case cmbAviso.SelectedIndex
            Case 0 ' * 0 minutos
                valor = New System.TimeSpan(0, 0, 0)
            Case 1 ' * 5 minutos
                valor = New System.TimeSpan(0, 5, 0)
            Case 2 ' * 30 minutos
                valor = New System.TimeSpan(0, 30, 0)
            Case 3 ' * 1 hora
                valor = New System.TimeSpan(1, 0, 0)
            Case 4 ' * 1 día
                valor = New System.TimeSpan(1, 0, 0, 0)
                ' .Date clears the time part before one day is subtracted. For example, 05/03
                ' 14:00 becomes 04/03 00:00.
                mAVISO.FechaInicio = mAVISO.FechaInicio.Date.Subtract(valor)
                mAVISO.FechaFin = mAVISO.FechaFin.Date.Subtract(valor)
                Return Format(time, "HH:mm:ss")
        End Select

        valor = time.TimeOfDay.Subtract(valor)
        ' A negative TimeSpan means the lead crossed midnight, so the result is wrapped into the
        ' previous day.
        If valor.Ticks < 0 Then
            valor = valor.Add(New System.TimeSpan(1, 0, 0, 0))
            mAVISO.FechaInicio = mAVISO.FechaInicio.AddDays(-1)
            mAVISO.FechaFin = mAVISO.FechaFin.AddDays(-1)
        End If
        ' "0#" pads each part to two digits, so 8 hours and 5 minutes give "08:05:00".
        Return Format(valor.Hours, "0#") & ":" & Format(valor.Minutes, "0#") & ":" & _
            Format(valor.Seconds, "0#")
    End Function

    Private Sub ShowAviso_()
        ' When the lookup returns Nothing, a message is shown and mAVISO stays the object built by
        ' the constructor.
        Dim encontrado As CLS_MENSAJE = CLS_MENSAJE.GetBanderasById_(_ID)

        If Not encontrado Is Nothing Then
            ' Later Save, Update and Delete calls act on this loaded object, not on the one the
            ' constructor created.
            mAVISO = encontrado

            txtIniciales.Text = mAVISO.ClaveDestino
            txtIniciales.Tag = mAVISO.Destino
            txtNombre.Text = mAVISO.NombreOrigen
            txtAsunto.Text = mAVISO.Linea2
            txtUbicacion.Text = mAVISO.Linea3
            dtpInicio.Value = mAVISO.FechaInicio
            ' Hora is stored as text. It is joined to the date so that CDate can parse it, and
            ' then the hour and minute are split out into the spinners.
            numHour.Value = CDate(mAVISO.FechaInicio.ToShortDateString & " " & mAVISO.Hora).Hour
            numMinute.Value = CDate(mAVISO.FechaInicio.ToShortDateString & " " & mAVISO.Hora).Minute
            txtMensaje.Text = mAVISO.Linea1

        Else
            MessageBox.Show("No hay avisos programados.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
#End Region

#Region "Ayudas"

    Private Sub ayudaUsuariosIniciales_()
        Try
            Dim drAYUDA As DataRow
            Dim dtDatos As DataTable = CLS_USUARIO.GetAllUsuario_()
            ' Opens the help lookup over all users, seeded with the typed initials. A returned row
            ' means the user picked one; Nothing leaves the fields as they were.
            drAYUDA = Funciones.ayudaF4x_(dtDatos, Me.txtIniciales.Text, "Ayuda usuarios", "INICPW", "Iniciales", "NOMBREPW", "Nombre", "", "", "", "")
            If Not drAYUDA Is Nothing Then

                txtIniciales.Text = CStr(drAYUDA("INICPW"))
                txtNombre.Text = CStr(drAYUDA("NOMBREPW"))
                ' The recipient's ID goes into Tag, where btnGrabar reads it.
                txtIniciales.Tag = drAYUDA.Item("ID")

            End If
        Catch ex As Exception
            MessageBox.Show("ayudaUsuarios_: " & ex.Message)
        End Try
    End Sub

    Private Sub ayudaUsuariosNombre_()
        Try
            Dim drAYUDA As DataRow
            Dim dtDatos As DataTable = CLS_USUARIO.GetAllUsuario_()
            ' This is the same lookup, seeded with the typed name and with the name and initials
            ' column pairs given in the other order.
            drAYUDA = Funciones.ayudaF4x_(dtDatos, Me.txtNombre.Text, "Ayuda usuarios", "NOMBREPW", "Nombre", "INICPW", "Iniciales", "", "", "", "")
            If Not drAYUDA Is Nothing Then

                txtIniciales.Text = CStr(drAYUDA("INICPW"))
                txtNombre.Text = CStr(drAYUDA("NOMBREPW"))
                txtIniciales.Tag = drAYUDA.Item("ID")

            End If
        Catch ex As Exception
            MessageBox.Show("ayudaUsuarios_: " & ex.Message)
        End Try
    End Sub

    Private Sub txtIniciales_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtIniciales.KeyDown
        If e.KeyCode = Keys.F4 Then
            ' lContinua is reset to True afterwards, so the LostFocus lookups resume once the
            ' dialog closes.
            lContinua = False
            ayudaUsuariosIniciales_()
            lContinua = True
        End If
    End Sub

    Private Sub txtIniciales_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIniciales.DoubleClick
        lContinua = False
        ayudaUsuariosIniciales_()
        lContinua = True
    End Sub

    Private Sub txtNombre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNombre.KeyDown
        If e.KeyCode = Keys.F4 Then
            lContinua = False
            ayudaUsuariosNombre_()
            lContinua = True
        End If
    End Sub

    Private Sub txtNombre_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.DoubleClick
        lContinua = False
        ayudaUsuariosNombre_()
        lContinua = True
    End Sub

    Private Sub txtIniciales_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIniciales.LostFocus
        Try

            If lContinua And Not bBLOQUEO Then
                If Not txtIniciales.Text.Trim = String.Empty Then

                    Dim drAYUDA As DataRow
                    Dim drdActual As DataRow()

                    ' Single quotes are doubled to escape them in the DataTable.Select filter. The
                    ' match on INICPW is exact, and if several rows match, the first one is used.
                    drdActual = dtUSUARIOS.Select("INICPW='" & txtIniciales.Text.Trim.Replace("'", "''") & "'")

                    If Not drdActual Is Nothing Then
                        If drdActual.Length > 0 Then

                            drAYUDA = drdActual(0)

                            txtNombre.Text = CStr(drAYUDA("NOMBREPW"))
                            txtIniciales.Tag = drAYUDA.Item("ID")

                        Else
                            ' Focus returns to the box so that the user can correct the entry.
                            MessageBox.Show("Usuario no registrado", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            txtIniciales.Focus()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("txtIniciales_LostFocus: " & ex.Message)
        End Try
    End Sub

    Private Sub txtNombre_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.LostFocus
        Try

            If lContinua And Not bBLOQUEO Then
                If Not txtNombre.Text.Trim = String.Empty Then

                    Dim drAYUDA As DataRow
                    Dim drdActual As DataRow()

                    ' The match is exact on the full name. When two users share a name, the first
                    ' row returned supplies the initials and the ID.
                    drdActual = dtUSUARIOS.Select("NOMBREPW='" & txtNombre.Text.Trim.Replace("'", "''") & "'")

                    If Not drdActual Is Nothing Then
                        If drdActual.Length > 0 Then

                            drAYUDA = drdActual(0)

                            txtIniciales.Text = CStr(drAYUDA("INICPW"))
                            txtIniciales.Tag = drAYUDA.Item("ID")

                        Else
                            MessageBox.Show("Usuario no registrado", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            txtNombre.Focus()
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            MessageBox.Show("txtNombre_LostFocus: " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Next"

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' The host is expected to show the neighbouring record. This control disposes itself
        ' straight after the event is raised.
        RaiseEvent NextClick(sender, New System.EventArgs)
        Me.Dispose(True)
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        RaiseEvent PrevClick(sender, New System.EventArgs)
        Me.Dispose(True)
    End Sub

#End Region

#Region "Paint"

    Private Sub pnlDatos_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlDatos.Paint

    End Sub

#End Region

End Class
End Namespace
