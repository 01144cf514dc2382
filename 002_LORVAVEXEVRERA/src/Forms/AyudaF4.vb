' A lookup dialog that lists the rows of a supplied DataTable in a DataGrid, shows up to three
' chosen columns and filters on the first one as the user types. Load copies the table's schema
' into dtTemp and builds the shared table style ts: AutoSize sizes the shown columns and every
' other column gets zero width. It then fills dtTemp with the rows of dtAyuda that match the
' starting filter, and txtfiltro_TextChanged repeats that filtering on each edit. Accepting by
' button, Enter or double-click finds the current grid row in dtTemp, stores it in RowSelected and
' disposes the form. The parameterless constructor leaves dtAyuda empty, so Load then shows the
' no-data message and closes.
#Region " Imports "
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.Components
#End Region

#Region " Class "
Namespace Forms
Partial Public Class AyudaF4
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Stores the table and column settings before InitializeComponent runs. Passing an empty Col2
    ''' or Col3 leaves that column unused, because later checks compare against "".
    ''' </summary>
    Public Sub New(ByVal TablaAyuda As DataTable, ByVal PalabraFiltro As String, ByVal Columna1 As String, ByVal TituloColumna1 As String, Optional ByVal Columna2 As String = "", Optional ByVal TituloColumna2 As String = "", Optional ByVal Columna3 As String = "", Optional ByVal TituloColumna3 As String = "")
        MyBase.New()
        dtAyuda = TablaAyuda
        Filtro = PalabraFiltro
        Col1 = Columna1
        Col2 = Columna2
        Col3 = Columna3
        HCol1 = TituloColumna1
        HCol2 = TituloColumna2
        HCol3 = TituloColumna3
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' dtAyuda is the full source table, and dtTemp is the filtered copy bound to the grid.
    ''' </summary>
    Dim dtAyuda As New DataTable
    Dim dtTemp As New DataTable
    Dim Col1 As String
    Dim Col2 As String
    Dim Col3 As String
    Dim HCol1 As String
    Dim HCol2 As String
    Dim HCol3 As String
    Dim Filtro As String
    ''' <summary>
    ''' Stays Nothing when the dialog is cancelled, when nothing is listed or when no row matches.
    ''' </summary>
    Public RowSelected As DataRow
    ''' <summary>
    ''' Shared by Load and AutoSize. Shown columns are added first, in Col1, Col2, Col3 order, then
    ''' the hidden ones.
    ''' </summary>
    Dim ts As New DataGridTableStyle
    ''' <summary>
    ''' Running total of the shown column widths, added to by each AutoSize call.
    ''' </summary>
    Dim anchoGrid As Double

    Private Sub AyudaF4_2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Nothing to choose from, so the form closes before the grid is set up.
        If dtAyuda.Rows.Count = 0 Then
            MessageBox.Show("No hay datos a desplegar", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Dispose()
            Exit Sub
        End If

        ' Clone copies only the schema, so the grid starts empty and matching rows are imported at
        ' the end of Load.
        dtTemp = dtAyuda.Clone() 'Copiando estructura de tabla
        ' Changing the text can raise txtfiltro_TextChanged here, filling dtTemp early. The clear
        ' at the end of Load discards those rows.
        txtfiltro.Text = Filtro

        'Formato del grid
        ts.MappingName = dtTemp.TableName
        ts.AlternatingBackColor = System.Drawing.Color.GhostWhite
        ts.BackColor = System.Drawing.Color.GhostWhite
        ts.ForeColor = System.Drawing.Color.MidnightBlue
        ts.GridLineColor = System.Drawing.Color.RoyalBlue
        ts.HeaderBackColor = System.Drawing.Color.MidnightBlue
        ts.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        ts.HeaderForeColor = System.Drawing.Color.Lavender
        ts.LinkColor = System.Drawing.Color.Teal
        ts.SelectionBackColor = System.Drawing.Color.MediumSlateBlue
        ts.SelectionForeColor = System.Drawing.Color.White

        'Cargando datos en el grid
        DataGrid1.DataSource = dtTemp

        'Autoajustando columnas 1 2 y 3 especificadas en llamada al form
        AutoSize(Col1, HCol1)
        ' Call order matters: btnaceptar_Click reads grid cells 0 and 1 as Col1 and Col2.
        AutoSize(Col2, HCol2)
        AutoSize(Col3, HCol3)

        'Ancho del grid menor que 320, fijando ancho del form y del grid
        If anchoGrid + 85 < 320 Then
            Me.Width = 320

            If Col3 <> "" Then
                ts.GridColumnStyles.Item(Col3).Width = DataGrid1.Width - anchoGrid + ts.GridColumnStyles.Item(Col3).Width - 57
            Else
                If Col2 <> "" Then
                    ts.GridColumnStyles.Item(Col2).Width = DataGrid1.Width - anchoGrid + ts.GridColumnStyles.Item(Col2).Width - 57
                Else
                    ts.GridColumnStyles.Item(Col1).Width = DataGrid1.Width - anchoGrid + ts.GridColumnStyles.Item(Col1).Width - 57
                End If
            End If

            'Ancho del grid mayor que 320, fijando ancho del form y del grid
        Else
            Me.Width = anchoGrid + 85
        End If

        'Dando un tamaño de 0 a la o las columnas que no se van a mostrar
        For Each columna As DataColumn In dtTemp.Columns
            ' Every other source column still needs a style to stay hidden, so it gets width 0 and
            ' blank texts.
            If columna.ColumnName <> Col1 And columna.ColumnName <> Col2 And columna.ColumnName <> Col3 Then
                Dim col As New DataGridTextBoxColumn
                col.MappingName = columna.ColumnName
                col.Width = 0
                col.NullText = ""
                col.HeaderText = ""
                ts.GridColumnStyles.Add(col)
            End If
        Next

        DataGrid1.TableStyles.Add(ts)

        'Filtrando datos

        Dim fila() As DataRow

        'Si el tipo de dato es string
        If dtAyuda.Columns(Col1).DataType.Equals(System.Type.GetType("System.String")) Then
            ' Prefix match: the filter goes through ayudaF4x.EscaparLike_ before being quoted, and
            ' % is appended.
            fila = dtAyuda.Select(Col1 & " LIKE '" + ayudaF4x.EscaparLike_(Filtro) & "%'")

            'Si el tipo de dato es datetime
        ElseIf dtAyuda.Columns(Col1).DataType.Equals(System.Type.GetType("System.DateTime")) Then

            'Validacion de formato de fecha
            Try
                Dim fdate As Date
                ' CDate serves only as a check. If it throws, the catch lists dates after 1900 and
                ' clears the filter.
                fdate = CDate(Filtro)
                fila = dtAyuda.Select(Col1 & " = '" + Filtro & "'")
            Catch ex As Exception
                fila = dtAyuda.Select(Col1 & " > '01/01/1900'")
                txtfiltro.Text = ""
                Filtro = ""
            End Try

        Else 'Datos numericos

            If Filtro <> "" Then
                ' The filter text goes into the expression unquoted as an exact match. An empty
                ' filter uses a not-equal test against a fixed constant instead.
                fila = dtAyuda.Select(Col1 & " = " & Filtro)
            Else
                fila = dtAyuda.Select(Col1 & " <> " & "0.0123456789")
            End If

        End If

        ' ImportRow copies each matching row into dtTemp, which keeps the source rows out of the
        ' grid's table.
        dtTemp.Rows.Clear()

        For i As Integer = 0 To fila.Length - 1
            dtTemp.ImportRow(fila(i))
        Next

    End Sub

    'Autoajustar columna. Recibe nombre de la columna a autoajustar y encabezado
    Sub AutoSize(ByVal Columna As String, ByVal Header As String)

        ' Starts from the caption's measured width and keeps the widest cell text, measured at
        ' most 500 wide. The result is capped at 500, otherwise padded by 7, so widest text 120
        ' gives width 127.
        Dim Graphic As Graphics = Graphics.FromHwnd(DataGrid1.Handle)
        Dim strFormat As New StringFormat(StringFormat.GenericTypographic)
        Dim OptimumSize As SizeF

        For Each col As DataColumn In dtTemp.Columns
            If col.ColumnName = Columna Then

                'Si el encabezado es mas largo que el contenido actual, ese sera el width de la columna
                OptimumSize = Graphic.MeasureString(col.Caption, DataGrid1.Font, 500, strFormat)

                For Each drow As DataRow In dtAyuda.Rows
                    If drow.RowState = DataRowState.Deleted Then Continue For

                    ' Writes "" back into the source row in place of DBNull, which changes dtAyuda
                    ' itself, so CStr below gets a string.
                    If drow(Columna).Equals(System.DBNull.Value) Then drow(Columna) = ""

                    If Graphic.MeasureString(CStr(drow(Columna)), DataGrid1.Font, 500, strFormat).Width > OptimumSize.Width Then
                        OptimumSize = Graphic.MeasureString(CStr(drow(Columna)).TrimEnd, DataGrid1.Font, 500, strFormat)
                    End If

                Next

                ' Local style shadowing the field, while Me.ts below is the shared table style.
                ' Its EnterDown event lets Enter inside a cell accept the row.
                Dim ts As New txtEnterEvent
                ts.MappingName = col.ColumnName
                If OptimumSize.Width >= 500 Then
                    ts.Width = 500
                Else
                    ts.Width = OptimumSize.Width + 7
                End If

                anchoGrid += ts.Width

                ts.NullText = ""
                ts.HeaderText = Header
                AddHandler ts.EnterDown, AddressOf Me.DataGrid1_EnterDown
                Me.ts.GridColumnStyles.Add(ts)
                Exit For

            End If
        Next
        ' Releases the drawing objects created for measuring.
        strFormat.Dispose()
        Graphic.Dispose()

    End Sub

    ''' <summary>
    ''' Same filtering as the end of Load, but on the live text. In the date branch, clearing the
    ''' text raises this handler once more, and with the text already empty no further event
    ''' follows.
    ''' </summary>
    Private Sub txtfiltro_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfiltro.TextChanged

        Dim fila() As DataRow

        ' Cleared first so each edit lists only the rows matching the current text.
        dtTemp.Rows.Clear()

        'Si el tipo de dato es string
        If dtAyuda.Columns(Col1).DataType.Equals(System.Type.GetType("System.String")) Then
            fila = dtAyuda.Select(Col1 & " LIKE '" + ayudaF4x.EscaparLike_(txtfiltro.Text) + "%'")

            'Si el tipo de dato es datetime
        ElseIf dtAyuda.Columns(Col1).DataType.Equals(System.Type.GetType("System.DateTime")) Then

            'Validacion de formato de fecha
            Try
                Dim fdate As Date
                fdate = CDate(txtfiltro.Text)
                fila = dtAyuda.Select(Col1 & " = '" + txtfiltro.Text + "'")
            Catch ex As Exception
                fila = dtAyuda.Select(Col1 & " > '01/01/1900'")
                txtfiltro.Text = ""
            End Try

        Else 'Datos numericos
            If txtfiltro.Text <> "" Then
                ' Exact numeric match on the typed text, which is placed unquoted in the
                ' expression.
                fila = dtAyuda.Select(Col1 & " = " & txtfiltro.Text)
            Else
                fila = dtAyuda.Select(Col1 & " <> " & "0.0123456789")
            End If
        End If

        For i As Integer = 0 To fila.Length - 1
            dtTemp.ImportRow(fila(i))
        Next

    End Sub

    Private Sub btnaceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnaceptar.Click
        ' Nothing listed, so the form closes without a selection.
        If dtTemp.Rows.Count = 0 Then
            Me.Dispose()
            Exit Sub
        End If

        ' The current grid row is found again in dtTemp by building an expression from its first
        ' one or two cells. String and date values are quoted and numbers are not.
        Dim fila() As DataRow

        'Si El tipo de dato de la columna principal es texto o date, hay que ponerlo entre comillas
        If dtAyuda.Columns(Col1).DataType.Equals(System.Type.GetType("System.String")) Or dtAyuda.Columns(Col1).DataType.Equals(System.Type.GetType("System.DateTime")) Then

            'Columnas de llave primaria compuesta

            If Col2 <> "" Then

                If dtAyuda.Columns(Col2).DataType.Equals(System.Type.GetType("System.String")) Or dtAyuda.Columns(Col2).DataType.Equals(System.Type.GetType("System.DateTime")) Then
                    ' Cells 0 and 1 are Col1 and Col2 because their styles were added first.
                    fila = dtTemp.Select(Col1 & " = '" & DataGrid1.Item(DataGrid1.CurrentRowIndex, 0) & "' AND " & Col2 & " = '" & DataGrid1.Item(DataGrid1.CurrentRowIndex, 1) & "'")
                Else
                    fila = dtTemp.Select(Col1 & " = '" & DataGrid1.Item(DataGrid1.CurrentRowIndex, 0) & "' AND " & Col2 & " = " & DataGrid1.Item(DataGrid1.CurrentRowIndex, 1))
                End If

            Else 'Columna de llave primaria sencilla
                fila = dtTemp.Select(Col1 & " = '" & DataGrid1.Item(DataGrid1.CurrentRowIndex, 0) & "'")

            End If

            'Si el tipo de dato de la columna principal es numérica
        Else

            If Col2 <> "" Then

                If dtAyuda.Columns(Col2).DataType.Equals(System.Type.GetType("System.String")) Or dtAyuda.Columns(Col2).DataType.Equals(System.Type.GetType("System.DateTime")) Then
                    fila = dtTemp.Select(Col1 & " = " & DataGrid1.Item(DataGrid1.CurrentRowIndex, 0) & " AND " & Col2 & " = '" & DataGrid1.Item(DataGrid1.CurrentRowIndex, 1) & "'")
                Else
                    fila = dtTemp.Select(Col1 & " = " & DataGrid1.Item(DataGrid1.CurrentRowIndex, 0) & " AND " & Col2 & " = " & DataGrid1.Item(DataGrid1.CurrentRowIndex, 1))
                End If

            Else
                fila = dtTemp.Select(Col1 & " = " & DataGrid1.Item(DataGrid1.CurrentRowIndex, 0))
            End If

        End If

        ' Only the first match is kept. With none, RowSelected keeps its previous value.
        If fila.Length <> 0 Then
            RowSelected = fila(0)
        End If

        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Closes without touching RowSelected.
    ''' </summary>
    Private Sub btncancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btncancelar.Click
        Me.Dispose()
    End Sub

    Private Sub DataGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter in the grid accepts the current row, just like the button.
            btnaceptar_Click(MouseButtons, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' A double-click anywhere on the grid accepts the current row.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        btnaceptar_Click(MouseButtons, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Enter in the filter box accepts whatever row is current in the grid.
    ''' </summary>
    Private Sub txtfiltro_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtfiltro.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnaceptar_Click(MouseButtons, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Handler for EnterDown from the column styles that AutoSize creates.
    ''' </summary>
    Private Sub DataGrid1_EnterDown()
        btnaceptar_Click(MouseButtons, EventArgs.Empty)
    End Sub
End Class
End Namespace
#End Region
