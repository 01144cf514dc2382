' Shows a small help balloon beside a given control and lets users of level 1 edit and save its
' text. On load the form places itself from the control's offset within its form. It then reads
' the whole dbHELP_HH table into a DataSet keyed by form name and control name, and fills the text
' box from the matching row. The accept button writes the text back through the same data adapter,
' updating the row or inserting a new one. OnPaint clips the window to a rounded outline.
Option Explicit On
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Classes

Namespace Forms

Public Class AyudaF1

    Dim _MENSAJE As String
    Dim _CONTROL As Control
    Private mUSUARIO As CLS_USUARIO
    ''' <summary>
    ''' Appended to the control name to build the key, so one control can hold several help entries;
    ''' for example "txtCodigo" plus "2" looks up "txtCodigo2", while the empty default keeps the
    ''' plain name.
    ''' </summary>
    Private _INDICE As String = ""
    ''' <summary>
    ''' The adapter that fills ds in Load is reused by btnAceptar_Click to save, so both must stay
    ''' paired.
    ''' </summary>
    Dim daAYUDAS As CLS_DATA
    Dim ds As DataSet
#Region " Windows Form Designer generated code "

    Public Sub New(ByVal path As String, ByVal ctrl As Control)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _CONTROL = ctrl
        Me.ShowInTaskbar = False
    End Sub

    Public Sub New(ByVal path As String, ByVal ctrl As Control, ByVal xusr As CLS_USUARIO)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _CONTROL = ctrl
        mUSUARIO = xusr
        Me.ShowInTaskbar = False
    End Sub

    Public Sub New(ByVal path As String, ByVal ctrl As Control, ByVal idx As String, ByVal xusr As CLS_USUARIO)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _CONTROL = ctrl
        _INDICE = idx
        mUSUARIO = xusr
        Me.ShowInTaskbar = False
    End Sub

    ''' <summary>
    ''' A message set here is overwritten in Load whenever a stored help row exists for the control,
    ''' because verifica_ayuda_ runs after construction.
    ''' </summary>
    Public Sub New(ByVal ctrl As Control, ByVal msg As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _CONTROL = ctrl
        txtMensaje.Text = msg
        Me.ShowInTaskbar = False
    End Sub

#End Region
    Private Sub AyudaF1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Two elements (indexes 0 and 1), matching the two-string key passed to Rows.Find.
        Dim primarykey(1) As DataColumn
        Dim xPos, ptReference As System.Drawing.Point
        Dim Frm As Form = Me._CONTROL.FindForm

        Dim curX As Integer = Frm.Location.X
        Dim curY As Integer = Frm.Location.Y

        ' The offset is relative to the form and is shifted by the form's screen location. For a
        ' control at (10,5) inside a panel at (100,40), on a form at (200,100) with this window
        ' 120 high, X = 110+200 = 310 and Y = 45 + (100-60-20) = 65.
        xPos = Me.set_Start_Position_(_CONTROL)
        xPos.X = xPos.X + curX
        xPos.Y = xPos.Y + (curY - (Me.Height / 2) - 20)
        Me.StartPosition = FormStartPosition.Manual

        Me.Location = xPos
        daAYUDAS = New CLS_DATA([GLOBAL].CONFIG.CONN_STRING_PASS)
        ds = New DataSet("AYUDA")
        daAYUDAS.SetDataAdapter_("SELECT * FROM dbHELP_HH")
        daAYUDAS.DataAdapter.Fill(ds, "ELEMENTO")
        If ds.Tables.Count > 0 Then
            primarykey(0) = ds.Tables("ELEMENTO").Columns("FORMA")
            primarykey(1) = ds.Tables("ELEMENTO").Columns("CONTROL")
            ' Rows.Find throws without a primary key; the callers' Try blocks catch that, leaving
            ' the text unchanged.
            ds.Tables("ELEMENTO").PrimaryKey = primarykey
        End If
        verifica_ayuda_()

        ' Only Nivel 1 may edit; constructors without a user leave mUSUARIO as Nothing, so their
        ' help is read-only.
        If mUSUARIO IsNot Nothing Then
            If mUSUARIO.Nivel = 1 Then
                Me.txtMensaje.Focus()
            Else
                txtMensaje.ReadOnly = True
                txtMensaje.TabStop = False
                btnSalir.Focus()
            End If
        Else
            txtMensaje.ReadOnly = True
            txtMensaje.TabStop = False
            btnSalir.Focus()
        End If
    End Sub
    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        Dim dr As DataRow
        Dim xkey(1) As String
        Try
            If mUSUARIO IsNot Nothing Then
                If mUSUARIO.Nivel = 1 Then
                    xkey(0) = Me._CONTROL.FindForm.Name.Trim
                    xkey(1) = Me._CONTROL.Name.Trim & _INDICE
                    ' The lookup uses the same form-name and control-name-plus-index key as
                    ' verifica_ayuda_, so the edited text lands on the row that was displayed.
                    dr = ds.Tables("ELEMENTO").Rows.Find(xkey)
                    If dr IsNot Nothing Then
                        dr.Item("DESCRIPCION") = Me.txtMensaje.Text.Trim
                    Else
                        dr = ds.Tables("ELEMENTO").NewRow
                        dr.Item("FORMA") = Me._CONTROL.FindForm.Name.Trim
                        dr.Item("CONTROL") = Me._CONTROL.Name.Trim & _INDICE
                        dr.Item("DESCRIPCION") = Me.txtMensaje.Text.Trim
                        ds.Tables("ELEMENTO").Rows.Add(dr)
                    End If
                    ' Update sends the pending insert or change to the database, and AcceptChanges
                    ' then marks the rows unchanged so they are not sent again.
                    daAYUDAS.DataAdapter.Update(ds.Tables("ELEMENTO"))
                    ds.Tables("ELEMENTO").AcceptChanges()
                End If
            End If
            ' Reached only without an exception; on failure the message is shown and the form
            ' stays open with the edited text.
            Me.Dispose(True)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub btnSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        Me.Dispose(True)
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics
        Dim m_Graph As New System.Drawing.Drawing2D.GraphicsPath
        Dim m_Pen As New System.Drawing.Pen(Color.Black, 4)
        Try
            g = e.Graphics
            Dim PtOrigen, ptArriba1, pt2, ptDerecha1, ptCurva1, ptCurva2, ptCurva3, ptCurva4, pt5, pt6, pt7, pt8 As Point
            Dim Size1 As New Size(20, 20)
            ' The outline is a 300 by 50 box starting at (2,2), with 20 by 20 rectangles for the
            ' rounded corners, so it reaches about 322 by 72 pixels.
            PtOrigen = New Point(2, 2)
            ptArriba1 = New Point(PtOrigen.X + 300, PtOrigen.Y)
            ptDerecha1 = New Point(ptArriba1.X, PtOrigen.Y + 50)
            ptCurva1 = New Point(PtOrigen.X, ptDerecha1.Y)
            ptCurva2 = New Point(PtOrigen.X + (Size1.Width * 2), PtOrigen.Y + Size1.Height)
            ptCurva3 = New Point(PtOrigen.X + Size1.Width, PtOrigen.Y + (Size1.Height * 2))
            ptCurva4 = New Point(ptCurva3.X, ptCurva3.Y)
            pt5 = New Point(ptCurva4.X, ptCurva4.Y - Size1.Height)
            pt6 = New Point(pt5.X, pt5.Y)
            pt7 = New Point(pt6.X - Size1.Height / 2, pt6.Y)

            Dim rect1, rect3, rect5, rect7 As Rectangle
            rect1 = New Rectangle(PtOrigen, Size1)
            rect3 = New Rectangle(ptArriba1, Size1)
            rect5 = New Rectangle(ptDerecha1, Size1)
            rect7 = New Rectangle(ptCurva1, Size1)
            ' The arcs go bottom-left, top-left, top-right, bottom-right, and GraphicsPath joins
            ' consecutive arcs with straight edges to close the balloon.
            m_Graph.AddArc(rect7, 90, 90)
            m_Graph.AddArc(rect1, 180, 90)
            m_Graph.AddArc(rect3, 270, 90)

            m_Graph.AddArc(rect5, 0, 90)

            m_Graph.AddLine(ptCurva2, ptCurva3)
            m_Graph.AddLine(ptCurva4, pt5)
            m_Graph.AddLine(pt6, pt7)
            g.DrawPath(m_Pen, m_Graph)

            Dim oldRegion As Region = Me.Region
            ' The window is clipped to the path, so only the balloon shape is visible and
            ' clickable.
            Me.Region = New Region(m_Graph)
            ' The previous region is disposed only after the new one is assigned, so the form
            ' never holds a disposed region.
            If oldRegion IsNot Nothing Then oldRegion.Dispose()
            Me.BackColor = Color.LightGoldenrodYellow
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            m_Pen.Dispose()
            m_Graph.Dispose()
        End Try
    End Sub
    Private Sub Dibuja_mensaje_(ByVal g As Graphics)
        Dim Texto As String = ""
        Dim fnt As Font = New Font("Arial", 8.25)
        Dim pt As PointF() = New PointF(1) {}
        Dim r As SizeF
        Dim chrI, i, j As Integer
        Try
            r = g.MeasureString(Texto, fnt)
            chrI = _MENSAJE.Length / 41
            j = 0
            For i = 1 To chrI + 1
                chrI = IIf(_MENSAJE.Length > 41, 41, _MENSAJE.Length)
                Texto = Mid(_MENSAJE, 1, chrI)
                pt(i - 1) = New PointF(10, i * 10)

                g.DrawString(_MENSAJE.Substring(j, chrI), fnt, New SolidBrush(Color.Black), pt(i - 1))
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Sums Location offsets up the parent chain until it reaches a control whose parent has the
    ''' form's name. If anything throws, the function falls through and returns the default point
    ''' (0,0).
    ''' </summary>
    Private Function set_Start_Position_(ByVal xcontrol As Control) As Point
        Dim ptAsigna, xPos2 As Point
        Try
            If xcontrol.Parent.Name = xcontrol.FindForm.Name Then
                xPos2.X = xcontrol.Location.X
                xPos2.Y = xcontrol.Location.Y
                Return xPos2
            Else
                xPos2 = set_Start_Position_(xcontrol.Parent)
                xPos2.X = xPos2.X + xcontrol.Location.X
                xPos2.Y = xPos2.Y + xcontrol.Location.Y
                Return xPos2
            End If
        Catch ex As Exception
        End Try
    End Function
    Private Sub verifica_ayuda_()
        Dim dr As DataRow
        Dim xkey(1) As String
        Try
            xkey(0) = Me._CONTROL.FindForm.Name.Trim
            xkey(1) = Me._CONTROL.Name.Trim & _INDICE
            ' Tag keeps the row's ID; when no row matches, the text box keeps whatever the
            ' constructor put there.
            dr = ds.Tables("ELEMENTO").Rows.Find(xkey)
            If dr IsNot Nothing Then
                txtMensaje.Tag = dr.Item("ID")
                Me.txtMensaje.Text = dr.Item("DESCRIPCION")
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
