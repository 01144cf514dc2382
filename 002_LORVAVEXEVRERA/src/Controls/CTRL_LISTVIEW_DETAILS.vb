' Shows a DataTable as rows and columns in the list view hosted by this user control. Assigning
' DataSource clears the list and calls AddControl, which first builds one upper-cased column per
' DataColumn and then one item per DataRow. The first column's value becomes the item text and the
' remaining values become subitems. Column widths come from measuring text with the list's font
' and only ever grow. Errors in each step are shown in a message box rather than passed to the
' caller.
Namespace Controls
Public Class CTRL_LISTVIEW_DETAILS
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Table behind the list; while it is Nothing, AddControl adds nothing.
    ''' </summary>
    Dim _dtSource As DataTable

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property DataSource() As DataTable
        Get
            Return Me._dtSource
        End Get
        Set(ByVal values As DataTable)
            Me._dtSource = values
            ' Each assignment replaces the columns and rows the list shows.
            lsvCatalogo.Clear()
            AddControl()
        End Set
    End Property

    Public ReadOnly Property FocusedItem() As ListViewItem
        Get
            Return Me.lsvCatalogo.FocusedItem
        End Get
    End Property

    ''' <summary>
    ''' Columns.Add and Items.Add append, so calling this again without clearing the list adds every
    ''' column and row a second time.
    ''' </summary>
    Public Sub AddControl()
        Try
            If (Not (_dtSource Is Nothing)) Then
                ' Columns must exist first, because CreateItems widens only columns whose index is
                ' below lsvCatalogo.Columns.Count.
                CreateColumn()
                CreateItems()
            End If
        Catch ex As Exception
            MessageBox.Show("Error en la función AddControl(" + ex.TargetSite.Name + "): " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CreateColumn()
        Try
            Dim column As DataColumn
            For Each column In _dtSource.Columns
                lsvCatalogo.Columns.Add(column.ColumnName.Trim().ToUpper(), CInt(MideString(column.ColumnName.Trim().ToUpper())), HorizontalAlignment.Left)
            Next
        Catch ex As Exception
            MessageBox.Show("Error en la funcion CreateColumn(" + ex.TargetSite.Name + "): " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function MideString(ByVal Straux As String) As Double
        Dim Grafo As Graphics
        Dim Formato As System.Drawing.StringFormat
        Dim TamaHelper As SizeF
        Dim W As Integer = 0
        Try
            Grafo = Graphics.FromHwnd(lsvCatalogo.Handle)
            Formato = New System.Drawing.StringFormat(StringFormat.GenericTypographic)
            ' Measures with the list's font, a 500-pixel wrap width and the typographic format,
            ' then adds a 20-pixel margin: a width of 63.4 gives CInt(83.4) = 83.
            TamaHelper = Grafo.MeasureString(Straux, lsvCatalogo.Font, 500, Formato)
            W = CInt(TamaHelper.Width + 20)
            Grafo.Dispose()
            Formato.Dispose()
            Return W
        Catch ex As Exception
            MessageBox.Show("Error en la función MideString(" + ex.TargetSite.Name + "): " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    Private Sub CreateItems()
        Dim item As DataRow
        Dim listViewItem As ListViewItem = Nothing
        Dim i As Integer
        Dim ancho As Double

        Try
            For Each item In _dtSource.Rows
                i = 0
                If (_dtSource.Columns.Count > 0) Then
                    Dim Columna As DataColumn
                    For Each Columna In _dtSource.Columns
                        If (i = 0) Then
                            ' Column index 0 creates the item, and later columns append subitems
                            ' to that same item.
                            listViewItem = New ListViewItem(item(Columna.ColumnName).ToString().Trim())
                        Else
                            listViewItem.SubItems.Add(item(Columna.ColumnName).ToString().Trim())

                        End If

                        ancho = MideString(item(Columna.ColumnName).ToString().Trim())
                        If (i < lsvCatalogo.Columns.Count) Then
                            ' Widths only increase, so each column ends at the widest of its
                            ' header and its cells.
                            If (lsvCatalogo.Columns(i).Width < ancho) Then
                                lsvCatalogo.Columns(i).Width = CInt(ancho)
                            End If
                        End If

                        i = i + 1
                    Next
                End If
                lsvCatalogo.Items.Add(listViewItem)
            Next
        Catch ex As Exception
            MessageBox.Show("Error en la funcion CreateItems(" + ex.TargetSite.Name + "): " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
End Namespace
