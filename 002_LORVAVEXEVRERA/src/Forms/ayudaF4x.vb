' Runs a lookup dialog over a DataTable. The caller supplies the table and up to four field names
' with headings. The load handler builds a grid style from them, sizes the columns and binds the
' table's default view. Typing in the filter box then narrows that view with LIKE patterns on one
' field at a time, and F4 moves the search to the next shown field. Enter, the select button or
' the grid's enter event looks the current row's first-column value up in Campo1, stores the first
' match for SelectedRow and disposes the form. Fields and headings must be set before the form
' loads, because the grid style and column count are built there.
Namespace Forms
Public Class ayudaF4x
    ''' <summary>
    ''' Table being searched; its DefaultView holds the Campo1 sort and the row filter built from
    ''' the text box, so the grid shows only matching rows.
    ''' </summary>
    Dim dtDATOS As DataTable
    ''' <summary>
    ''' Filled only by FilterDataTable_, as a clone of dtDATOS holding the rows it selects.
    ''' </summary>
    Dim dtSOURCE As DataTable
    Dim cFILTRO As String = ""
    Dim cCAPTION As String
    Dim cTITULO1 As String = ""
    Dim cTITULO2 As String = ""
    Dim cTITULO3 As String = ""
    Dim cTITULO4 As String = ""
    Dim cCAMPO1 As String = ""
    Dim cCAMPO2 As String = ""
    Dim cCAMPO3 As String = ""
    Dim cCAMPO4 As String = ""
    ''' <summary>
    ''' Slot i mirrors Campo(i+1) and aTITULOS slot i mirrors Titulo(i+1) as they are set; only
    ''' slots 0 to 3 are written, and F4 reads headings from aTITULOS by search index.
    ''' </summary>
    Dim aCAMPOS(4) As String
    Dim aTITULOS(4) As String
    Dim m_currentFilter As Integer
    Dim m_maxFilter As Integer
    ''' <summary>
    ''' Time of the last mouse-down on a cell's text box; reset to Date.MinValue on load so the
    ''' first click after load is never taken as the second of a pair.
    ''' </summary>
    Dim gridMouseDownTime As Date
    ''' <summary>
    ''' Number of grid columns built by SetDataTableStyle_: Campo1 plus each non-empty Campo2 to
    ''' Campo4; it bounds the F4 cycle and the sizing loops.
    ''' </summary>
    Dim nCOLUMNAS As Integer = 0
    ''' <summary>
    ''' Number of spaces in the filter text, which decides how many words the filter combines.
    ''' </summary>
    Dim contadore As Integer
    ''' <summary>
    ''' Escaped second to fourth words; a word keeps its old value when the text has fewer words,
    ''' but then the filter does not use it.
    ''' </summary>
    Dim Apalabra1 As String
    Dim Apalabra2 As String
    Dim Apalabra3 As String
    Dim Apalabra4 As String
    ''' <summary>
    ''' Row handed back through SelectedRow; Nothing after cancel or when the lookup finds no match.
    ''' </summary>
    Dim _row As DataRow
    ''' <summary>
    ''' One-based index of the searched field (1 = Campo1); it is 0 until the load handler ends, and
    ''' the filter treats 0 like 1.
    ''' </summary>
    Dim _campo_busqueda As Integer

    ''' <summary>
    ''' Without a table, DataSource must be set before the form loads; otherwise the load handler
    ''' fails on the null table and only shows the error.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        m_currentFilter = 0
        m_maxFilter = 0

    End Sub
    Public Sub New(ByVal Source As DataTable)

        InitializeComponent()
        dtDATOS = Source
        m_currentFilter = 0
        m_maxFilter = 0

    End Sub
    Public Property Caption() As String
        Get
            Return cCAPTION
        End Get
        Set(ByVal Value As String)
            cCAPTION = Value
            ' The form's title bar follows the caption at once.
            Me.Text = cCAPTION
        End Set
    End Property
    Public ReadOnly Property SelectedRow() As DataRow
        Get
            Return _row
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
            aCAMPOS(0) = Value
            ' Adds one for each non-empty assignment, so assigning the same field twice counts
            ' twice.
            m_maxFilter += IIf(Value <> String.Empty, 1, 0)
        End Set
    End Property
    Public Property Titulo1() As String
        Get
            Return cTITULO1
        End Get
        Set(ByVal Value As String)
            cTITULO1 = Value
            aTITULOS(0) = Value
        End Set
    End Property
    Public Property Campo2() As String
        Get
            Return cCAMPO2
        End Get
        Set(ByVal Value As String)
            cCAMPO2 = Value
            aCAMPOS(1) = Value
            m_maxFilter += IIf(Value <> String.Empty, 1, 0)
        End Set
    End Property
    Public Property Titulo2() As String
        Get
            Return cTITULO2
        End Get
        Set(ByVal Value As String)
            cTITULO2 = Value
            aTITULOS(1) = Value
        End Set
    End Property
    Public Property Campo3() As String
        Get
            Return cCAMPO3
        End Get
        Set(ByVal Value As String)
            cCAMPO3 = Value
            aCAMPOS(2) = Value
            m_maxFilter += IIf(Value <> String.Empty, 1, 0)
        End Set
    End Property
    Public Property Titulo3() As String
        Get
            Return cTITULO3
        End Get
        Set(ByVal Value As String)
            cTITULO3 = Value
            aTITULOS(2) = Value
        End Set
    End Property
    Public Property Campo4() As String
        Get
            Return cCAMPO4
        End Get
        Set(ByVal Value As String)
            cCAMPO4 = Value
            aCAMPOS(3) = Value
            m_maxFilter += IIf(Value <> String.Empty, 1, 0)
        End Set
    End Property
    Public Property Titulo4() As String
        Get
            Return cTITULO4
        End Get
        Set(ByVal Value As String)
            cTITULO4 = Value
            aTITULOS(3) = Value
        End Set
    End Property
    Private Sub ayuda_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            gridMouseDownTime = Date.MinValue
            ' Establece el estilo de datatable
            SetDataTableStyle_()
            ' The grid shows rows in Campo1 order, and the text filter later works on this same
            ' view.
            dtDATOS.DefaultView.Sort = cCAMPO1
            With ucrGrid
                .DataSource = dtDATOS
                .Expand(-1)
                .NavigateTo(0, dtDATOS.TableName)
                ' Header-click sorting is turned off, so the view keeps its Campo1 order.
                .AllowSorting = False
            End With
            ' Widths are measured first and the last column is stretched afterwards, because the
            ' stretch is computed from the measured widths.
            AutoSizeTable()
            fillLastColumn_()
            ' Asigna el puntero del ratón en el textbox, y le asigna el foco
            SetPositionFiltro_(cTITULO1)
            ' Setting the text raises TextChanged, so a non-empty preset Filtro already filters on
            ' Campo1 before the dialog shows; the caret is then placed at the end.
            txtFiltro.Text = cFILTRO.Trim
            txtFiltro.SelectionStart = Len(txtFiltro.Text.Trim)
            ' Se configura la variable primer campo de busqueda
            _campo_busqueda = 1
        Catch x As Exception
            MessageBox.Show("ayuda_Load: " & x.Message)
        End Try
    End Sub
    Private Sub txtFiltro_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFiltro.KeyDown
        If e.KeyCode = Keys.Return Then
            returnValueSelected_()
        ElseIf e.KeyCode = Keys.F4 Then
            ' Verifica si el contador es igual al maximo de columnas para no salirse de rango
            If _campo_busqueda + 1 > nCOLUMNAS Then
                ' With three columns, repeated F4 gives 1, 2, 3, then 1 again.
                _campo_busqueda = 1
            Else
                _campo_busqueda += 1
            End If
            ' The new field's heading relabels and repositions the box; clearing the text raises
            ' TextChanged, which drops the old filter if there was text.
            SetPositionFiltro_(aTITULOS(_campo_busqueda - 1) & "")
            txtFiltro.Text = ""
        End If
    End Sub
    Private Sub txtFiltro_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFiltro.TextChanged
        'Cuenta la cantidad de registros que coinciden con el filtro indicado
        Dim nCOUNT As Integer
        Dim cFILTER As String = ""
        Dim m_txt As String

        ' Words are the pieces between single spaces, so a double or trailing space yields an
        ' empty word, whose pattern '**' matches every non-null value.
        contadore = Contar_(txtFiltro.Text, " ")
        Dim Strings() As String = Split(txtFiltro.Text, " ")
        m_txt = EscaparLike_(Strings(0))
        ' Every word is stored again on each change, so pasted or edited text is followed too.
        If contadore >= 1 Then Apalabra2 = EscaparLike_(Strings(1))
        If contadore >= 2 Then Apalabra3 = EscaparLike_(Strings(2))
        If contadore >= 3 Then Apalabra4 = EscaparLike_(Strings(3))

        Dim m_name_campo As String

        ' Picks the field by the F4 index; any other value, including the 0 seen during load,
        ' falls back to Campo1.
        Select Case _campo_busqueda
            Case 1
                m_name_campo = cCAMPO1.Trim
            Case 2
                m_name_campo = cCAMPO2.Trim
            Case 3
                m_name_campo = cCAMPO3.Trim
            Case 4
                m_name_campo = cCAMPO4.Trim
            Case Else
                m_name_campo = cCAMPO1.Trim
        End Select

        ' Blank text leaves the filter empty, which shows every row.
        If Me.txtFiltro.Text.Trim = "" Then
            cFILTER = cFILTER & ""
        Else
            If contadore = 0 Then
                ' cFILTER is still empty here, so the trailing IIf appends nothing; the text "ab"
                ' with Campo1 NAME gives "(NAME LIKE '*ab*') ".
                cFILTER = "(" & m_name_campo & " LIKE '*" & m_txt & "*') " & _
                     IIf(cFILTER.Trim = String.Empty, cFILTER, " and " & cFILTER)
            ElseIf contadore = 1 Then
                ' Example: "ab cd" gives "(NAME LIKE '*ab*' and NAME LIKE '*cd*') ", so both words
                ' must appear somewhere in the field, in either order.
                cFILTER = "(" & m_name_campo & " LIKE '*" & m_txt & "*' and " & m_name_campo & " LIKE '*" & Apalabra2 & "*') " & _
                     IIf(cFILTER.Trim = String.Empty, cFILTER, " and " & cFILTER)
            ElseIf contadore = 2 Then
                cFILTER = "(" & m_name_campo & " LIKE '*" & m_txt & "*' and " & m_name_campo & " LIKE '*" & Apalabra2 & "*' and " & m_name_campo & " LIKE '*" & Apalabra3 & "*') " & _
                         IIf(cFILTER.Trim = String.Empty, cFILTER, " and " & cFILTER)
            ElseIf contadore = 3 Then
                cFILTER = "(" & m_name_campo & " LIKE '*" & m_txt & "*' and " & m_name_campo & " LIKE '*" & Apalabra2 & "*' and " & m_name_campo & " LIKE '*" & Apalabra3 & "*' and " & m_name_campo & " LIKE '*" & Apalabra4 & "*') " & _
                         IIf(cFILTER.Trim = String.Empty, cFILTER, " and " & cFILTER)
            End If
        End If

        dtDATOS.DefaultView.RowFilter = cFILTER
        nCOUNT = dtDATOS.DefaultView.Count

        ' Moving the grid to the first row fires its cell-change handler, which focuses the select
        ' button, so focus is handed back to the text box if it had it; the button stays enabled
        ' only while rows remain.
        If nCOUNT > 0 Then
            Dim enFiltro As Boolean = txtFiltro.Focused
            ucrGrid.CurrentRowIndex = 0
            ucrGrid.Select(0)
            If enFiltro Then txtFiltro.Focus()
            btnSeleccionar.Enabled = True
        Else
            btnSeleccionar.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Forces the current cell to column 0 and highlights the whole row, so returnValueSelected_
    ''' reads that row's Campo1 value; focus then goes to the select button.
    ''' </summary>
    Private Sub ucrGrid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucrGrid.CurrentCellChanged
        With Me.ucrGrid
            Dim nfilaactual As New DataGridCell
            nfilaactual.RowNumber = .CurrentRowIndex
            nfilaactual.ColumnNumber = 0
            .CurrentCell = nfilaactual
            .Select(nfilaactual.RowNumber)
        End With
        btnSeleccionar.Focus()
    End Sub
    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        ' Clearing _row before disposing makes SelectedRow report Nothing to the caller.
        _row = Nothing
        Me.Dispose(True)
    End Sub
    Private Sub btnSelecionar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSeleccionar.Click
        returnValueSelected_()
    End Sub
    ''' <summary>
    ''' Builds dtSOURCE as a clone of dtDATOS holding selected rows sorted by Campo1. A string
    ''' Campo1, judged by the first row's value, keeps rows starting with the escaped Filtro; any
    ''' other type keeps values above zero. An empty table fails at Rows(0), and the error is only
    ''' shown.
    ''' </summary>
    Private Sub FilterDataTable_()
        Try
            dtSOURCE = New DataTable
            Dim drSel() As DataRow
            'Verifica el tipo de datos que hay en el compo para saber filtrar la tabla dtDATOS
            Dim m_type As Type = dtDATOS.Rows(0).Item(cCAMPO1).GetType
            If m_type.Equals(Type.GetType("System.String")) Then
                ' Example: Campo1 NAME with Filtro " ab " gives the expression NAME LIKE 'ab%'.
                drSel = dtDATOS.Select(cCAMPO1 & " LIKE '" & EscaparLike_(cFILTRO.Trim) & "%'", cCAMPO1)
                dtSOURCE = dtDATOS.Clone
                Dim drRow As DataRow
                For Each drRow In drSel
                    dtSOURCE.ImportRow(drRow)
                Next
            Else
                drSel = dtDATOS.Select(cCAMPO1 & " > 0", cCAMPO1)
                dtSOURCE = dtDATOS.Clone
                Dim drRow As DataRow
                For Each drRow In drSel
                    dtSOURCE.ImportRow(drRow)
                Next
            End If

        Catch x As Exception
            MessageBox.Show(x.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds one style keyed to the table name, so the grid shows only the chosen fields in
    ''' Campo1-to-Campo4 order, with nulls shown as empty text; each added column raises nCOLUMNAS.
    ''' </summary>
    Private Sub SetDataTableStyle_()
        Try
            ' Crea el estilo especificando el nombre de la tabla:
            Dim aTablaStyle As New DataGridTableStyle()
            aTablaStyle.MappingName = dtDATOS.TableName
            ' Crea el estilo de columna:
            Dim gridCol1 As New DataGridTextBoxColumn()
            gridCol1.MappingName = cCAMPO1
            gridCol1.HeaderText = cTITULO1
            gridCol1.NullText = ""
            ' Only the first column gets a starting width; AutoSizeCol later replaces every width.
            gridCol1.Width = 120
            ' Mouse-downs and double-clicks on the column's editing text box are routed to the
            ' handlers below.
            AddHandler gridCol1.TextBox.MouseDown, AddressOf TextBoxMouseDownHandler
            AddHandler gridCol1.TextBox.DoubleClick, AddressOf TextBoxDoubleClickHandler
            ' Añade el estilo de tabla al DataGrid en tiempo de ejecución
            aTablaStyle.GridColumnStyles.Add(gridCol1)
            nCOLUMNAS += 1

            If cCAMPO2 <> "" Then
                gridCol1 = New DataGridTextBoxColumn
                gridCol1.MappingName = cCAMPO2
                gridCol1.HeaderText = cTITULO2
                gridCol1.NullText = ""
                AddHandler gridCol1.TextBox.MouseDown, AddressOf TextBoxMouseDownHandler
                AddHandler gridCol1.TextBox.DoubleClick, AddressOf TextBoxDoubleClickHandler
                aTablaStyle.GridColumnStyles.Add(gridCol1)
                nCOLUMNAS += 1
            End If

            If cCAMPO3 <> "" Then
                gridCol1 = New DataGridTextBoxColumn
                gridCol1.MappingName = cCAMPO3
                gridCol1.HeaderText = cTITULO3
                gridCol1.NullText = ""
                AddHandler gridCol1.TextBox.MouseDown, AddressOf TextBoxMouseDownHandler
                AddHandler gridCol1.TextBox.DoubleClick, AddressOf TextBoxDoubleClickHandler
                aTablaStyle.GridColumnStyles.Add(gridCol1)
                nCOLUMNAS += 1
            End If

            If cCAMPO4 <> "" Then
                gridCol1 = New DataGridTextBoxColumn
                gridCol1.MappingName = cCAMPO4
                gridCol1.HeaderText = cTITULO4
                gridCol1.NullText = ""
                AddHandler gridCol1.TextBox.MouseDown, AddressOf TextBoxMouseDownHandler
                AddHandler gridCol1.TextBox.DoubleClick, AddressOf TextBoxDoubleClickHandler
                aTablaStyle.GridColumnStyles.Add(gridCol1)
                nCOLUMNAS += 1
            End If

            aTablaStyle.RowHeadersVisible = False
            ' Clearing first leaves this style as the only one the grid can use.
            ucrGrid.TableStyles.Clear()
            ucrGrid.TableStyles.Add(aTablaStyle)
        Catch x As Exception
            MessageBox.Show(x.Message)
        End Try
    End Sub
    Private Sub fillLastColumn_()
        Dim nColumns As Integer
        Dim rulecmargin As Integer
        Dim nDisplacementX As Integer
        Dim AuxDatatable As DataTable = ucrGrid.DataSource
        nColumns = AuxDatatable.Columns.Count
        ' The shown-column count replaces the table's column count, because the table can hold
        ' more columns than the style displays.
        nColumns = nCOLUMNAS
        ' Get the SystemInformation.VerticalScrollBarWidth property.
        rulecmargin = IIf(ucrGrid.VerticalScrollBarVisible, SystemInformation.VerticalScrollBarWidth, 0)

        ' Usable width is the client area less any visible vertical scroll bar and a 4-pixel
        ' margin.
        Dim nGridWidth As Integer = ucrGrid.ClientSize.Width - rulecmargin - 4

        ' The X displacement of the columns, the width of all columns plus the
        ' RowHeader, if any.
        nDisplacementX = IIf(ucrGrid.TableStyles(0).RowHeadersVisible, _
                                ucrGrid.TableStyles(0).RowHeaderWidth, _
                                0)
        ' Sums the widths of every column except the last, plus row headers when shown.
        For iCol As Integer = 0 To nColumns - 2
            nDisplacementX += ucrGrid.TableStyles(0).GridColumnStyles(iCol).Width
        Next
        ' Extra space to fill with last column.
        Dim extraColumnWidth As Integer
        ' The desired width for the last column.
        Dim desiredColumnWidth As Integer


        ' If there is extra space.
        If nDisplacementX < nGridWidth Then
            ' Example: usable width 496 with earlier columns of 120 and 150 leaves 226; a last
            ' column of 100 grows to 226, while one of 300 is left unchanged.
            extraColumnWidth = nGridWidth - nDisplacementX
            desiredColumnWidth = ucrGrid.TableStyles(0).GridColumnStyles(nColumns - 1).Width
            If extraColumnWidth > desiredColumnWidth Then
                ' Let it have the extra space.
                ucrGrid.TableStyles(0).GridColumnStyles(nColumns - 1).Width = extraColumnWidth
            End If
        End If
    End Sub
    Private Sub AutoSizeTable()
        Dim cnt As Double = 0
        Dim col As Integer
        Dim nColumns As Integer
        nColumns = ucrGrid.DataSource.columns.count
        nColumns = nCOLUMNAS
        For col = 0 To nColumns - 1
            cnt += AutoSizeCol(col)
        Next
    End Sub
    ''' <summary>
    ''' Fits a column to its heading and to every live row of the whole table, not just the filtered
    ''' view. Each value is measured in the grid font with typographic formatting and a 500-pixel
    ''' layout width. The result is stored in the style and returned plus 10.
    ''' </summary>
    Private Function AutoSizeCol(ByVal col As Integer) As Double
        Dim maxWidth As Integer = 0
        Dim r As Integer
        Dim nRows As Integer = dtDATOS.Rows.Count
        Dim mapping As String = ucrGrid.TableStyles(0).GridColumnStyles(col).MappingName
        Dim gr As Graphics
        gr = Graphics.FromHwnd(ucrGrid.Handle)
        Dim sf As New StringFormat(StringFormat.GenericTypographic)
        ' Get the header width.
        Dim sz As SizeF = gr.MeasureString(ucrGrid.TableStyles(0).GridColumnStyles(col).HeaderText, _
                                           ucrGrid.Font, _
                                           500, _
                                           sf)
        ' The heading gets 30 pixels of room; a wider cell sets width plus 10, rounded to Integer.
        ' Example: heading 52.4 gives 82; a cell of 75 keeps 82, and one of 90.3 gives 100.
        maxWidth = sz.Width + 30
        For r = 0 To nRows - 1
            ' Deleted rows are skipped because reading their current values throws.
            If dtDATOS.Rows(r).RowState = DataRowState.Deleted Then Continue For
            sz = gr.MeasureString(dtDATOS.Rows(r)(mapping).ToString, _
                                 ucrGrid.Font, _
                                 500, _
                                 sf)
            If sz.Width > maxWidth Then
                maxWidth = sz.Width + 10
            End If
        Next 'Row
        ' Clean up.
        sf.Dispose()
        gr.Dispose()
        ' Set the width.
        Dim tb As DataGridTableStyle = ucrGrid.TableStyles(0)
        tb.GridColumnStyles(col).Width = maxWidth
        Return maxWidth + 10
    End Function
    Private Sub TextBoxDoubleClickHandler(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    ''' <summary>
    ''' Two mouse-downs within the system double-click time count as a double-click and show a
    ''' message.
    ''' </summary>
    Private Sub TextBoxMouseDownHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Date.Now < (gridMouseDownTime.AddMilliseconds(SystemInformation.DoubleClickTime)) Then
            MessageBox.Show("GridDoubleClick")
        End If
        gridMouseDownTime = Date.Now
    End Sub
    ''' <summary>
    ''' Reads the current row's column-0 value, which is Campo1, and looks it up in the whole table
    ''' by Campo1 equality with quotes doubled. The first match becomes SelectedRow before the form
    ''' is disposed. With an empty view nothing happens and the form stays open.
    ''' </summary>
    Private Sub returnValueSelected_()
        If dtDATOS.DefaultView.Count > 0 Then
            Dim nfilaactual As New DataGridCell(ucrGrid.CurrentRowIndex, 0)
            Dim m_val As String = ucrGrid.Item(nfilaactual)
            ' When Campo1 has duplicates, the first row Select returns is the one kept.
            Dim drs As DataRow() = dtDATOS.Select(cCAMPO1 & "='" & Replace(m_val, "'", "''") & "'")
            If drs.Length > 0 Then
                _row = drs(0)
            Else
                _row = Nothing
            End If
            Me.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Puts the heading in the label and caps its width at the form width less 40 by turning off
    ''' AutoSize. It then places the box 10 pixels after the label and stretches it toward the right
    ''' edge. Example: form 600, label at X 10 and 80 wide gives the box X 100 and width 476.
    ''' </summary>
    Private Sub SetPositionFiltro_(ByVal Titulo As String)
        Dim xPoint As New Point
        lblFiltro.Text = Titulo.Trim & " : "
        If lblFiltro.Width > Me.Width - 40 Then lblFiltro.AutoSize = False : lblFiltro.Width = Me.Width - 40
        xPoint.X = lblFiltro.Location.X + lblFiltro.Width + 10
        xPoint.Y = txtFiltro.Location.Y
        txtFiltro.Location = xPoint
        txtFiltro.Width = (Me.Width - 40) - txtFiltro.Location.X + 16
    End Sub
    ''' <summary>
    ''' Enter pressed in the grid returns the row the same way as Enter in the text box.
    ''' </summary>
    Private Sub ucrGrid_GridEnterPressed_(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ucrGrid.GridEnterPressed_
        returnValueSelected_()
    End Sub
    ''' <summary>
    ''' Counts matches by repeating InStr from one past the last hit; "a b  c" with " " gives 3, and
    ''' an empty text gives 0.
    ''' </summary>
    Public Function Contar_(ByVal Cadena As String, ByVal Caracter As String) As Integer
        Dim pos As Integer = 0
        Dim c As Integer = 0

        ' Buscamos el caracter y guardamos su posición
        pos = InStr(pos + 1, Cadena, Caracter)
        While pos <> 0
            'Aumenta el contador
            c += 1
            ' Buscamos el siguiente 
            pos = InStr(pos + 1, Cadena, Caracter)
        End While
        'Devuelve los caracteres contados
        Return c
    End Function
    ' Protege el texto para usarlo dentro de un patrón LIKE entre comillas
    Friend Shared Function EscaparLike_(ByVal valor As String) As String
        ' Wildcards and brackets are wrapped in brackets to match literally, and quotes are
        ' doubled to stay inside the quoted literal; "50%'s" becomes "50[%]''s", and Nothing
        ' becomes "".
        If valor Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder
        For Each ch As Char In valor
            Select Case ch
                Case "*"c, "%"c, "["c, "]"c
                    sb.Append("[").Append(ch).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString
    End Function

End Class
End Namespace
