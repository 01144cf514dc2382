' Shows a small note window beside a given control and lets the user read, write and store a text
' note for that control. On Load it positions itself next to the control, loads every note row for
' the control's form from dbNOTA_NN into a DataSet, and looks up the row keyed by form name and
' control name plus index. btnGrabar_Click only adds or edits that row in memory. The Disposed
' handler is what sends pending changes to the database, so saving depends on the form being
' disposed. ExisteNota_ separately checks the database for a stored note without opening the
' window.
Namespace Forms
Public Class Nota
    Inherits System.Windows.Forms.Form

    Private _CONTROL As Windows.Forms.Control
    Private mUSUARIO As EVRERA.Classes.CLS_USUARIO
    ''' <summary>
    ''' Suffix appended to the control name to build the CONTROL key, so repeated controls such as
    ''' "txtNombre" with index "3" get a distinct key, "txtNombre3".
    ''' </summary>
    Private _INDICE As String = ""
    Private _MENSAJE As String = ""

    Private cForma As String
    Private cControl As String
    Private daNOTAS As DataAccess.CLS_DATA
    Private ds As DataSet
    ''' <summary>
    ''' Set by verifica_nota_ when a stored row was found; it decides whether btnGrabar_Click
    ''' inserts a new row or edits the existing one.
    ''' </summary>
    Private bExiste As Boolean = False

    Public Sub New(ByVal ctrl As Windows.Forms.Control)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _CONTROL = ctrl
        Me.ShowInTaskbar = False
    End Sub

    Public Sub New(ByVal ctrl As Windows.Forms.Control, ByVal xusr As EVRERA.Classes.CLS_USUARIO)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _CONTROL = ctrl
        mUSUARIO = xusr
        Me.ShowInTaskbar = False
    End Sub

    Public Sub New(ByVal ctrl As Windows.Forms.Control, ByVal xusr As EVRERA.Classes.CLS_USUARIO, ByVal idx As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _CONTROL = ctrl
        _INDICE = idx
        mUSUARIO = xusr
        Me.ShowInTaskbar = False
    End Sub

    Public Sub New(ByVal ctrl As Windows.Forms.Control, ByVal msg As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _CONTROL = ctrl
        ' Load later rewrites txtNota from _MENSAJE, so the stored copy is what actually survives
        ' into the shown text.
        txtNota.Text = msg
        _MENSAJE = msg
        Me.ShowInTaskbar = False
    End Sub

    Private Sub btnSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        ' Disposing, rather than only closing, triggers Nota_Disposed, which writes any pending
        ' changes.
        Dispose(True)
    End Sub

    Private Sub Nota_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim xpos As Integer
        Dim ypos As Integer
        Dim ptLoc As Point
        Dim xform As Form
        Dim dcKEY(1) As DataColumn

        xform = _CONTROL.FindForm
        xpos = xform.Location.X
        ypos = xform.Location.Y
        ptLoc = set_Start_Position_(_CONTROL)
        ptLoc.X = ptLoc.X + xpos
        ' Places the note half its own height above the control, plus 5 pixels. For example, form
        ' at (100,200), control offset (20,40) and height 300 give X = 120 and Y = 40 + (200 - 150
        ' + 5) = 95.
        ptLoc.Y = ptLoc.Y + ((ypos - Me.Height / 2) + 5)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = ptLoc
        daNOTAS = New DataAccess.CLS_DATA([GLOBAL].CONFIG.CONN_STRING_PASS)
        ds = New DataSet("HELP")

        ' Loads all notes for the whole form, so later lookups by control run against this
        ' in-memory table.
        daNOTAS.SetDataAdapter_("SELECT * FROM dbNOTA_NN WHERE FORMA='" & Replace(xform.Name, "'", "''") & "';")
        daNOTAS.DataAdapter.Fill(ds, "ELEMENTO")

        If ds.Tables.Count > 0 Then
            dcKEY(0) = ds.Tables("ELEMENTO").Columns("FORMA")
            dcKEY(1) = ds.Tables("ELEMENTO").Columns("CONTROL")
            ' A two-column key on FORMA and CONTROL is what lets Rows.Find take a two-value key
            ' array in verifica_nota_ and btnGrabar_Click.
            ds.Tables("ELEMENTO").PrimaryKey = dcKEY
        End If

        txtNota.Text = _MENSAJE
        cForma = _CONTROL.FindForm.Name
        cControl = _CONTROL.Name & _INDICE
        ' Runs after _MENSAJE is placed, so a stored description overrides any message passed to
        ' the constructor.
        verifica_nota_()
        If (Not mUSUARIO Is Nothing) Then
            If mUSUARIO.Nivel = 1 Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recursively adds each Location up the Parent chain until the parent's Name matches the
    ''' form's Name, giving an offset relative to the form. A control at (5,10) inside a panel at
    ''' (20,30) on the form yields (25,40).
    ''' </summary>
    Private Function set_Start_Position_(ByVal xcontrol As Control) As Point
        Dim ptSrc As Point
        ptSrc = New Point
        Try
            If xcontrol.Parent.Name = xcontrol.FindForm.Name Then
                ptSrc.X = xcontrol.Location.X
                ptSrc.Y = xcontrol.Location.Y
                Return ptSrc
            Else
                ptSrc = set_Start_Position_(xcontrol.Parent)
                ptSrc.X = ptSrc.X + xcontrol.Location.X
                ptSrc.Y = ptSrc.Y + xcontrol.Location.Y
            End If
            Return ptSrc
        Catch ex As Exception
            MessageBox.Show("set_Start_Position_ :" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Fills txtNota from the stored DESCRIPCION when a row matches this form and control;
    ''' otherwise the text is left unchanged.
    ''' </summary>
    Private Sub verifica_nota_()
        Dim drNOTA As DataRow
        Dim vlKey(1) As String
        Try
            vlKey(0) = _CONTROL.FindForm.Name.Trim()
            vlKey(1) = _CONTROL.Name.Trim() & _INDICE
            drNOTA = ds.Tables("ELEMENTO").Rows.Find(vlKey)
            If Not drNOTA Is Nothing Then
                txtNota.Text = CType(drNOTA("DESCRIPCION"), String)
                bExiste = True
            End If
        Catch ex As Exception
            MessageBox.Show("verifica_nota_ :" & ex.Message)
        End Try
    End Sub

    Private Sub btnGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGrabar.Click
        Dim drNOTA As DataRow
        Dim dsKEY(1) As String
        Try
            ' A new row is added with Added state; otherwise the existing row is edited in place,
            ' and either change is written later by Nota_Disposed.
            If bExiste = False Then
                drNOTA = ds.Tables("ELEMENTO").NewRow
                drNOTA("FORMA") = cForma
                drNOTA("CONTROL") = cControl
                drNOTA("DESCRIPCION") = txtNota.Text.Trim
                ds.Tables("ELEMENTO").Rows.Add(drNOTA)
            Else
                dsKEY(0) = cForma
                dsKEY(1) = cControl
                drNOTA = ds.Tables("ELEMENTO").Rows.Find(dsKEY)
                drNOTA("DESCRIPCION") = txtNota.Text.Trim
            End If
            txtNota.Focus()
            ' Disposing here is what triggers the database update in Nota_Disposed.
            Dispose(True)
        Catch ex As Exception
            MessageBox.Show("btnGrabar_Click :" & ex.Message)
        End Try
    End Sub

    Private Sub Nota_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        Try
            ' The adapter writes whatever rows changed since Fill. Closing with btnSalir after no
            ' save leaves nothing to send.
            daNOTAS.DataAdapter.Update(ds.Tables("ELEMENTO"))
            ds.Tables("elemento").AcceptChanges()
        Catch ex As Exception
            MessageBox.Show("Nota_Disposed :" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Queries one form and control pair directly and returns True only when a row exists with a
    ''' non-empty DESCRIPCION; any exception yields False.
    ''' </summary>
    Public Shared Function ExisteNota_(ByVal xControl As Windows.Forms.Control, ByVal xIndex As String) As Boolean
        Dim dsKEY(1) As String
        Dim cl As DataAccess.CLS_DATA
        Dim ds As DataSet

        Try
            dsKEY(0) = xControl.FindForm.Name.Trim()
            dsKEY(1) = xControl.Name.Trim() & xIndex

            cl = New DataAccess.CLS_DATA()
            cl.SetConnection_([GLOBAL].CONFIG.CONN_STRING_PASS)
            cl.SetDataAdapter_("SELECT * FROM dbNOTA_NN WHERE FORMA='" & Replace(dsKEY(0), "'", "''") & "' AND CONTROL='" & Replace(dsKEY(1), "'", "''") & "';")
            ds = New DataSet
            cl.DataAdapter.Fill(ds)
            If Not ds Is Nothing Then
                If ds.Tables(0).Rows.Count > 0 Then
                    If ds.Tables(0).Rows(0).Item("DESCRIPCION") <> String.Empty Then
                        Return True
                    End If
                End If
            End If
            Return False
        Catch ex As Exception
            Return False
        Finally
        End Try
    End Function


End Class
End Namespace
