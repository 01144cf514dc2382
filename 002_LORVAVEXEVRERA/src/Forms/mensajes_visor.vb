' Hosts a CTRL_BANDERAS control and reports back which navigation the user chose. After the form
' is disposed, the caller reads ReturnRequested and action. ReturnRequested True means go back,
' while False with action 1 or 2 means move to the next or previous record. firstRecord and
' lastRecord are copied into the hosted control during Load, so they must be set before the form
' is shown.
Imports LORVAVEX.EVRERA.Classes
Namespace Forms
Public Class mensajes_visor
    Inherits System.Windows.Forms.Form
    Private mUSUARIO As CLS_USUARIO
    Private nID As Integer
    ''' <summary>
    ''' Defaults to True, so any close that does not go through the Next or Prev handlers counts as
    ''' a return.
    ''' </summary>
    Public ReturnRequested As Boolean = True
    ''' <summary>
    ''' 1 means next and 2 means previous, as set by btnNext_Click and btnPrev_Click.
    ''' </summary>
    Public action As Integer = 1
    Public firstRecord As Boolean = False
    Public lastRecord As Boolean = False
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal Usuario As CLS_USUARIO, ByVal IdBandera As Integer)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        mUSUARIO = Usuario
        nID = IdBandera
    End Sub

    Private Sub mensajes_visor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ctrlBanderas As Controls.CTRL_BANDERAS
        Dim ptLoc As New Point(8, 8)
        Try
            ' Built at Load with the user and flag id given to the constructor; its navigation
            ' events are routed to this form's handlers below.
            ctrlBanderas = New Controls.CTRL_BANDERAS(mUSUARIO, nID, True)
            ctrlBanderas.Location = ptLoc
            ctrlBanderas.lastRecord = lastRecord
            ctrlBanderas.firstRecord = firstRecord
            AddHandler ctrlBanderas.RegresarClick, AddressOf btnRegresar_Click
            AddHandler ctrlBanderas.NextClick, AddressOf btnNext_Click
            AddHandler ctrlBanderas.PrevClick, AddressOf btnPrev_Click
            Me.Controls.Add(ctrlBanderas)
            ctrlBanderas.BringToFront()
        Catch ex As Exception
            MessageBox.Show("mensajes_visor_Load: " & ex.Message)
        End Try
    End Sub
    Private Sub mensajes_visor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            ReturnRequested = True
            ' Escape behaves like the Regresar button: it marks a return and disposes the form.
            Dispose()
        End If
    End Sub
    Private Sub mensajes_visor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

    End Sub
    Private Sub btnRegresar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ReturnRequested = True
        Dispose(True)
    End Sub
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ReturnRequested = False
        action = 1
        Dispose(True)
    End Sub
    Private Sub btnPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ReturnRequested = False
        action = 2
        Dispose(True)
    End Sub
End Class
End Namespace
