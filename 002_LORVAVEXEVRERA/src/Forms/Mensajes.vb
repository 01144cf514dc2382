' Works as a small centred menu form for two areas, messages and flags, switching panels and
' hosting user controls inside itself. A constructor stores the user, an optional mode letter and
' an optional id. On load, mode "M" clicks through to reading messages and "A" clicks through to
' the flag view. Each area button widens the form to show one panel, and each second-level button
' adds a CTRL_MENSAJES, CTRL_BANDERAS or CTRL_LISTA at (8,136). Every added control's
' RegresarClick goes to btnRegresar_Click, which re-enables buttons and shrinks the form. Escape
' either disposes the form or closes the hosted control.
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.Controls
Namespace Forms
Public Class Mensajes
    Public Event FormClosed()
    Private mUSUARIO As CLS_USUARIO
    Private Structure MENSAJE
        Public TipoMsg As String
        Public TipoUsr As String
    End Structure
    Private bContinua As Boolean = True
    ''' <summary>
    ''' Mode letter: "M" or "A" drives the automatic navigation in Mensajes_Load and picks the
    ''' CTRL_BANDERAS constructor in btnAviso_Click. It is cleared on every return, so later clicks
    ''' behave as in normal mode.
    ''' </summary>
    Private cTIPO As String = String.Empty
    ''' <summary>
    ''' Flag id passed to CTRL_BANDERAS only when cTIPO is "A".
    ''' </summary>
    Private nID As Int32 = 0
    ''' <summary>
    ''' Raised when a messages or flag view opens (reading, btnAviso, a selected list entry) and
    ''' lowered on every shared return.
    ''' </summary>
    Private nESTADO As Int32 = 0
    ''' <summary>
    ''' Without a user argument, a new empty CLS_USUARIO is created instead.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mUSUARIO = New CLS_USUARIO
        ' Centres on the working area using the designer's client size, before the size is forced
        ' to 216 by 180; for example, an area 1920 wide and a client 200 wide give X = (1920 -
        ' 200) \ 2 = 860.
        Dim p As New Point
        p.X = (Screen.PrimaryScreen.WorkingArea.Width - Me.ClientSize.Width) \ 2
        p.Y = (Screen.PrimaryScreen.WorkingArea.Height - Me.ClientSize.Height) \ 2
        Me.Location = p
        Me.Height = 180
        Me.Width = 216
    End Sub
    Public Sub New(ByVal mUSR As CLS_USUARIO)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mUSUARIO = mUSR
        Dim p As New Point
        p.X = (Screen.PrimaryScreen.WorkingArea.Width - Me.ClientSize.Width) \ 2
        p.Y = (Screen.PrimaryScreen.WorkingArea.Height - Me.ClientSize.Height) \ 2
        Me.Location = p
        Me.Height = 180
        Me.Width = 216
    End Sub
    Public Sub New(ByVal mUSR As CLS_USUARIO, ByVal Tipo As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mUSUARIO = mUSR
        cTIPO = Tipo
        Dim p As New Point
        p.X = (Screen.PrimaryScreen.WorkingArea.Width - Me.ClientSize.Width) \ 2
        p.Y = (Screen.PrimaryScreen.WorkingArea.Height - Me.ClientSize.Height) \ 2
        Me.Location = p
        Me.Height = 180
        Me.Width = 216
    End Sub
    ''' <summary>
    ''' With Tipo "A" and an id, the load handler opens the flag view for that id straight away.
    ''' </summary>
    Public Sub New(ByVal mUSR As CLS_USUARIO, ByVal Tipo As String, ByVal IdBandera As Int32)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mUSUARIO = mUSR
        cTIPO = Tipo
        nID = IdBandera
        Dim p As New Point
        p.X = (Screen.PrimaryScreen.WorkingArea.Width - Me.ClientSize.Width) \ 2
        p.Y = (Screen.PrimaryScreen.WorkingArea.Height - Me.ClientSize.Height) \ 2
        Me.Location = p
        Me.Height = 180
        Me.Width = 216
    End Sub
    Private Sub Mensajes_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Try

            ' The order matters: the area button first shows its panel and disables the first
            ' column, then the second click opens the hosted view inside it.
            If cTIPO = "M" Then

                btnMensajes.PerformClick()
                btnLeer.PerformClick()

            ElseIf cTIPO = "A" Then

                btnBandera.PerformClick()
                btnAviso.PerformClick()

            End If

        Catch ex As Exception

            ' Any failure in the automatic navigation is only shown to the user, and the form
            ' still loads.
            MessageBox.Show(ex.Message)

        End Try

    End Sub
    Private Sub Mensajes_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            processEscKey(e)
        End If
    End Sub

    ''' <summary>
    ''' Disables the first-column buttons so only the panel's buttons act. Widening from 216 to 440
    ''' reveals the panel placed at (232,8), to the right of the first column.
    ''' </summary>
    Private Sub btnMensajes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMensajes.Click

        Dim btMsg As Button = CType(sender, Button)
        Dim loc As New Point(232, 8)
        btnMensajes.Enabled = False
        btnBandera.Enabled = False
        btnComentario.Enabled = False
        btnCancelar.Enabled = False
        pnlMensajes.Visible = True
        pnlBanderas.Visible = False
        pnlMensajes.Location = loc
        Me.Width = 440

    End Sub

    Private Sub btnBandera_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBandera.Click

        Dim btMsg As Button = CType(sender, Button)
        Dim loc As New Point(232, 8)
        btnMensajes.Enabled = False
        btnBandera.Enabled = False
        btnComentario.Enabled = False
        btnCancelar.Enabled = False
        pnlMensajes.Visible = False
        pnlBanderas.Visible = True
        pnlBanderas.Location = loc
        Me.Width = 440

    End Sub
    Private Sub btnRegresar1_Click(ByVal sender As Object, ByVal e As EventArgs)

        btnMensajes.Enabled = True
        btnCancelar.Enabled = True
        Me.Width = 216

    End Sub
    ''' <summary>
    ''' Serves the back button of both panels.
    ''' </summary>
    Private Sub btnRegresar2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRegresar4.Click, btnRegresar2.Click
        returnToFirstScreen()
    End Sub

    ''' <summary>
    ''' Disables the panel's buttons while the control is hosted, so a second control cannot be
    ''' stacked on top. This view passes True and is 22 pixels taller than the reading view, which
    ''' passes False.
    ''' </summary>
    Private Sub btnEscribir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEscribir.Click

        Dim ctMSG As CTRL_MENSAJES
        Dim loc As New Point(8, 136)
        btnEscribir.Enabled = False
        btnLeer.Enabled = False
        btnRegresar2.Enabled = False
        ctMSG = New CTRL_MENSAJES(mUSUARIO, True)
        ctMSG.Location = loc
        AddHandler ctMSG.RegresarClick, AddressOf Me.btnRegresar_Click
        Me.Controls.Add(ctMSG)
        ctMSG.BringToFront()
        Me.Height = 470
        Me.Width = 664

    End Sub

    Private Sub btnLeer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLeer.Click

        Dim ctMSG As CTRL_MENSAJES
        Dim loc As New Point(8, 136)
        ' Queries the user's messages first; the view opens only if at least one row comes back,
        ' otherwise only an information box appears and no state changes.
        Dim dtMSG As DataTable = CLS_MENSAJE.GetAllMessageByUser_(mUSUARIO.ID)
        If dtMSG.Rows.Count > 0 Then
            nESTADO += 1
            btnEscribir.Enabled = False
            btnLeer.Enabled = False
            btnRegresar2.Enabled = False
            ctMSG = New CTRL_MENSAJES(mUSUARIO, False)
            ctMSG.Location = loc
            AddHandler ctMSG.RegresarClick, AddressOf Me.btnRegresar_Click
            Me.Controls.Add(ctMSG)
            ctMSG.BringToFront()
            Me.Height = 448
            Me.Width = 664
        Else
            MessageBox.Show("No hay mensajes para usted.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub
    Private Sub btnAviso_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAviso.Click

        Dim ctAvisos As CTRL_BANDERAS = Nothing
        Dim loc As New Point(8, 136)

        nESTADO += 1
        btnAviso.Enabled = False
        btnEditar.Enabled = False
        btnRegresar4.Enabled = False
        btnReport.Enabled = False
        ' An empty mode gives the user-only constructor, while mode "A" passes the stored id with
        ' True.
        If cTIPO = "" Then
            ctAvisos = New CTRL_BANDERAS(mUSUARIO)
        ElseIf cTIPO = "A" Then
            ctAvisos = New CTRL_BANDERAS(mUSUARIO, nID, True)
        End If
        ctAvisos.Location = loc
        AddHandler ctAvisos.RegresarClick, AddressOf Me.btnRegresar_Click
        Me.Controls.Add(ctAvisos)
        ctAvisos.BringToFront()
        Me.Height = 448
        Me.Width = 664

    End Sub
    ''' <summary>
    ''' Lists with kind 0; btnReport uses kind 1. A selection in the list goes to
    ''' ShowSelectedBandera_.
    ''' </summary>
    Private Sub btnEditar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEditar.Click

        Dim ctAvisos As CTRL_LISTA
        Dim loc As New Point(8, 136)

        btnAviso.Enabled = False
        btnEditar.Enabled = False
        btnRegresar4.Enabled = False
        btnReport.Enabled = False
        ctAvisos = New CTRL_LISTA(mUSUARIO, 0)
        ctAvisos.Location = loc
        AddHandler ctAvisos.RegresarClick, AddressOf Me.btnRegresar_Click
        AddHandler ctAvisos.SelectedClicked, AddressOf Me.ShowSelectedBandera_
        Me.Controls.Add(ctAvisos)
        ctAvisos.BringToFront()
        Me.Height = 448
        Me.Width = 664

    End Sub

    ''' <summary>
    ''' Shared return for every hosted control and for Escape. It re-enables the buttons of both
    ''' panels whatever was open, stops tmrConfirma, clears the mode and resizes to 440 by 168,
    ''' which shows the first column and the panel again.
    ''' </summary>
    Private Sub btnRegresar_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try
            btnEscribir.Enabled = True
            btnLeer.Enabled = True
            btnRegresar2.Enabled = True

            btnAviso.Enabled = True
            btnEditar.Enabled = True
            btnRegresar4.Enabled = True
            btnReport.Enabled = True

            tmrConfirma.Enabled = False
            cTIPO = String.Empty
            nESTADO += -1
            Me.Height = 168
            Me.Width = 440

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnCancelar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancelar.Click
        ' Disposing closes the form.
        Me.Dispose(True)
    End Sub
    Private Sub ShowSelectedBandera_(ByVal sender As Object, ByVal e As EventArgs)
        ' This local shadows the field, so the stored nID is left unchanged.
        Dim nID As Int32
        Dim ctAvisos As CTRL_BANDERAS
        Dim loc As New Point(8, 136)
        Try

            ' sender is late-bound, so SelectedValue is read from the list control at run time and
            ' converted to an integer.
            nID = sender.SelectedValue
            nESTADO += 1
            btnAviso.Enabled = False
            btnEditar.Enabled = False
            btnRegresar4.Enabled = False
            btnReport.Enabled = False
            ' Passes False, unlike the mode "A" path, which passes True.
            ctAvisos = New CTRL_BANDERAS(mUSUARIO, nID, False)
            ctAvisos.Location = loc
            AddHandler ctAvisos.RegresarClick, AddressOf Me.btnRegresar_Click
            Me.Controls.Add(ctAvisos)
            ctAvisos.BringToFront()
            Me.Height = 448
            Me.Width = 664

        Catch ex As Exception

            ' Prefixes the message with the method name.
            MessageBox.Show("ShowSelectedBandera_: " + ex.Message)

        End Try

    End Sub

    Private Sub btnReport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReport.Click

        Dim ctAvisos As CTRL_LISTA
        Dim loc As New Point(8, 136)

        btnAviso.Enabled = False
        btnEditar.Enabled = False
        btnRegresar4.Enabled = False
        btnReport.Enabled = False
        ctAvisos = New CTRL_LISTA(mUSUARIO, 1)
        ctAvisos.Location = loc
        AddHandler ctAvisos.RegresarClick, AddressOf Me.btnRegresar_Click
        AddHandler ctAvisos.SelectedClicked, AddressOf Me.ShowSelectedBandera_
        Me.Controls.Add(ctAvisos)
        ctAvisos.BringToFront()
        Me.Height = 448
        Me.Width = 664

    End Sub
    ''' <summary>
    ''' Narrowing to 216 hides the panel without changing its Visible flag.
    ''' </summary>
    Private Sub returnToFirstScreen()
        btnMensajes.Enabled = True
        btnBandera.Enabled = True
        btnCancelar.Enabled = True
        cTIPO = String.Empty
        Me.Width = 216
    End Sub
    Private Sub processEscKey(ByRef e As KeyEventArgs)

        ' An enabled btnCancelar means the first screen is active, so Escape closes the form.
        If (btnCancelar.Enabled) Then
            Me.Dispose()
        End If
        If (pnlMensajes.Visible Or pnlBanderas.Visible) Then
            Dim nCtr As Integer
            Dim cControl As String
            ' Scans the form's controls by full type name and disposes only the first hosted
            ' control found. For example, with a message view open, the first Escape removes it
            ' and returns to the panel, the second finds none and goes back to the first screen,
            ' and the third disposes the form.
            For nCtr = 1 To Me.Controls.Count
                cControl = Me.Controls(nCtr - 1).GetType.ToString
                If cControl = "LORVAVEX.EVRERA.Controls.CTRL_MENSAJES" Or cControl = "LORVAVEX.EVRERA.Controls.CTRL_BANDERAS" Or cControl = "LORVAVEX.EVRERA.Controls.CTRL_LISTA" Then
                    e.Handled = False
                    Me.Controls(nCtr - 1).Dispose()
                    btnRegresar_Click(Me, e)
                    Exit Sub
                End If
            Next
            ' Reached only when no hosted control was found.
            Call returnToFirstScreen()
        End If
    End Sub

    Private Sub pnlMensajes_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pnlMensajes.Paint
    End Sub
End Class
End Namespace
