' Provides an internal messaging control that runs in one of two modes chosen at construction:
' composing a message to one or more users, or reading the current user's received messages one at
' a time. In compose mode, recipients typed as semicolon-separated initials or names are resolved
' into the parallel DestId, DestEmail and DestSendMail arrays, and btnGrabar_Click saves one copy
' of the message per resolved recipient, optionally emailing it. In read mode, SetBinding_ binds
' the user's messages to the fields, and a one-second timer marks the current message as read,
' sending a receipt to its sender when one was requested. Navigation and deletion re-arm that
' timer. Leaving the control raises RegresarClick and disposes it, which stops the timer.
Imports DevExpress.XtraEditors
Imports LORVAVEX.EVRERA.Classes

Namespace Controls
Public Class CTRL_MENSAJES

    ' Eventos
    Public Event RegresarClick(ByVal sender As Object, ByVal e As EventArgs)

    ' Objetos privados
    Private mUSER As CLS_USUARIO
    ''' <summary>
    ''' Single message object reused for every save, delete and status update; callers set Id or
    ''' Destino on it right before each operation, so its other fields may still hold values from an
    ''' earlier one.
    ''' </summary>
    Private mMENSAJE As CLS_MENSAJE

    ' Tablas privadas
    Private dtMENSAJES As DataTable

    ' Variables privadas
    Private bESCRIBIR As Boolean = True
    Private bContinua As Boolean = True
    ''' <summary>
    ''' Created only in read mode, so it stays Nothing while composing; the Disposed handler checks
    ''' for that.
    ''' </summary>
    Private tmrTimer As Timer

    Private sendMail As Integer

    ''' <summary>
    ''' Parallel arrays in which index k holds the k-th resolved recipient's ID, email address and
    ''' per-user email flag; they always keep one unused slot at the end, so each length is the
    ''' valid count plus one.
    ''' </summary>
    Private DestId As Integer()
    Private DestEmail As String()
    Private DestSendMail As String()

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(User As CLS_USUARIO)
        InitializeComponent()
        ' --- Inicialiar la clase del mensaje
        mUSER = User
        mMENSAJE = New CLS_MENSAJE
    End Sub

    ''' <summary>
    ''' Escribir False selects read mode, where the load handler binds the user's inbox instead of
    ''' preparing a new message.
    ''' </summary>
    Public Sub New(User As CLS_USUARIO, Escribir As Boolean)
        InitializeComponent()
        ' --- Inicialiar la clase del mensaje
        mUSER = User
        mMENSAJE = New CLS_MENSAJE
        bESCRIBIR = Escribir
    End Sub

    Private Sub CTRL_MENSAJES_Load(sender As System.Object, e As EventArgs) Handles MyBase.Load
        Try
            If bESCRIBIR Then
                txtNOMORI.Text = mUSER.Nombre
                txtSENDER.Text = mUSER.Nombre
                ' The tag carries the sender's user ID, which btnGrabar_Click converts to the
                ' message's Origen; the name fields only change displayed text.
                txtSENDER.Tag = mUSER.ID
                txtSENDER.ReadOnly = True
                ' Delete, print, select-all and the status panel apply to received messages, so
                ' they are switched off while composing.
                btnBorrar.Enabled = False
                btnImprimir.Enabled = False
                btnTodo.Enabled = False
                pnlEstatus.Visible = False
                lblFecha.Text = Now.ToLongDateString
                txtCVEDES.Focus()
            Else
                ' cicloConfirmacion_ turns the timer off on its first tick, and navigation or
                ' delete switch it back on, so each newly shown message is checked once about a
                ' second later.
                tmrTimer = New Timer
                AddHandler tmrTimer.Tick, AddressOf cicloConfirmacion_
                tmrTimer.Interval = 1000
                tmrTimer.Enabled = True
                ' Inactiva los botones
                btnGrabar.Enabled = False
                btnAyuda.Enabled = False
                btnImprimir.Enabled = False
                btnTodo.Enabled = False
                ' Pone el ID del usuario en mensajes
                txtCVEDES.Text = mUSER.Iniciales
                txtNOMDES.Text = mUSER.Nombre
                SetBinding_()
                txtCVEDES.ReadOnly = True
                txtNOMDES.ReadOnly = True
                txtNOMORI.ReadOnly = True
                txtSENDER.ReadOnly = True
                chkConfirma.Enabled = False
                chkEmail.Enabled = False
                txtMensaje.ReadOnly = True
                btnSiguiente.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show("CTRL_MENSAJES_Load: " & ex.Message)
        End Try
    End Sub

    Private Sub btnGrabar_Click(sender As System.Object, e As EventArgs) Handles btnGrabar.Click
        Dim count As Integer = 0
        Try
            ' Validar que especifique un destinatario
            If txtCVEDES.Text.Trim.Length = 0 Then
                MessageBox.Show("Debe especificar destinatario", "Aviso")
                txtCVEDES.Focus()
                Exit Sub
            End If

            ' processDestList also rebuilds the recipient arrays, so the arrays used below match
            ' the text at the moment of saving; a count of 0 means no entry resolved to a user.
            count = processDestList(txtCVEDES.Text.Trim)
            If count = 0 Then
                MessageBox.Show("Por favor revise la lista de destinatarios", "Aviso")
                txtCVEDES.Focus()
                Exit Sub
            End If

            ' Setear los valores del mensaje
            mMENSAJE.NombreOrigen = txtSENDER.Text
            ' Origen comes from the logged-in user's ID set at load, while Sender takes whatever
            ' name is in txtNOMORI, which the sender help can change.
            mMENSAJE.Origen = CType(txtSENDER.Tag, Integer)
            mMENSAJE.Sender = txtNOMORI.Text
            mMENSAJE.Hora = Now.ToShortTimeString
            ' Type "M" and status "N" mark a new message; cicloConfirmacion_ later treats "N" as
            ' unread and changes it to "O".
            mMENSAJE.TipoMsg = "M"
            mMENSAJE.Status = "N"
            mMENSAJE.Confirmacion = chkConfirma.Checked
            mMENSAJE.Linea1 = txtMensaje.Text

            ' Loops over the resolved recipients only, ignoring the spare last slot; the same
            ' mMENSAJE is saved once per recipient with only Destino changed, so with "AB;CD"
            ' resolved, count is 2 and Save runs for DestId(0) and DestId(1).
            For i As Integer = 1 To count
                mMENSAJE.Destino = DestId(i - 1)
                mMENSAJE.Save()
                ' Enviar el correo si se selecciono
                If chkEmail.Checked Or DestSendMail(i - 1) = 1 Then
                    SendMail_(mMENSAJE, DestEmail(i - 1))
                End If
            Next
            MessageBox.Show("Su mensaje ha sido enviado.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Performing the return click raises RegresarClick and disposes the control, so
            ' nothing else runs on it after this point.
            btnRegresar.PerformClick()
        Catch ex As Exception
            MessageBox.Show("btnGrabar_Click:" & ex.Message)
        End Try
    End Sub

    Private Sub btnAyuda_Click(sender As System.Object, e As EventArgs) Handles btnAyuda.Click
        ' bContinua is cleared around each help dialog and restored afterwards, the same pattern
        ' used around every help call in this control.
        bContinua = False
        ayudaSender_()
        bContinua = True
    End Sub

    Private Sub btnBorrar_Click(sender As System.Object, e As EventArgs) Handles btnBorrar.Click
        Try
            If dtMENSAJES.Rows.Count > 0 Then
                ' The binding position identifies the displayed row, which is then removed from
                ' both the database and the bound table so the fields move to a neighbouring row.
                Dim row As DataRow = dtMENSAJES.Rows(Me.BindingContext(dtMENSAJES).Position)
                mMENSAJE.Id = CType(row("ID"), Integer)
                mMENSAJE.Delete()
                dtMENSAJES.Rows.Remove(row)
                ' Re-arms the timer so the message that becomes current after the removal is
                ' checked and marked as read.
                tmrTimer.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show("btnBorrar_Click_ :" & ex.Message)
        End Try
    End Sub

    Private Sub btnImprimir_Click(sender As System.Object, e As EventArgs) Handles btnImprimir.Click

    End Sub

    Private Sub btnTodo_Click(sender As System.Object, e As EventArgs) Handles btnTodo.Click

    End Sub

    Private Sub btnRegresar_Click(sender As System.Object, e As EventArgs) Handles btnRegresar.Click
        returnToPrev(sender)
    End Sub

    Private Sub btnAnterior_Click(sender As System.Object, e As EventArgs) Handles btnAnterior.Click
        Dim resultado As Integer
        ' Moves only when not already on the first row; at position 0 the click does nothing.
        If Me.BindingContext(dtMENSAJES).Position > 0 Then
            Me.BindingContext(dtMENSAJES).Position -= 1
            resultado = Me.BindingContext(dtMENSAJES).Position
            If Not resultado < 0 Then
                ' Replaces the raw bound date with its long date form and re-arms the timer for
                ' the newly shown message.
                lblFecha.Text = CType(dtMENSAJES.Rows(Me.BindingContext(dtMENSAJES).Position)("MFHACAP77"), Date).ToLongDateString()
                tmrTimer.Enabled = True
            End If
        End If
    End Sub

    Private Sub btnSiguiente_Click(sender As System.Object, e As EventArgs) Handles btnSiguiente.Click
        Dim resultado As Integer
        ' The upper bound is the last row index, so with 3 rows the position can advance to 2 at
        ' most.
        If Me.BindingContext(dtMENSAJES).Position < (dtMENSAJES.Rows.Count - 1) Then
            Me.BindingContext(dtMENSAJES).Position += 1
            resultado = Me.BindingContext(dtMENSAJES).Position
            If Not resultado < 0 Then
                lblFecha.Text = CType(dtMENSAJES.Rows(Me.BindingContext(dtMENSAJES).Position)("MFHACAP77"), Date).ToLongDateString()
                tmrTimer.Enabled = True
            End If
        End If
    End Sub

    Private Sub txtCVEDES_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCVEDES.KeyDown
        ' F4 and double-click both open the help, but only in compose mode, which is detected by
        ' btnGrabar being enabled.
        If e.KeyCode = Keys.F4 Then
            bContinua = False
            If btnGrabar.Enabled Then ayudaIniciales_()
            bContinua = True
        End If
    End Sub

    Private Sub txtCVEDES_DoubleClick(sender As Object, e As EventArgs) Handles txtCVEDES.DoubleClick
        bContinua = False
        If btnGrabar.Enabled Then ayudaIniciales_()
        bContinua = True
    End Sub

    Private Sub txtNOMDES_KeyDown(sender As Object, e As KeyEventArgs) Handles txtNOMDES.KeyDown
        If e.KeyCode = Keys.F4 Then
            bContinua = False
            If btnGrabar.Enabled Then ayudaNombre_()
            bContinua = True
        End If
    End Sub

    Private Sub txtNOMDES_DoubleClick(sender As Object, e As EventArgs) Handles txtNOMDES.DoubleClick
        bContinua = False
        If btnGrabar.Enabled Then ayudaNombre_()
        bContinua = True
    End Sub

    Private Sub txtNOMORI_KeyDown(sender As Object, e As KeyEventArgs) Handles txtNOMORI.KeyDown
        If e.KeyCode = Keys.F4 Then
            bContinua = False
            If btnGrabar.Enabled Then ayudaSender_()
            bContinua = True
        End If
    End Sub

    Private Sub txtNOMORI_DoubleClick(sender As Object, e As EventArgs) Handles txtNOMORI.DoubleClick
        bContinua = False
        If btnGrabar.Enabled Then ayudaSender_()
        bContinua = True
    End Sub

    Private Sub ayudaIniciales_()
        Try
            ' Mostrar ayuda de cveusr
            Dim dtCVECON As DataTable = CLS_USUARIO.GetAllUsuario_
            ' Si se eligio un elemento de la forma de ayuda
            Dim muestraCVEDES As String = Funciones.ayudaMultiplex_(dtCVECON, txtCVEDES.Text.Trim, "Ayuda de destinatarios", "INICPW", "Iniciales", "NOMBREPW", "Nombre", "", "", "", "")

            ' An empty result means nothing was chosen and both recipient fields are cleared;
            ' otherwise the chosen initials replace the text and are resolved into names and the
            ' recipient arrays.
            If muestraCVEDES.Length > 0 Then
                txtCVEDES.Text = muestraCVEDES
                processDestList(txtCVEDES.Text.Trim)
            Else
                txtCVEDES.Text = ""
                txtNOMDES.Text = ""
            End If
        Catch ex As Exception
            MessageBox.Show("ayudaUsuarios_: " & ex.Message)
        End Try
    End Sub

    Private Sub ayudaNombre_()
        Try
            ' Mostrar ayuda de cveusr
            Dim dtCVECON As DataTable = CLS_USUARIO.GetAllUsuario_
            ' Si se eligio un elemento de la forma de ayuda
            Dim muestraCVEDES As String = Funciones.ayudaMultiplex_(dtCVECON, txtNOMDES.Text.Trim, "Ayuda de nombres de destinatarios ", "NOMBREPW", "Nombre", "INICPW", "Iniciales", "", "", "", "")
            ' Mirror of ayudaIniciales_: the help is keyed on NOMBREPW and the chosen names are
            ' resolved by processDestNameList, which writes the initials back into txtCVEDES.
            If muestraCVEDES.Length > 0 Then
                txtNOMDES.Text = muestraCVEDES
                processDestNameList(txtNOMDES.Text.Trim)
            Else
                txtCVEDES.Text = ""
                txtNOMDES.Text = ""
            End If
        Catch ex As Exception
            MessageBox.Show("ayudaUsuarios_: " & ex.Message)
        End Try
    End Sub

    Private Sub ayudaSender_()
        Try
            Dim muestraCVECON As String
            ' Mostrar ayuda de cveusr
            Dim dtCVECON As DataTable = CLS_USUARIO.GetAllUsuario_
            ' Si se eligio un elemento de la forma de ayuda
            Dim rowUser As DataRow = Funciones.ayudaF4x_(dtCVECON, txtNOMORI.Text.Trim, "Ayuda de remitentes", "NOMBREPW", "Nombre", "INICPW", "Iniciales", "", "", "", "")
            ' When nothing is chosen the field keeps its current text.
            If Not rowUser Is Nothing Then
                muestraCVECON = CStr(rowUser("NOMBREPW"))
                txtNOMORI.Text = muestraCVECON
            End If
        Catch ex As Exception
            MessageBox.Show("ayudaUsuarios_: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a read receipt for the current message once the reader agrees; it is addressed to
    ''' txtSENDER.Tag, which in read mode is bound to the row's MSENDER77 column.
    ''' </summary>
    Private Sub SendMailConfirm_()
        Try
            ' Preguntar si desea la confirmacion de lectura
            If MessageBox.Show("¿Desea confirmar recepción de correo?", "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' Preparar la variables
                mMENSAJE.Destino = CType(txtSENDER.Tag, Integer)
                mMENSAJE.NombreOrigen = mUSER.Nombre
                mMENSAJE.Origen = mUSER.ID
                mMENSAJE.Sender = mUSER.Nombre
                mMENSAJE.Hora = Date.Now.ToShortTimeString
                mMENSAJE.TipoMsg = "M"
                mMENSAJE.Status = "N"
                ' The receipt never asks for confirmation itself, so reading it does not prompt
                ' for another receipt.
                mMENSAJE.Confirmacion = False
                mMENSAJE.Linea1 = "Su mensaje fue leido por " & vbCrLf & "     " & mUSER.Nombre & vbCrLf & "el " & vbCrLf & "     " & Date.Now.ToShortDateString
                mMENSAJE.Save()
            End If
        Catch ex As Exception
            MessageBox.Show("ShowMensajes_: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the user's messages and binds the display fields to them; with no rows nothing is
    ''' bound and only the notice is shown.
    ''' </summary>
    Private Sub SetBinding_()
        ' --- Obtener todos los mensajes del usuario
        dtMENSAJES = CLS_MENSAJE.GetAllMessageByUser_(mUSER.ID)
        ' --- Asignar los atributos al binding
        If dtMENSAJES.Rows.Count > 0 Then
            ' txtNOMORI and txtSENDER both show MNOMORI77, while txtSENDER's Tag takes MSENDER77
            ' so a receipt can be addressed back to the original sender.
            txtNOMORI.DataBindings.Add("Text", dtMENSAJES, "MNOMORI77")
            txtSENDER.DataBindings.Add("Text", dtMENSAJES, "MNOMORI77")
            txtSENDER.DataBindings.Add("Tag", dtMENSAJES, "MSENDER77")
            chkConfirma.DataBindings.Add("Checked", dtMENSAJES, "MCONFIRM77")
            lblFecha.DataBindings.Add("Text", dtMENSAJES, "MFHACAP77")
            txtMensaje.DataBindings.Add("Text", dtMENSAJES, "MLINEA177")
            ' Replaces the raw bound date with its long date form for the first displayed row.
            lblFecha.Text = CType(dtMENSAJES.Rows(Me.BindingContext(dtMENSAJES).Position)("MFHACAP77"), Date).ToLongDateString()
        Else
            MessageBox.Show("No hay mensajes para usted.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Timer handler that processes the shown message once: if its status is "N" it optionally
    ''' sends a receipt, then stores "O" in the database and in the bound row.
    ''' </summary>
    Private Sub cicloConfirmacion_(sender As Object, e As EventArgs)
        Dim pos As Integer
        Dim status As String
        Dim requiereConf As Boolean

        ' Turning the timer off first stops further ticks while the Yes/No question is open, and
        ' means the check runs once per re-arm.
        tmrTimer.Enabled = False
        pos = Me.BindingContext(dtMENSAJES).Position
        ' A negative position means there is no current row, as with an empty message list.
        If Not pos < 0 Then
            ' Buscar si el mensaje actual esta pendiente de confirmar
            status = CStr(dtMENSAJES.Rows(pos)("MSTATUS77"))
            requiereConf = CBool(dtMENSAJES.Rows(pos)("MCONFIRM77"))
            If status = "N" Then
                ' Si requiere confirmación mandar el mensaje
                If requiereConf Then
                    SendMailConfirm_()
                End If
                ' Actualizar el status
                mMENSAJE.Id = CType(dtMENSAJES.Rows(pos)("ID"), Integer)
                mMENSAJE.Status = "O"
                mMENSAJE.UpdateStatus()
                ' The table is not reloaded, so updating the in-memory row is what keeps a
                ' revisited message from being treated as unread again.
                dtMENSAJES.Rows(pos)("MSTATUS77") = "O"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Flattens the message text and hands it with a header line to Funciones.SendMail, returning
    ''' its result, or -1 after showing the error.
    ''' </summary>
    Private Function SendMail_(mMSG As CLS_MENSAJE, eMailAddress As String) As Integer
        Try
            Dim str As String
            Dim NewMessage As String

            ' Sustituir caracteres de terminador de linea en el texto
            str = mMSG.Linea1
            ' Each CR becomes "#" and each LF is dropped, so "Hola\r\nAdios" is sent as
            ' "Hola#Adios".
            NewMessage = str.Replace(vbCr, "#")
            NewMessage = NewMessage.Replace(vbLf, "")

            ' enviando correo
            Dim SenderInfo As String = "Correo interno ORBITEL. De: " & mMSG.Sender & " Fecha: " & mMSG.Fecha.ToString

            Return Funciones.SendMail(SenderInfo, eMailAddress, NewMessage)
        Catch ex As Exception
            MessageBox.Show("CTRL_MENSAJES.SendMail_: " & ex.Message)
            Return -1
        End Try
    End Function

    Private Sub txtCVEDES_LostFocus(sender As Object, e As EventArgs) Handles txtCVEDES.LostFocus
        ' Resolves recipients only in compose mode; in read mode these fields are read-only and
        ' nothing is looked up.
        If Not btnGrabar.Enabled Then Exit Sub
        lblInfo.Text = ""
        Try
            If txtCVEDES.Text.Trim <> String.Empty Then
                processDestList(txtCVEDES.Text.Trim)
            End If
        Catch ex As Exception
            MessageBox.Show("txtCVEDES_LostFocus : " & ex.Message)
        End Try
    End Sub

    Private Sub txtNOMDES_LostFocus(sender As Object, e As EventArgs) Handles txtNOMDES.LostFocus
        If Not btnGrabar.Enabled Then Exit Sub
        lblInfo.Text = ""
        Try
            If txtNOMDES.Text.Trim <> String.Empty Then
                processDestNameList(txtNOMDES.Text.Trim)
            End If
        Catch ex As Exception
            MessageBox.Show($"txtNOMDES_LostFocus : {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Resolves semicolon-separated initials into users, rebuilding the recipient arrays and
    ''' writing the matching names, or "&lt;INVALIDO&gt;" for unknown entries, into txtNOMDES;
    ''' returns the number of valid users, or 0 after an error. For "AB;ZZ;CD" with only ZZ unknown,
    ''' count is 2, the arrays have length 3, and txtNOMDES lists AB's name, "&lt;INVALIDO&gt;" and
    ''' CD's name, each followed by a semicolon.
    ''' </summary>
    Private Function processDestList(sourceString As String) As Integer
        Dim stringArray As String()
        Dim cveList As String = ""
        Dim count As Integer = 0
        Dim i As Integer
        Dim user As CLS_USUARIO

        ' Every piece is looked up, including empty ones such as the part after a trailing
        ' semicolon.
        stringArray = sourceString.Split(";"c)
        ' Each array starts with one element so the first valid user can be stored before any
        ' resize.
        Me.DestId = New Integer(0) {}
        Me.DestEmail = New String(0) {}
        Me.DestSendMail = New String(0) {}

        Try

            Me.Cursor = Cursors.WaitCursor

            ' get each item
            For i = 1 To stringArray.Length
                user = CLS_USUARIO.GetUsuaurioByIniciales_(stringArray(i - 1).Trim())
                If user Is Nothing Then
                    cveList = cveList & "<INVALIDO>" & ";"
                    Continue For
                End If
                cveList = cveList & user.Nombre.Trim() & ";"
                count += 1
                DestId(count - 1) = user.ID
                DestEmail(count - 1) = user.Correo
                DestSendMail(count - 1) = user.UseEmail

                ' Grows each array to count+1 elements after storing, keeping one free slot for
                ' the next user; after the first valid user the length is 2.
                ReDim Preserve Me.DestId(count)
                ReDim Preserve Me.DestEmail(count)
                ReDim Preserve Me.DestSendMail(count)
            Next i

            Me.txtNOMDES.Text = cveList
            Return count


        Catch ex As Exception
            MessageBox.Show("Error en funcion processDestList:" & ex.Message, "Aviso")
            Return 0
        Finally
            ' The cursor is restored whether the loop finishes or fails.
            Me.Cursor = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Same procedure keyed on full names: users are looked up by name and their initials are
    ''' written into txtCVEDES, so after either function both fields and the arrays describe the
    ''' same list.
    ''' </summary>
    Private Function processDestNameList(sourceString As String) As Integer
        Dim stringArray As String()
        Dim cveList As String = ""
        Dim count As Integer = 0
        Dim i As Integer
        Dim user As CLS_USUARIO

        stringArray = sourceString.Split(";"c)
        Me.DestId = New Integer(0) {}
        Me.DestEmail = New String(0) {}
        Me.DestSendMail = New String(0) {}

        Try

            Me.Cursor = Cursors.WaitCursor

            ' get each item
            For i = 1 To stringArray.Length
                user = CLS_USUARIO.GetUserByName_(stringArray(i - 1).Trim())
                If user Is Nothing Then
                    cveList = cveList & "<INVALIDO>" & ";"
                    Continue For
                End If
                cveList = cveList & user.Iniciales.Trim() & ";"
                count += 1
                DestId(count - 1) = user.ID
                DestEmail(count - 1) = user.Correo
                DestSendMail(count - 1) = user.UseEmail

                ReDim Preserve Me.DestId(count)
                ReDim Preserve Me.DestEmail(count)
                ReDim Preserve Me.DestSendMail(count)
            Next i

            Me.txtCVEDES.Text = cveList
            Return count


        Catch ex As Exception
            MessageBox.Show("Error en funcion processDestNameList:" & ex.Message, "Aviso")
            Return 0
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Function


    ''' <summary>
    ''' Shows the F4 hint only while composing; the matching LostFocus handler clears it.
    ''' </summary>
    Private Sub txtCVEDES_GotFocus(sender As Object, e As EventArgs) Handles txtCVEDES.GotFocus
        If btnGrabar.Enabled Then
            lblInfo.Text = "Presione <F4> para obtener ayuda de destinatarios"
        End If
    End Sub

    Private Sub txtNOMDES_GotFocus(sender As Object, e As EventArgs) Handles txtNOMDES.GotFocus
        If btnGrabar.Enabled Then
            lblInfo.Text = "Presione <F4> para obtener ayuda de nombres de destinatarios"
        End If
    End Sub

    Private Sub txtNOMORI_GotFocus(sender As Object, e As EventArgs) Handles txtNOMORI.GotFocus
        If btnGrabar.Enabled Then
            lblInfo.Text = "Presione <F4> para obtener ayuda de remitentes"
        End If
    End Sub

    Private Sub txtNOMORI_LostFocus(sender As Object, e As EventArgs) Handles txtNOMORI.LostFocus
        ' Clears the hint in both modes, unlike the recipient fields, which skip their LostFocus
        ' work in read mode.
        lblInfo.Text = ""
    End Sub

    Private Sub CTRL_MENSAJES_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Salir del control con Escape
        If e.KeyCode = Keys.Escape Then returnToPrev(sender)
    End Sub

    Private Sub returnToPrev(sender As Object)
        ' Regresar a la pantalla anterior
        RaiseEvent RegresarClick(sender, New EventArgs)
        ' The control disposes itself right after notifying the host, which runs
        ' CTRL_MENSAJES_Disposed and stops the timer.
        Dispose(True)
    End Sub

    Private Sub CTRL_MENSAJES_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' The timer exists only in read mode; stopping it and detaching the handler keeps
        ' cicloConfirmacion_ from running once the control is gone.
        If tmrTimer IsNot Nothing Then
            tmrTimer.Enabled = False
            RemoveHandler tmrTimer.Tick, AddressOf cicloConfirmacion_
            tmrTimer.Dispose()
            tmrTimer = Nothing
        End If
    End Sub
End Class
End Namespace
