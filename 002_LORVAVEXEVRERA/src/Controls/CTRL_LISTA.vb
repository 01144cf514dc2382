' A user control that loads rows from dbMENSAJES into a grid for the user passed to its
' constructor and lets that user pick one row. On Load, ListType chooses the query: 0 keeps rows
' whose MSENDER77 equals the user's ID, and any other value keeps rows whose MCVEDES77 equals it.
' A button, a double-click or the grid's Enter event copies the chosen row's ID into _ID, raises
' SelectedClicked and then disposes the control. Handlers must therefore read SelectedValue while
' handling that event.
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess

Namespace Controls
Public Class CTRL_LISTA
    Inherits System.Windows.Forms.UserControl

    Private mUSER As CLS_USUARIO
    Private dtAVISOS As DataTable
    Public Event RegresarClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event SelectedClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Stays 0 until a row is chosen; SelectedValue returns this value.
    ''' </summary>
    Private _ID As Integer = 0
    ''' <summary>
    ''' Must be set before Load runs, because only the Load handler reads it.
    ''' </summary>
    Public ListType As Integer = 0

    Public Sub New(ByVal Usuario As CLS_USUARIO)
        MyBase.New()
        InitializeComponent()

        mUSER = Usuario

    End Sub
    Public Sub New(ByVal Usuario As CLS_USUARIO, ByVal pListType As Integer)
        MyBase.New()
        InitializeComponent()

        mUSER = Usuario
        ListType = pListType
    End Sub
    Public ReadOnly Property SelectedValue() As Integer
        Get
            Return Me._ID
        End Get
    End Property

    Private Sub CTRL_LISTA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Me.ListType = 0 Then
                ' Each query helper catches its own errors and returns Nothing, so a failed query
                ' leaves the grid bound to Nothing rather than reaching this Catch.
                dtAVISOS = GetAvisosByUser_(Me.mUSER.ID)
            Else
                dtAVISOS = GetAvisosByRecUser_(Me.mUSER.ID)
            End If

            dgBanderas.DataSource = dtAVISOS

        Catch ex As Exception
            MessageBox.Show("CTRL_LISTA_Load: " & ex.Message)
        End Try
    End Sub

    Private Sub btnSeleccionar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSeleccionar.Click
        selectRow()
    End Sub

    Private Sub btnRegresar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegresar.Click
        RaiseEvent RegresarClick(sender, New EventArgs)
    End Sub

    Private Function GetAvisosByUser_(ByVal IdUser As Integer) As DataTable
        Dim dtresult As DataTable = Nothing
        Try
            ' The inner joins drop any message whose MCVEDES77 or MSENDER77 has no matching
            ' dbTABPASS row. The integer ID is appended as text, so an ID of 15 yields "MSENDER77
            ' =15".
            Dim strSQL As String = "SELECT dbMENSAJES.ID, dbMENSAJES.MTIPO__77, dbMENSAJES.MCVEDES77, dbMENSAJES.MHRACAP77, " & _
          "dbMENSAJES.MFHAINI77, dbMENSAJES.MLINEA177, " & _
          "a.INICPW, b.INICPW as DeInicPW " & _
          "FROM dbMENSAJES INNER JOIN dbTABPASS a ON (dbMENSAJES.MCVEDES77 = a.ID) " & _
          " inner join dbTabPass b ON (dbMENSAJES.MSENDER77 = b.ID) " & _
          "WHERE (dbMENSAJES.MTIPO__77 = 'A') AND (dbMENSAJES.MSENDER77 =" & IdUser.ToString & ") " & _
            "ORDER BY dbMENSAJES.MFHAINI77 ASC"
            dtresult = SqlHelper.ExecuteDatatable(strSQL, [GLOBAL].CONFIG.CONN_STRING_PASS)
            Return dtresult
        Catch ex As Exception
            MessageBox.Show("GetAvisosByUser_: " & ex.Message)
        End Try
        Return dtresult
    End Function

    Private Function GetAvisosByRecUser_(ByVal IdUser As Integer) As DataTable
        Dim dtresult As DataTable = Nothing
        Try
            ' Same joins and ordering as GetAvisosByUser_, but this query returns MSENDER77
            ' instead of MCVEDES77 and filters on MCVEDES77.
            Dim strSQL As String = "SELECT dbMENSAJES.ID, dbMENSAJES.MTIPO__77, dbMENSAJES.MSENDER77, dbMENSAJES.MHRACAP77, " & _
          "dbMENSAJES.MFHAINI77, dbMENSAJES.MLINEA177, " & _
          "a.INICPW, b.INICPW as DeInicPW " & _
          "FROM dbMENSAJES INNER JOIN dbTABPASS a ON (dbMENSAJES.MCVEDES77 = a.ID) " & _
          " inner join dbTabPass b ON (dbMENSAJES.MSENDER77 = b.ID) " & _
          "WHERE (dbMENSAJES.MTIPO__77 = 'A') AND (dbMENSAJES.MCVEDES77 =" & IdUser.ToString() & ") " & _
              "ORDER BY dbMENSAJES.MFHAINI77 ASC"
            dtresult = SqlHelper.ExecuteDatatable(strSQL, [GLOBAL].CONFIG.CONN_STRING_PASS)
            Return dtresult
        Catch ex As Exception
            MessageBox.Show("GetAvisosByUser_: " & ex.Message)
        End Try
        Return dtresult
    End Function

    Private Sub dgBanderas_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgBanderas.CurrentCellChanged
        Dim dt As DataTable
        Dim cCELL As DataGridCell
        ' Snaps the current cell to column 0 of the current row and selects the whole row, so
        ' clicking any column selects the row.
        cCELL.RowNumber = dgBanderas.CurrentRowIndex
        cCELL.ColumnNumber = 0
        dgBanderas.CurrentCell = cCELL
        dgBanderas.Select(cCELL.RowNumber)
        dt = CType(dgBanderas.DataSource, DataTable)
        ' DefaultView is indexed instead of Rows so that the grid position maps to the row as
        ' displayed when the view is sorted. The row stored here is what selectRow and the Enter
        ' handler read.
        dgBanderas.RowSelected = dt.DefaultView(dgBanderas.CurrentRowIndex).Row
        dgBanderas.Focus()
    End Sub

    Private Sub dgBanderas_GridEnterPressed_(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgBanderas.GridEnterPressed_
        ' Follows the same steps as selectRow, triggered by the grid's Enter event.
        Dim Row As DataRow = Me.dgBanderas.RowSelected
        _ID = CInt(Row("ID"))
        RaiseEvent SelectedClicked(Me, New EventArgs)
        Me.Dispose()
    End Sub

    Private Sub dgBanderas_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles dgBanderas.Navigate

    End Sub

    Private Sub dgBanderas_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgBanderas.DoubleClick
        selectRow()
    End Sub
    ''' <summary>
    ''' Shared by the select button and the double-click, so both behave the same.
    ''' </summary>
    Private Sub selectRow()
        Dim Row As DataRow = Me.dgBanderas.RowSelected
        If Not (Row Is Nothing) Then
            _ID = CInt(Row("ID"))
            RaiseEvent SelectedClicked(Me, New EventArgs)
            ' The event handlers run before this call, which is why SelectedValue is valid only
            ' inside them.
            Me.Dispose()
        Else
            ' Reached when no row has been recorded yet, for example when the grid is empty or no
            ' cell change has occurred.
            MessageBox.Show("Seleccione un aviso para modificar", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub
End Class
End Namespace
