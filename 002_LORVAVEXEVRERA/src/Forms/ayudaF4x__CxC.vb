' Shows a lookup dialog over a DataTable supplied by the caller. The caller sets the table, up to
' six column/caption pairs, an initial filter text and the invoice-button flag, and then shows the
' form. On load, the set columns become grid column styles, and their widths are measured from the
' data. Each edit of the filter box turns its space-separated words into LIKE conditions on the
' current search column, applied through the table's DefaultView. F4 moves the search column
' through the shown columns. Enter, double-click or the select button store the matching row in
' SelectedRow and close the form; cancel leaves it Nothing.
Namespace Forms

Public Class ayudaF4x__CxC

    Private dtDATOS As DataTable
    Private dtSOURCE As DataTable
    Dim cFILTRO As String = ""
    Dim cCAPTION As String
    Dim cTITULO1 As String = "", cTITULO2 As String = "", cTITULO3 As String = "", cTITULO4 As String = ""
    Dim cCAMPO1 As String = "", cCAMPO2 As String = "", cCAMPO3 As String = "", cCAMPO4 As String = ""
    Dim aCAMPOS(6) As String
    Dim aTITULOS(6) As String
    Dim m_currentFilter As Integer
    Dim m_maxFilter As Integer
    Private gridMouseDownTime As DateTime
    Private nCOLUMNAS As Integer = 0
    ''' <summary>
    ''' Number of spaces in the filter text, so the filter has contadore + 1 words.
    ''' </summary>
    Dim contadore As Integer
    ''' <summary>
    ''' Words two to six of the filter text. They keep their last value when the text has fewer
    ''' words, but only the words the current count needs are read.
    ''' </summary>
    Dim Apalabra1 As String, Apalabra2 As String, Apalabra3 As String, Apalabra4 As String, Apalabra5 As String, Apalabra6 As String
    ''' <summary>
    ''' Row returned to the caller. It is set only by returnValueSelected_ and cleared by cancel, so
    ''' it stays Nothing if the form is closed any other way.
    ''' </summary>
    Private _row As DataRow
    ''' <summary>
    ''' One-based index of the column being searched, from 1 to nCOLUMNAS. It is still 0 while Load
    ''' assigns the initial filter text.
    ''' </summary>
    Private _campo_busqueda As Integer
    Public Sub New()
        'Inicializar los controles de windows form
        InitializeComponent()
        'inicializar los indexes de los filtros
        m_currentFilter = 0
        m_maxFilter = 0
    End Sub
    Public Sub New(ByVal Source As DataTable)
        'Inicializar los controles de windows form
        InitializeComponent()
        ' The table is kept, not copied, so the sorting and RowFilter set later act on the
        ' caller's DefaultView.
        dtDATOS = Source
        'inicializar los indexes de los filtros
        m_currentFilter = 0
        m_maxFilter = 0
    End Sub

#Region "variables de entrada"
    Public Property Caption() As String
        Get
            Return cCAPTION
        End Get
        Set(ByVal Value As String)
            ' The setter also writes the form's title bar.
            cCAPTION = Value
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
    ''' <summary>
    ''' Campo and Titulo values must be set before the form loads, because SetDataTableStyle_ reads
    ''' them only once, in Load. Campo1 is required: Load sorts by it, it is always added as the
    ''' first grid column, and the returned row is looked up by it.
    ''' </summary>
    Public Property Campo1() As String
        Get
            Return cCAMPO1
        End Get
        Set(ByVal value As String)
            cCAMPO1 = value
            ' aCAMPOS and aTITULOS hold field n at index n - 1.
            aCAMPOS(0) = value
            'Contamos cuantos campos se van a usar para filtrar
            m_maxFilter += IIf(value <> String.Empty, 1, 0)
        End Set
    End Property
    Public Property Titulo1() As String
        Get
            Return cTITULO1
        End Get
        Set(ByVal value As String)
            cTITULO1 = value
            aTITULOS(0) = value
        End Set
    End Property
    Public Property Campo2() As String
        Get
            Return cCAMPO2
        End Get
        Set(ByVal value As String)
            cCAMPO2 = value
            aCAMPOS(1) = value
            'Contamos cuantos campos se van a usar para filtrar
            m_maxFilter += IIf(value <> String.Empty, 1, 0)
        End Set
    End Property
    Public Property Titulo2() As String
        Get
            Return cTITULO2
        End Get
        Set(ByVal value As String)
            cTITULO2 = value
            aTITULOS(1) = value
        End Set
    End Property
    Public Property Campo3() As String
        Get
            Return cCAMPO3
        End Get
        Set(ByVal value As String)
            cCAMPO3 = value
            aCAMPOS(2) = value
            'Contamos cuantos campos se van a usar para filtrar
            m_maxFilter += IIf(value <> String.Empty, 1, 0)
        End Set
    End Property
    Public Property Titulo3() As String
        Get
            Return cTITULO3
        End Get
        Set(ByVal value As String)
            cTITULO3 = value
            aTITULOS(2) = value
        End Set
    End Property
    Public Property Campo4() As String
        Get
            Return cCAMPO4
        End Get
        Set(ByVal value As String)
            cCAMPO4 = value
            aCAMPOS(3) = value
            'Contamos cuantos campos se van a usar para filtrar
            m_maxFilter += IIf(value <> String.Empty, 1, 0)
        End Set
    End Property
    Public Property Titulo4() As String
        Get
            Return cTITULO4
        End Get
        Set(ByVal value As String)
            cTITULO4 = value
            aTITULOS(3) = value
        End Set
    End Property
    Private cCampo5 As String
    Public Property Campo5() As String
        Get
            Return cCampo5
        End Get
        Set(ByVal value As String)
            cCampo5 = value
            aCAMPOS(4) = value
            'Contamos cuantos campos se van a usar para filtrar
            m_maxFilter += IIf(value <> String.Empty, 1, 0)
        End Set
    End Property
    Private cTITULO5 As String
    Public Property Titulo5() As String
        Get
            Return cTITULO5
        End Get
        Set(ByVal value As String)
            cTITULO5 = value
            aTITULOS(4) = value
        End Set
    End Property
    Private cCampo6 As String
    Public Property Campo6() As String
        Get
            Return cCampo6
        End Get
        Set(ByVal value As String)
            cCampo6 = value
            aCAMPOS(5) = value
            'Contamos cuantos campos se van a usar para filtrar
            m_maxFilter += IIf(value <> String.Empty, 1, 0)
        End Set
    End Property
    Private cTITULO6 As String
    Public Property Titulo6() As String
        Get
            Return cTITULO6
        End Get
        Set(ByVal value As String)
            cTITULO6 = value
            aTITULOS(5) = value
        End Set
    End Property

#End Region
    Private m_btnFactura As Boolean

    ''' <summary>
    ''' Read once in Load to enable or disable btnInvoiceView, so it has to be set before the form
    ''' is shown.
    ''' </summary>
    Public Property btnFactura() As Boolean
        Get
            Return m_btnFactura
        End Get
        Set(ByVal Value As Boolean)
            m_btnFactura = Value
        End Set
    End Property
#Region "Codigo relativo al formulario"
    Private Sub ayuda_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Inicializamos el tiempo que se presiona el mouse en el Grid
            gridMouseDownTime = DateTime.Now
            'Establecemos los estilos a nuestra tabla
            SetDataTableStyle_()
            'Establecemos el datasource para el grid
            dtDATOS.DefaultView.Sort = cCAMPO1
            With Me.ucrGrid
                .DataSource = dtDATOS
                .Expand(-1)
                .NavigateTo(0, dtDATOS.TableName)
                .AllowSorting = False
            End With
            ' Widths are set from the content first; fillLastColumn_ then spreads the space left
            ' over, so the two calls must run in this order.
            AutoSizeTable()
            'Cambia el tamañao de la Columna datagrid
            fillLastColumn_()
            SetPositionFiltro_(cTITULO1)
            ' Assigning the text raises TextChanged when it differs from the current text, and
            ' that applies the first filter. At that point _campo_busqueda is still 0, and the
            ' Case Else branch makes it search Campo1.
            txtFiltro.Text = cFILTRO.Trim
            ' Puts the caret after the initial text so typing extends it.
            txtFiltro.SelectionStart = Len(txtFiltro.Text.Trim)
            _campo_busqueda = 1
            If Not btnFactura Then btnInvoiceView.Enabled = False Else btnInvoiceView.Enabled = True
        Catch ex As Exception
            MessageBox.Show("ayuda_Load: " & ex.Message)
        End Try
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub txtFiltro_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFiltro.KeyDown
        If e.KeyCode = Keys.Enter Then
            returnValueSelected_()
        ElseIf e.KeyCode = Keys.F4 Then
            ' Cycles through the shown columns. With nCOLUMNAS = 3, repeated F4 gives 1, 2, 3, 1.
            ' The index maps straight to Campo n and Titulo n, so this relies on the fields being
            ' filled from Campo1 upward without gaps.
            If _campo_busqueda + 1 > nCOLUMNAS Then
                _campo_busqueda = 1
            Else
                _campo_busqueda += 1
            End If
            ' Appending "" turns an unset title (Nothing) into an empty string, so Trim inside
            ' SetPositionFiltro_ does not fail.
            SetPositionFiltro_(aTITULOS(_campo_busqueda - 1) & "")
            ' Clearing the box raises TextChanged with empty text, which removes the filter, so
            ' every row shows again for the new column.
            txtFiltro.Text = ""
        End If
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub txtFiltro_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFiltro.TextChanged
        Dim Ffiltro As String
        Ffiltro = ""
        ' Each space counts, including leading, trailing and repeated ones. For "ana  lopez" the
        ' count is 2 and the words are "ana", "" and "lopez". An empty word becomes LIKE '**',
        ' which adds no restriction.
        contadore = Contar_(txtFiltro.Text, " ")
        Dim Filas As Integer
        ' Words come from the escaped text, so characters special to LIKE are neutralised before
        ' they go into the expression.
        Dim palabras() As String = Split(ayudaF4x.EscaparLike_(txtFiltro.Text), " ")
        Dim Apalabra As String = palabras(0)
        ' Every word is stored again on each change, so Apalabra2..6 always follow the current
        ' text, whether it was typed word by word, pasted or edited.
        If contadore >= 1 Then Apalabra2 = palabras(1)
        If contadore >= 2 Then Apalabra3 = palabras(2)
        If contadore >= 3 Then Apalabra4 = palabras(3)
        If contadore >= 4 Then Apalabra5 = palabras(4)
        If contadore >= 5 Then Apalabra6 = palabras(5)

        Dim campo As String
        Select Case _campo_busqueda
            Case 1
                campo = cCAMPO1.Trim()
            Case 2
                campo = cCAMPO2.Trim()
            Case 3
                campo = cCAMPO3.Trim()
            Case 4
                campo = cCAMPO4.Trim()
            Case 5
                campo = cCampo5.Trim()
            Case 6
                campo = cCampo6.Trim()
            ' Also covers 0, the value held while Load assigns the initial filter text.
            Case Else
                campo = cCAMPO1.Trim()
        End Select

        If txtFiltro.Text.Trim = "" Then
            ' Blank text leaves the filter empty, which shows every row.
            Ffiltro = Ffiltro & ""
        ElseIf contadore = 0 Then
            ' Ffiltro is always empty at this point, so the trailing IIf adds nothing. For "ana"
            ' on column Nombre the filter is (Nombre LIKE '*ana*'), a contains-match.
            Ffiltro = "(" & campo & " LIKE '*" & Apalabra & "*') " & IIf(Ffiltro.Trim = String.Empty, Ffiltro, " and " & Ffiltro)
        ElseIf contadore = 1 Then
            Ffiltro = "(" & campo & " LIKE '*" & Apalabra & "*' and " & campo & " LIKE '*" & Apalabra2 & "*') " & IIf(Ffiltro.Trim = String.Empty, Ffiltro, " and " & Ffiltro)
        ElseIf contadore = 2 Then
            Ffiltro = "(" & campo & " LIKE '*" & Apalabra & "*' and " & campo & " LIKE '*" & Apalabra2 & "*' and " & campo & " LIKE '*" & Apalabra3 & "*') " & IIf(Ffiltro.Trim = String.Empty, Ffiltro, " and " & Ffiltro)
        ElseIf contadore = 3 Then
            Ffiltro = "(" & campo & " LIKE '*" & Apalabra & "*' and " & campo & " LIKE '*" & Apalabra2 & "*' and " & campo & " LIKE '*" & Apalabra3 & "*' and " & campo & " LIKE '*" & Apalabra4 & "*') " & IIf(Ffiltro.Trim = String.Empty, Ffiltro, " and " & Ffiltro)
        ElseIf contadore = 4 Then
            Ffiltro = "(" & campo & " LIKE '*" & Apalabra & "*' and " & campo & " LIKE '*" & Apalabra2 & "*' and " & campo & " LIKE '*" & Apalabra3 & "*' and " & campo & " LIKE '*" & Apalabra4 & "*' and " & campo & " LIKE '*" & Apalabra5 & "*') " & IIf(Ffiltro.Trim = String.Empty, Ffiltro, " and " & Ffiltro)
        ElseIf contadore = 5 Then
            ' With more than five spaces, no branch matches and Ffiltro stays empty, so all rows
            ' show again.
            Ffiltro = "(" & campo & " LIKE '*" & Apalabra & "*' and " & campo & " LIKE '*" & Apalabra2 & "*' and " & campo & " LIKE '*" & Apalabra3 & "*' and " & campo & " LIKE '*" & Apalabra4 & "*' and " & campo & " LIKE '*" & Apalabra5 & "*' and " & campo & " LIKE '*" & Apalabra6 & "*') " & IIf(Ffiltro.Trim = String.Empty, Ffiltro, " and " & Ffiltro)
        End If
        dtDATOS.DefaultView.RowFilter = Ffiltro
        Filas = dtDATOS.DefaultView.Count
        If Filas > 0 Then
            ' Moving the grid's current row raises CurrentCellChanged, which gives focus to
            ' btnSeleccionar. The earlier focus is saved so typing can continue in the filter box.
            Dim enFiltro As Boolean = txtFiltro.Focused
            ucrGrid.CurrentRowIndex = 0
            ucrGrid.Select(0)
            If enFiltro Then txtFiltro.Focus()
            btnSeleccionar.Enabled = True
        Else
            ' With no matching rows, selecting is disabled; returnValueSelected_ also checks the
            ' row count for the Enter and double-click paths.
            btnSeleccionar.Enabled = False
        End If
    End Sub

    '--------------------------------------------------------------------------------------------------------------------
    Private Sub ucrGrid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucrGrid.CurrentCellChanged
        Dim dataCell As DataGridCell
        ' Any cell the user clicks is moved to column 0 of its row and the whole row is
        ' highlighted, so the grid behaves as a row picker.
        dataCell.RowNumber = ucrGrid.CurrentRowIndex
        dataCell.ColumnNumber = 0
        ucrGrid.CurrentCell = dataCell
        ucrGrid.Select(dataCell.RowNumber)
        btnSeleccionar.Focus()
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        _row = Nothing
        ' SelectedRow stays Nothing, which tells the caller the lookup was cancelled.
        Me.Dispose(True)
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub btnSelecionar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSeleccionar.Click
        returnValueSelected_()
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub FilterDataTable_()
        Dim dataRows() As DataRow
        Dim dataRow As DataRow

        Try
            dtSOURCE = New DataTable
            ' The column type is read from the first row, so an empty table throws here, and the
            ' Catch reports it.
            If dtDATOS.Rows(0).Item(cCAMPO1).GetType.Equals(Type.GetType("System.String")) Then
                ' Quotes are doubled so a filter such as O'Brien stays a single string literal.
                dataRows = dtDATOS.Select(cCAMPO1 & " LIKE '" & cFILTRO.Trim.Replace("'", "''") & "%'", cCAMPO1)
                ' Clone copies only the schema; ImportRow then adds each selected row with its
                ' values and row state.
                dtSOURCE = dtDATOS.Clone
                For Each dataRow In dataRows
                    dtSOURCE.ImportRow(dataRow)
                Next
            Else
                dataRows = dtDATOS.Select(cCAMPO1 & " > 0", cCAMPO1)
                dtSOURCE = dtDATOS.Clone
                For Each dataRow In dataRows
                    dtSOURCE.ImportRow(dataRow)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub SetDataTableStyle_()
        Try
            Dim dtsTABLA As New DataGridTableStyle
            Dim dtcCAMPO As DataGridTextBoxColumn
            'Seteamos la tabla de estilos
            dtsTABLA.MappingName = dtDATOS.TableName
            dtcCAMPO = New DataGridTextBoxColumn
            ' The first column is always added, whatever else is set. Later columns are added only
            ' when their field name is non-empty.
            dtcCAMPO.MappingName = cCAMPO1
            dtcCAMPO.HeaderText = cTITULO1
            ' DBNull values show as blank cells.
            dtcCAMPO.NullText = ""
            ' The handlers go on each column's editing TextBox, because clicks on a cell being
            ' edited reach that box rather than the grid.
            AddHandler dtcCAMPO.TextBox.MouseDown, AddressOf TextBoxMouseDownHandler
            AddHandler dtcCAMPO.TextBox.DoubleClick, AddressOf TextBoxDoubleClickHandler
            dtsTABLA.GridColumnStyles.Add(dtcCAMPO)
            nCOLUMNAS += 1

            If cCAMPO2 <> "" Then
                dtcCAMPO = New DataGridTextBoxColumn
                dtcCAMPO.MappingName = cCAMPO2
                dtcCAMPO.HeaderText = cTITULO2
                dtcCAMPO.NullText = ""
                AddHandler dtcCAMPO.TextBox.MouseDown, AddressOf TextBoxMouseDownHandler
                AddHandler dtcCAMPO.TextBox.DoubleClick, AddressOf TextBoxDoubleClickHandler
                dtsTABLA.GridColumnStyles.Add(dtcCAMPO)
                nCOLUMNAS += 1
            End If

            If cCAMPO3 <> "" Then
                dtcCAMPO = New DataGridTextBoxColumn
                dtcCAMPO.MappingName = cCAMPO3
                dtcCAMPO.HeaderText = cTITULO3
                dtcCAMPO.NullText = ""
                AddHandler dtcCAMPO.TextBox.MouseDown, AddressOf TextBoxMouseDownHandler
                AddHandler dtcCAMPO.TextBox.DoubleClick, AddressOf TextBoxDoubleClickHandler
                dtsTABLA.GridColumnStyles.Add(dtcCAMPO)
                nCOLUMNAS += 1
            End If

            If cCAMPO4 <> "" Then
                dtcCAMPO = New DataGridTextBoxColumn
                dtcCAMPO.MappingName = cCAMPO4
                dtcCAMPO.HeaderText = cTITULO4
                dtcCAMPO.NullText = ""
                AddHandler dtcCAMPO.TextBox.MouseDown, AddressOf TextBoxMouseDownHandler
                AddHandler dtcCAMPO.TextBox.DoubleClick, AddressOf TextBoxDoubleClickHandler
                dtsTABLA.GridColumnStyles.Add(dtcCAMPO)
                nCOLUMNAS += 1
            End If
            If cCampo5 <> "" Then
                dtcCAMPO = New DataGridTextBoxColumn
                dtcCAMPO.MappingName = cCampo5
                dtcCAMPO.HeaderText = cTITULO5
                dtcCAMPO.NullText = ""
                AddHandler dtcCAMPO.TextBox.MouseDown, AddressOf TextBoxMouseDownHandler
                AddHandler dtcCAMPO.TextBox.DoubleClick, AddressOf TextBoxDoubleClickHandler
                dtsTABLA.GridColumnStyles.Add(dtcCAMPO)
                nCOLUMNAS += 1
            End If
            If cCampo6 <> "" Then
                dtcCAMPO = New DataGridTextBoxColumn
                dtcCAMPO.MappingName = cCampo6
                dtcCAMPO.HeaderText = cTITULO6
                dtcCAMPO.NullText = ""
                AddHandler dtcCAMPO.TextBox.MouseDown, AddressOf TextBoxMouseDownHandler
                AddHandler dtcCAMPO.TextBox.DoubleClick, AddressOf TextBoxDoubleClickHandler
                dtsTABLA.GridColumnStyles.Add(dtcCAMPO)
                nCOLUMNAS += 1
            End If

            dtsTABLA.RowHeadersVisible = False

            ' Cleared first, because the grid's style collection rejects a second style with the
            ' same MappingName.
            ucrGrid.TableStyles.Clear()
            ucrGrid.TableStyles.Add(dtsTABLA)
            '-----------------------------------------------------------------------------------------------------------
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub fillLastColumn_()
        ' Take up extra space of the data grid if there is any
        '--------------------------------------------------------------------------------------------------------------------

        Dim table As DataTable = ucrGrid.DataSource

        Dim dtColumnas As Integer = table.Columns.Count

        ' Only the styled columns are shown, so the table's own column count is replaced by
        ' nCOLUMNAS.
        dtColumnas = nCOLUMNAS

        Dim scrollBarWidth As Integer = IIf(ucrGrid.VerticalScrollBarVisible, SystemInformation.VerticalScrollBarWidth, 0)

        Dim gridWidth = (ucrGrid.ClientSize.Width - scrollBarWidth) - 4 ' (2 for grid client rect, 2 for the padding)

        ' Row headers are hidden in SetDataTableStyle_, so the sum starts at 0 here.
        Dim colWidth As Integer = IIf(ucrGrid.TableStyles(0).RowHeadersVisible, ucrGrid.TableStyles(0).RowHeaderWidth, 0)

        Dim remainingWidth As Integer

        ' Adds up every shown column except the last. With one column the loop does not run and
        ' the last column alone gets the full width.
        For i As Integer = 0 To dtColumnas - 2
            colWidth += ucrGrid.TableStyles(0).GridColumnStyles(i).Width
        Next

        If colWidth < gridWidth Then

            remainingWidth = gridWidth - colWidth
            Dim orginalWidth As Integer = ucrGrid.TableStyles(0).GridColumnStyles(dtColumnas - 1).Width
            ' The last column only ever grows. Example: client width 600 with no scrollbar gives
            ' 596; columns 120, 200 and 150 leave 596 - 320 = 276, which is above 150, so the last
            ' column becomes 276.
            If remainingWidth > orginalWidth Then
                ucrGrid.TableStyles(0).GridColumnStyles(dtColumnas - 1).Width = remainingWidth
            End If
        End If

    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub AutoSizeTable()
        Dim numColumns As Integer = ucrGrid.DataSource.columns.count
        Dim i As Integer
        Dim ScrollWidth As Double = 0.0
        ' Sizes only the styled columns, by their index in table style 0.
        numColumns = nCOLUMNAS
        For i = 0 To numColumns - 1
            ScrollWidth = ScrollWidth + AutoSizeCol(i)
        Next
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Function AutoSizeCol(ByVal col As Integer) As Double
        Dim width As Integer = 0

        Dim r As Integer
        Dim BestWidth As Integer = 0
        Dim numRows As Integer
        Dim g As Graphics
        Dim SF As StringFormat
        Dim size As SizeF
        Dim colName As String
        Dim TableStyle As DataGridTableStyle

        numRows = dtDATOS.Rows.Count
        colName = ucrGrid.TableStyles(0).GridColumnStyles(col).MappingName
        g = Graphics.FromHwnd(Me.ucrGrid.Handle)
        SF = New StringFormat(StringFormat.GenericTypographic)

        ' first measure each string...get the widest one if the rows.
        size = g.MeasureString(ucrGrid.TableStyles(0).GridColumnStyles(col).HeaderText, ucrGrid.Font, 500, SF)
        ' The header text sets the minimum width, plus 20 pixels.
        BestWidth = size.Width + 20 ' handle to bigger fonts....

        For r = 0 To numRows - 1
            ' Reading a field of a deleted row throws, so those rows are skipped.
            If dtDATOS.Rows(r).RowState = DataRowState.Deleted Then Continue For
            ' Every non-deleted row of the table is measured, not just the filtered ones, so
            ' widths do not change as the filter changes. The layout width of 500 limits how far a
            ' single string is measured on one line.
            size = g.MeasureString(dtDATOS.Rows(r).Item(colName).ToString(), ucrGrid.Font, 500, SF)
            ' The comparison includes the padding already added. With a header of 60 the best
            ' width is 80; a cell of 75 leaves it at 80, and a cell of 90 makes it 100.
            If size.Width > BestWidth Then
                ' beefed it up a bit to handle to larger fonts....
                BestWidth = size.Width + 10
            End If
        Next r
        SF.Dispose()
        g.Dispose()
        TableStyle = ucrGrid.TableStyles(0)
        ' Only the width of the shown column style changes; the caller receives BestWidth + 10.
        TableStyle.GridColumnStyles(col).Width = BestWidth
        Return BestWidth + 10

    End Function
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub TextBoxDoubleClickHandler(ByVal sender As Object, ByVal e As EventArgs)
        ' at this point in the program flow, I know the underlying tb has been replaced...
        ' if you have a doubleclickhandler for the grid, I suppose you don't even bother
        ' to have this method. 
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub TextBoxMouseDownHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' If the time since the last mousedown event is less than
        ' the double-click time, display a message.
        If (DateTime.Now < gridMouseDownTime.AddMilliseconds(SystemInformation.DoubleClickTime)) Then
            MessageBox.Show("GridDoubleClick")
        End If
        gridMouseDownTime = DateTime.Now
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub returnValueSelected_()
        ' With an empty view nothing happens, and the form stays open.
        If dtDATOS.DefaultView.Count > 0 Then
            Dim dtcRENGLON As DataGridCell = New DataGridCell(ucrGrid.CurrentRowIndex, 0)
            ' Column 0 is the Campo1 column, because SetDataTableStyle_ always adds it first.
            Dim cVALUE As String = ucrGrid.Item(dtcRENGLON)
            Dim dataRows As DataRow()
            ' DataTable.Select searches the whole table, whatever the current RowFilter. If Campo1
            ' has duplicate values, the first row found is returned.
            dataRows = dtDATOS.Select(cCAMPO1 & "='" & Replace(cVALUE, "'", "''") & "'")
            If dataRows.Length > 0 Then _row = dataRows(0) Else _row = Nothing
            ' The form closes after the field is set, so the caller reads SelectedRow once the
            ' dialog returns.
            Me.Dispose()
        End If
    End Sub
    '--------------------------------------------------------------------------------------------------------------------
    Private Sub SetPositionFiltro_(ByVal Titulo As String)
        Dim ptPOSITION As Point = New Point
        lblFiltro.Text = Titulo.Trim & " : "
        ' A label wider than the form's width minus 40 is clamped and stops auto-sizing.
        If lblFiltro.Width > (Me.Width - 40) Then lblFiltro.AutoSize = False : lblFiltro.Width = Me.Width - 40
        ptPOSITION.X = lblFiltro.Location.X + lblFiltro.Width + 10
        ptPOSITION.Y = txtFiltro.Location.Y
        txtFiltro.Location = ptPOSITION
        ' Places the right edge of the text box at the form width minus 24. For a form 500 wide
        ' with the label at 12 and 80 wide, the box starts at 102 and is 374 wide.
        txtFiltro.Width = (Me.Width - 40) - txtFiltro.Location.X + 16
    End Sub

    Private Sub ucrGrid_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ucrGrid.DoubleClick
        returnValueSelected_()
    End Sub

    Private Sub ucrGrid_GridEnterPressed_(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ucrGrid.GridEnterPressed_
        returnValueSelected_()

    End Sub
    Public Function Contar_(ByVal Cadena As String, ByVal Caracter As String) As Integer
        Dim cont_posicion As Integer = 0
        Dim cont_caracter As Integer = 0
        Do
            ' InStr is one-based and returns 0 when nothing more is found. Each search starts just
            ' after the last match, so "a b c" counts 2 and an empty string counts 0.
            cont_posicion = InStr(cont_posicion + 1, Cadena, Caracter)
            If cont_posicion = 0 Then Exit Do
            cont_caracter += 1
        Loop While True
        Return cont_caracter
    End Function
#End Region

    Private Sub InvoiceView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInvoiceView.Click
        Try
            ' Stays 0 when the view is empty or no row matches, and 0 is then passed on the
            ' command line.
            Dim index As Integer = 0

            If dtDATOS.DefaultView.Count > 0 Then
                Dim dtcRENGLON As DataGridCell = New DataGridCell(ucrGrid.CurrentRowIndex, 0)
                Dim cVALUE As String = ucrGrid.Item(dtcRENGLON)
                Dim dataRows As DataRow()
                dataRows = dtDATOS.Select(cCAMPO1 & "='" & Replace(cVALUE, "'", "''") & "'")
                ' The table needs a numReferencia column whose value converts to Integer.
                If dataRows.Length > 0 Then index = dataRows(0).Item("numReferencia")
            End If

            Dim application As String = "eFacturas.exe"
            ' The arguments are the current user's login and password, the literal CCB4, and the
            ' reference number, separated by spaces.
            Dim cmdargs As String = String.Concat(gUsuario.Login, " ", gUsuario.Password, " CCB4 ", index)
            Dim startInfo As New ProcessStartInfo(application, cmdargs)
            Using myProcess As New Process
                'start the process
                myProcess.StartInfo = startInfo
                myProcess.Start()
                'WaitForExit will wait until the process has closed
                myProcess.WaitForExit()
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Concat("InvoiceView_Click:", ex.Message))
        End Try
    End Sub
End Class

End Namespace
