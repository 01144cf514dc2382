Namespace Components
    ''' <summary>
    ''' DataGrid of the F4 lookups: raises GridEnterPressed_ on Enter and keeps RowSelected on the
    ''' row at CurrentRowIndex of the bound view.
    ''' </summary>
    Public Class customGrid_
        Inherits System.Windows.Forms.DataGrid

        Public Event GridEnterPressed_(ByVal sender As Object, ByVal e As EventArgs)

        Private _rowSelected As DataRow

        Public Property RowSelected() As DataRow
            Get
                Return _rowSelected
            End Get
            Set(ByVal value As DataRow)
                _rowSelected = value
            End Set
        End Property

        Public ReadOnly Property VerticalScrollBarVisible() As Boolean
            Get
                Return VertScrollBar.Visible
            End Get
        End Property

        ''' <summary>Expand(-1) expands every row, which Mono's DataGrid does not take.</summary>
        Public Shadows Sub Expand(ByVal row As Integer)
            If row >= 0 Then
                MyBase.Expand(row)
            ElseIf DataSource IsNot Nothing Then
                For i As Integer = 0 To BindingContext(DataSource, DataMember).Count - 1
                    MyBase.Expand(i)
                Next
            End If
        End Sub

        ''' <summary>Does nothing while AllowNavigation is False, which Mono's DataGrid does not check.</summary>
        Public Shadows Sub NavigateTo(ByVal rowNumber As Integer, ByVal relationName As String)
            If AllowNavigation Then MyBase.NavigateTo(rowNumber, relationName)
        End Sub

        Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
            UpdateRowSelected_()
            MyBase.OnCurrentCellChanged(e)
        End Sub

        Protected Overrides Sub OnDataSourceChanged(ByVal e As EventArgs)
            MyBase.OnDataSourceChanged(e)
            UpdateRowSelected_()
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If keyData = Keys.Enter Then
                PressEnter_()
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        ''' <summary>What Enter does in the grid; Keysend calls it for "{ENTER}".</summary>
        Friend Sub PressEnter_()
            UpdateRowSelected_()
            RaiseEvent GridEnterPressed_(Me, EventArgs.Empty)
        End Sub

        Private Sub UpdateRowSelected_()
            If DataSource Is Nothing OrElse BindingContext Is Nothing Then Exit Sub
            Dim cm As CurrencyManager = TryCast(BindingContext(DataSource, DataMember), CurrencyManager)
            Dim i As Integer = CurrentRowIndex
            If cm IsNot Nothing AndAlso i >= 0 AndAlso i < cm.Count AndAlso TypeOf cm.List(i) Is DataRowView Then
                _rowSelected = CType(cm.List(i), DataRowView).Row
            End If
        End Sub
    End Class
End Namespace
