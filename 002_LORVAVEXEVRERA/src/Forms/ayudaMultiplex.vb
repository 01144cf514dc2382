' A multi-select lookup dialog. Before showing the form, the caller sets a DataTable, up to four
' column names with their headings, and an optional earlier selection string. On Load, the list
' view gets one column per configured field, each sized to its widest text. It also gets one
' checkable row per current table row, ordered by the first field, and rows whose first-field
' value appears in the earlier selection start checked. Accept joins the checked rows' first-field
' text with "; " into Seleccion and closes the form, so the caller reads the result after the form
' returns. All configuration must be in place before Load, because nothing rebuilds the list
' afterward.
Namespace Forms
Public Class ayudaMultiplex
    ''' <summary>
    ''' nCOLUMNAS counts the columns added in CreateColumn. cFiltro holds both the incoming
    ''' preselection and the outgoing result exposed by Seleccion.
    ''' </summary>
    Dim nCOLUMNAS As Integer = 0, cCAPTION As String = "", cFiltro As String = ""
    Dim _ROW As DataRow, dtDATOS As DataTable
    ''' <summary>
    ''' The arrays mirror Campo1..4 and Titulo1..4 by index 0..3. m_maxFilter grows by one on each
    ''' setter call with a non-empty field name, so setting the same field twice counts it twice.
    ''' </summary>
    Dim aCAMPOS(4) As String, aTITULOS(4) As String, m_maxFilter As Integer
    Public Sub New()
        MyBase.New()
        'Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Setting Caption also sets the form's title bar text.
    ''' </summary>
    Public Property Caption As String
        Get
            Caption = cCAPTION
        End Get
        Set(ByVal Value As String)
            cCAPTION = Value
            Text = cCAPTION
        End Set
    End Property

    Public ReadOnly Property SelectedRow As DataRow
        Get
            Return _ROW
        End Get
    End Property

    Public Property DataSource As DataTable
        Get
            Return dtDATOS
        End Get
        Set(Value As DataTable)
            dtDATOS = Value
        End Set
    End Property

    ''' <summary>
    ''' An empty field name leaves that column out. Campo1 is always used as the row text, the sort
    ''' key and the selection key.
    ''' </summary>
    Dim cCAMPO1 As String = "", cCAMPO2 As String = "", cCAMPO3 As String = "", cCAMPO4 As String = ""
    Dim cTITULO1 As String = "", cTITULO2 As String = "", cTITULO3 As String = "", cTITULO4 As String = ""

    Public Property Campo1 As String
        Get
            Return cCAMPO1
        End Get
        Set(Value As String)
            cCAMPO1 = Value
            aCAMPOS(0) = Value
            m_maxFilter += IIf(Value <> String.Empty, 1, 0)
        End Set
    End Property

    Public Property Titulo1 As String
        Get
            Return cTITULO1
        End Get
        Set(Value As String)
            cTITULO1 = Value
            aTITULOS(0) = Value
        End Set
    End Property

    Public Property Campo2 As String
        Get
            Return cCAMPO2
        End Get
        Set(Value As String)
            cCAMPO2 = Value
            aCAMPOS(1) = Value
            m_maxFilter += IIf(Value <> String.Empty, 1, 0)
        End Set
    End Property
    Public Property Titulo2 As String
        Get
            Return cTITULO2
        End Get
        Set(Value As String)
            cTITULO2 = Value
            aTITULOS(1) = Value
        End Set
    End Property

    Public Property Campo3 As String
        Get
            Return cCAMPO3
        End Get
        Set(Value As String)
            cCAMPO3 = Value
            aCAMPOS(2) = Value
            m_maxFilter += IIf(Value <> String.Empty, 1, 0)
        End Set
    End Property
    Public Property Titulo3 As String
        Get
            Return cTITULO3
        End Get
        Set(Value As String)
            cTITULO3 = Value
            aTITULOS(2) = Value
        End Set
    End Property

    Public Property Campo4 As String
        Get
            Return cCAMPO4
        End Get
        Set(Value As String)
            cCAMPO4 = Value
            aCAMPOS(3) = Value
            m_maxFilter += IIf(Value <> String.Empty, 1, 0)
        End Set
    End Property
    Public Property Titulo4 As String
        Get
            Return cTITULO4
        End Get
        Set(Value As String)
            cTITULO4 = Value
            aTITULOS(3) = Value
        End Set
    End Property

    Public Property Seleccion As String
        Get
            Return cFiltro
        End Get
        Set(Value As String)
            cFiltro = Value
        End Set
    End Property

    ''' <summary>
    ''' Columns are created before items so that each item's subitems line up with the headings.
    ''' </summary>
    Private Sub ayudaMultiplex_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CreateColumn()
        CreateItems()
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        Try
            For Each oItem As ListViewItem In lsvAyuda.Items
                oItem.Checked = True
            Next
        Catch ex As Exception
            MessageBox.Show("Error en la función btnSelect_Click(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnDesSelect_Click(sender As Object, e As EventArgs) Handles btnDesSelect.Click
        Try
            For Each oItem As ListViewItem In lsvAyuda.Items
                oItem.Checked = False
            Next
        Catch ex As Exception
            MessageBox.Show("Error en la función btnDesSelect_Click(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Example: checked items with text "A", "" and "B" give "A; B", with the blank one skipped.
    ''' With nothing checked, Seleccion becomes empty.
    ''' </summary>
    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        Dim oItems As ListView.CheckedListViewItemCollection, strValor As String = ""
        Try
            cFiltro = ""
            oItems = lsvAyuda.CheckedItems
            For I As Integer = 0 To oItems.Count - 1
                If oItems(I).Text.Trim <> String.Empty Then
                    strValor &= IIf(strValor.Trim = String.Empty, oItems(I).Text.Trim, "; " & oItems(I).Text.Trim)
                End If
            Next
            ' cFiltro was just cleared, so this stores strValor whenever it is non-blank.
            If strValor.Trim <> cFiltro.Trim Then
                cFiltro = strValor
            End If
            Me.Close()
        Catch ex As Exception
            MessageBox.Show("Error en la función btnDesSelect_Click(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Column 1 is added unconditionally. Columns 2–4 are added only when their field name is
    ''' non-empty, in the same order CreateItems fills subitems.
    ''' </summary>
    Private Sub CreateColumn()
        Try
            Me.lsvAyuda.Columns.Add(cTITULO1, AutoSizeCol(cCAMPO1, cTITULO1), HorizontalAlignment.Left)
            nCOLUMNAS += 1
            If cCAMPO2 <> String.Empty Then
                Me.lsvAyuda.Columns.Add(cTITULO2, AutoSizeCol(cCAMPO2, cTITULO2), HorizontalAlignment.Left)
                nCOLUMNAS += 1
            End If
            If cCAMPO3 <> String.Empty Then
                Me.lsvAyuda.Columns.Add(cTITULO3, AutoSizeCol(cCAMPO3, cTITULO3), HorizontalAlignment.Left)
                nCOLUMNAS += 1
            End If
            If cCAMPO4 <> String.Empty Then
                Me.lsvAyuda.Columns.Add(cTITULO4, AutoSizeCol(cCAMPO4, cTITULO4), HorizontalAlignment.Left)
                nCOLUMNAS += 1
            End If
        Catch ex As Exception
            MessageBox.Show("Error en la funcion CreateColumn(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CreateItems()
        Try
            ' Splitting on ";" reverses the "; " join made in btnAceptar_Click. Each piece is
            ' trimmed before comparison, so the leading space does not matter.
            Dim newRow As ListViewItem, aRows As DataRow(), aFilter() As String = Split(cFiltro, ";")
            ' The empty filter returns all current rows, with deleted ones excluded, sorted by the
            ' first field.
            aRows = dtDATOS.Select("", cCAMPO1, DataViewRowState.CurrentRows)
            For Each f As DataRow In aRows
                newRow = New ListViewItem(f(cCAMPO1).ToString.Trim)
                If cCAMPO2 <> String.Empty Then
                    newRow.SubItems.Add(f(cCAMPO2).ToString.Trim)
                End If
                If cCAMPO3 <> String.Empty Then
                    newRow.SubItems.Add(f(cCAMPO3).ToString.Trim)
                End If
                If cCAMPO4 <> String.Empty Then
                    newRow.SubItems.Add(f(cCAMPO4).ToString.Trim)
                End If
                For I As Integer = 0 To aFilter.Length - 1
                    ' A row starts checked when its trimmed first-field value equals any non-blank
                    ' piece of the earlier selection.
                    If Not aFilter(I) Is Nothing AndAlso aFilter(I).Trim <> String.Empty AndAlso f(cCAMPO1).ToString.Trim = aFilter(I).Trim Then
                        newRow.Checked = True
                    End If
                Next

                Me.lsvAyuda.Items.Add(newRow)
            Next
        Catch ex As Exception
            MessageBox.Show("Error en la funcion CreateItems(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a pixel width wide enough for the heading and every non-deleted value of col_Name,
    ''' measured in the list view's font with a 500-pixel layout width. The Graphics object comes
    ''' from the list view's handle.
    ''' </summary>
    Private Function AutoSizeCol(ByVal col_Name As String, ByVal Titulo As String) As Integer
        Dim I As Integer, Col_width As Integer = 0, Rows As Integer = dtDATOS.Rows.Count
        Dim g As Graphics = Graphics.FromHwnd(lsvAyuda.Handle), StringFormat As New StringFormat(StringFormat.GenericTypographic)
        Try
            Dim sizeF As SizeF = g.MeasureString(Titulo, lsvAyuda.Font, 500, StringFormat)
            ' The fractional measured width is converted to Integer on assignment.
            Col_width = sizeF.Width + 20
            For I = 0 To Rows - 1
                ' Reading a field of a deleted row throws, so deleted rows are skipped, matching
                ' the rows CreateItems shows.
                If dtDATOS.Rows(I).RowState = DataRowState.Deleted Then Continue For
                sizeF = g.MeasureString(dtDATOS.Rows(I)(col_Name).ToString(), lsvAyuda.Font, 500, StringFormat)
                ' Example: a heading 60 wide gives 80. A value 90 wide exceeds 80 and gives 110,
                ' while a later value 95 wide does not exceed 110. The result is 130.
                If sizeF.Width > Col_width Then
                    Col_width = sizeF.Width + 20
                End If
            Next
        Finally
            ' Finally releases the Graphics and StringFormat even if measurement throws; the
            ' exception still reaches CreateColumn's handler.
            StringFormat.Dispose()
            g.Dispose()
        End Try
        Return Col_width + 20
    End Function

End Class
End Namespace
