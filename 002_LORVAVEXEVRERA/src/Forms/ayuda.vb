' A lookup dialog that lists the rows of a DataTable matching a prefix typed into Filtro and hands
' back the row the user picks. The caller supplies the table through the constructor or DataSource
' and sets Campo1–Campo4, their Titulo captions and Filtro before showing the form. On Load the
' form filters into dtSOURCE, builds one grid column per configured field, sizes each column to
' its text and stretches the last column to fill the grid. Choosing a row stores it in SelectedRow
' and disposes the form, while Cancel leaves SelectedRow as Nothing.
Imports LORVAVEX.EVRERA.Components

Namespace Forms
Public Class ayuda

    Private dtDATOS As DataTable
    ''' <summary>
    ''' Filtered, sorted copy of dtDATOS that the grid binds to; built on Load so dtDATOS itself is
    ''' never changed.
    ''' </summary>
    Private dtSOURCE As DataTable
    Private cFILTRO As String = ""
    Private cCAPTION As String
    Private cTITULO1 As String = ""
    Private cTITULO2 As String = ""
    Private cTITULO3 As String = ""
    Private cTITULO4 As String = ""
    Private cCAMPO1 As String = ""
    Private cCAMPO2 As String = ""
    Private cCAMPO3 As String = ""
    Private cCAMPO4 As String = ""
    ''' <summary>
    ''' Time of the last mouse down on a cell editor, used to detect two clicks within the system
    ''' double-click time.
    ''' </summary>
    Private gridMouseDownTime As System.DateTime
    ''' <summary>
    ''' Count of column styles added by SetDataTableStyle_; the sizing methods loop over this count
    ''' rather than the table's column count.
    ''' </summary>
    Private nCOLUMNAS As Integer = 0
    ''' <summary>
    ''' Row exposed through SelectedRow; stays Nothing until Enter is handled on the grid and is
    ''' reset by Cancel.
    ''' </summary>
    Private _ROW As DataRow

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
    Public Sub New(ByVal Source As DataTable)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        dtDATOS = Source
        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Property Caption() As String
        Get
            Return cCAPTION
        End Get
        Set(ByVal Value As String)
            cCAPTION = Value
            Me.Text = cCAPTION
        End Set
    End Property

    Public ReadOnly Property SelectedRow() As DataRow
        Get
            Return _ROW
        End Get
    End Property
    Public Property DataSource() As DataTable
        Get
            Return dtDATOS
        End Get
        Set(ByVal Value As DataTable)
            dtDATOS = Value
        End Set
    End Property

    Public Property Filtro() As String
        Get
            Return cFILTRO
        End Get
        Set(ByVal Value As String)
            cFILTRO = Value
        End Set
    End Property

    Public Property Campo1() As String
        Get
            Return cCAMPO1
        End Get
        Set(ByVal Value As String)
            cCAMPO1 = Value
        End Set
    End Property
    Public Property Titulo1() As String
        Get
            Return cTITULO1
        End Get
        Set(ByVal Value As String)
            cTITULO1 = Value

        End Set
    End Property
    Public Property Campo2() As String
        Get
            Return cCAMPO2
        End Get
        Set(ByVal Value As String)
            cCAMPO2 = Value

        End Set
    End Property
    Public Property Titulo2() As String
        Get
            Return cTITULO2
        End Get
        Set(ByVal Value As String)
            cTITULO2 = Value

        End Set
    End Property
    Public Property Campo3() As String
        Get
            Return cCAMPO3
        End Get
        Set(ByVal Value As String)
            cCAMPO3 = Value

        End Set
    End Property
    Public Property Titulo3() As String
        Get
            Return cTITULO3
        End Get
        Set(ByVal Value As String)
            cTITULO3 = Value

        End Set
    End Property
    Public Property Campo4() As String
        Get
            Return cCAMPO4
        End Get
        Set(ByVal Value As String)
            cCAMPO4 = Value

        End Set
    End Property
    Public Property Titulo4() As String
        Get
            Return cTITULO4
        End Get
        Set(ByVal Value As String)
            cTITULO4 = Value

        End Set
    End Property

    Private Sub FilterDataTable_()
        Dim dr() As DataRow
        Dim row As DataRow
        Try
            dtSOURCE = New DataTable
            ' The type of Campo1's value in the first row picks the filter, so dtDATOS needs at
            ' least one row; an empty table throws here, the message is shown and dtSOURCE stays
            ' the empty table created above.
            If dtDATOS.Rows(0).Item(cCAMPO1).GetType.Equals(Type.GetType("System.String")) Then
                'Fill the table DATA sorted by cCAMPO1
                dr = dtDATOS.Select(cCAMPO1 & " LIKE '" & ayudaF4x.EscaparLike_(cFILTRO.Trim()) & "%'", cCAMPO1)

                ' Clone copies only the schema; ImportRow then adds copies of the selected rows in
                ' the sorted order Select returned.
                dtSOURCE = dtDATOS.Clone()

                For Each row In dr
                    dtSOURCE.ImportRow(row)
                Next

            Else

                ' For non-string key columns Filtro is ignored and only rows whose key is greater
                ' than zero are kept.
                dr = dtDATOS.Select(cCAMPO1 & " > 0", cCAMPO1)
                dtSOURCE = dtDATOS.Clone()
                For Each row In dr
                    dtSOURCE.ImportRow(row)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub ayuda_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            gridMouseDownTime = DateTime.MinValue
            ' The order matters: the style needs dtSOURCE's table name, the style must exist
            ' before binding, and fillLastColumn_ reads the widths AutoSizeTable sets.
            FilterDataTable_()
            SetDataTableStyle_()
            Me.ucrGrid.DataSource = dtSOURCE
            AutoSizeTable()
            fillLastColumn_()
            Me.btnSeleccionar.Focus()

        Catch Exc As Exception
            MessageBox.Show("ayuda_Load: " & Exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the cursor on the first column and highlights the whole row, then returns focus to the
    ''' select button.
    ''' </summary>
    Private Sub ucrGrid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucrGrid.CurrentCellChanged

        Dim r As DataGridCell
        r.RowNumber = Me.ucrGrid.CurrentRowIndex
        r.ColumnNumber = 0
        Me.ucrGrid.CurrentCell = r
        Me.ucrGrid.Select(r.RowNumber)
        Me.btnSeleccionar.Focus()
    End Sub
    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        _ROW = Nothing
        Me.Dispose(True)
    End Sub
    Private Sub btnSelecionar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSeleccionar.Click
        Me.ucrGrid.Focus()
        ' After focusing the grid, passes {ENTER} to Keysend.Sendkey; the chosen row is captured
        ' in ucrGrid_GridEnterPressed_.
        Call Keysend.Sendkey("{ENTER}", 0)


    End Sub
    Private Sub SetDataTableStyle_()
        Try
            ' The grid applies a table style only when its MappingName equals the bound table's
            ' TableName.
            Dim ts As New DataGridTableStyle
            Dim tb As DataGridTextBoxColumn
            ts.MappingName = dtSOURCE.TableName
            tb = New DataGridTextBoxColumn
            ' The Campo1 column is always added; columns 2–4 are added only when their field name
            ' is non-empty.
            tb.MappingName = cCAMPO1
            tb.HeaderText = cTITULO1
            ' Empty NullText shows DBNull values as blank cells.
            tb.NullText = ""
            AddHandler tb.TextBox.MouseDown, AddressOf TextBoxMouseDownHandler
            AddHandler tb.TextBox.DoubleClick, AddressOf TextBoxDoubleClickHandler
            ts.GridColumnStyles.Add(tb)
            nCOLUMNAS += 1
            If cCAMPO2 <> "" Then
                tb = New DataGridTextBoxColumn
                tb.MappingName = cCAMPO2
                tb.HeaderText = cTITULO2
                tb.NullText = ""
                AddHandler tb.TextBox.MouseDown, AddressOf TextBoxMouseDownHandler
                AddHandler tb.TextBox.DoubleClick, AddressOf TextBoxDoubleClickHandler
                ts.GridColumnStyles.Add(tb)
                nCOLUMNAS += 1
            End If
            If cCAMPO3 <> "" Then
                tb = New DataGridTextBoxColumn
                tb.MappingName = cCAMPO3
                tb.HeaderText = cTITULO3
                tb.NullText = ""
                AddHandler tb.TextBox.MouseDown, AddressOf TextBoxMouseDownHandler
                AddHandler tb.TextBox.DoubleClick, AddressOf TextBoxDoubleClickHandler
                ts.GridColumnStyles.Add(tb)
                nCOLUMNAS += 1
            End If
            If cCAMPO4 <> "" Then
                tb = New DataGridTextBoxColumn
                tb.MappingName = cCAMPO4
                tb.HeaderText = cTITULO4
                tb.NullText = ""
                AddHandler tb.TextBox.MouseDown, AddressOf TextBoxMouseDownHandler
                AddHandler tb.TextBox.DoubleClick, AddressOf TextBoxDoubleClickHandler
                ts.GridColumnStyles.Add(tb)
                nCOLUMNAS += 1
            End If

            ts.RowHeadersVisible = False
            ucrGrid.TableStyles.Clear()
            ucrGrid.TableStyles.Add(ts)

        Catch Exc As Exception
            MessageBox.Show(Exc.Message)
        End Try
    End Sub

    Private Sub fillLastColumn_()
        Dim _source As DataTable = Me.ucrGrid.DataSource
        Dim nDEFCHK, nACUMCHK, nWIDTH As Integer
        nDEFCHK = _source.Columns.Count

        nDEFCHK = nCOLUMNAS
        ' Width taken by the vertical scroll bar, if shown, plus a 4-pixel margin is removed from
        ' the usable width.
        nWIDTH = IIf(ucrGrid.VerticalScrollBarVisible, SystemInformation.VerticalScrollBarWidth, 0)

        Dim nGRIDWIDTH As Integer = ucrGrid.ClientSize.Width - nWIDTH - 4
        nACUMCHK = IIf(ucrGrid.TableStyles(0).RowHeadersVisible, ucrGrid.TableStyles(0).RowHeaderWidth, 0)
        Dim i As Integer = 0
        ' Sums every column except the last. Example: client width 400 with a 17-pixel scroll bar
        ' gives 379; first two of three columns at 100 and 150 give 250, so the last column
        ' becomes 129 wide. If the sum already reaches the usable width, the last column keeps its
        ' autosized width.
        While i < (nDEFCHK - 1)
            nACUMCHK += ucrGrid.TableStyles(0).GridColumnStyles(i).Width
            i += 1
        End While
        If nACUMCHK < nGRIDWIDTH Then
            ucrGrid.TableStyles(0).GridColumnStyles(nDEFCHK - 1).Width = (nGRIDWIDTH - nACUMCHK)
        End If
    End Sub

    Private Sub AutoSizeTable()
        Dim col_count As Integer
        Dim grid_width As Double
        Dim col As Integer
        grid_width = 0

        col_count = ucrGrid.DataSource.columns.count
        col_count = nCOLUMNAS
        ' The returned widths are summed into grid_width, which nothing else reads.
        For col = 0 To col_count - 1
            grid_width += AutoSizeCol(col)
        Next col
    End Sub
    Private Function AutoSizeCol(ByVal col As Integer) As Double
        Dim row As Integer
        Dim wid As Integer
        wid = 0
        Dim row_count As Integer = dtSOURCE.Rows.Count
        ' Cells are read from dtSOURCE by the style's MappingName, so column index col follows the
        ' style order, not the table's column order.
        Dim net_column_name As String = ucrGrid.TableStyles(0).GridColumnStyles(col).MappingName
        Dim gr As Graphics = Graphics.FromHwnd(ucrGrid.Handle)
        Dim sf As New StringFormat(StringFormat.GenericTypographic)
        ' Measuring uses the grid font, GenericTypographic format and a 500-pixel layout width,
        ' which makes longer text wrap instead of widening the column.
        Dim text_size As SizeF = gr.MeasureString(ucrGrid.TableStyles(0).GridColumnStyles(col).HeaderText, ucrGrid.Font, 500, sf)
        wid = text_size.Width
        For row = 0 To row_count - 1
            text_size = gr.MeasureString(dtSOURCE.Rows(row).Item(net_column_name).ToString, ucrGrid.Font, 500, sf)
            ' A cell wins only if wider than the current width, which already includes any
            ' padding; e.g. header 40, cells 62 then 70 give 72 (62+10) and keep 72.
            If text_size.Width > wid Then wid = text_size.Width + 10
        Next row
        sf.Dispose()
        gr.Dispose()
        With ucrGrid.TableStyles(0)
            .GridColumnStyles(col).Width = wid
        End With
        ' The returned value adds another 10 pixels beyond the width actually applied to the
        ' column.
        Return wid + 10
    End Function

    Private Sub TextBoxDoubleClickHandler(ByVal sender As Object, ByVal e As EventArgs)
        MessageBox.Show("TrueDoubleClick")
    End Sub

    Private Sub TextBoxMouseDownHandler(ByVal sender As Object, ByVal e As MouseEventArgs)

        ' Two mouse downs within SystemInformation.DoubleClickTime count as a double click;
        ' gridMouseDownTime starts at MinValue on Load, so the first click never matches.
        If DateTime.Now < gridMouseDownTime.AddMilliseconds(SystemInformation.DoubleClickTime) Then
            MessageBox.Show("GridDoubleClick")
        End If
        gridMouseDownTime = DateTime.Now
    End Sub

    Private Sub ucrGrid_GridEnterPressed_(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucrGrid.GridEnterPressed_
        ' Stores the grid's RowSelected before Dispose closes the form, so callers read it from
        ' SelectedRow afterwards.
        Me._ROW = ucrGrid.RowSelected
        Me.Dispose()
    End Sub
End Class
End Namespace
