' Shows, in a grid, the rows of the ePoliza table for one account key and reference number dated
' on or before a cutoff date, with column totals and title labels giving the reference, cutoff and
' balance. The caller must set CveCtaContable, Referencia, Saldo, FhaCorte and
' lEsconderVentanaVacia before the form loads, because the Load handler reads all of them to build
' the query and the labels. LoadNumericalTotals runs after the grid receives its table, since it
' configures grid columns from the bound table's columns. Every close path calls Close and then
' Dispose on the base form.
Imports LORVAVEX.EVRERA.DataAccess

Namespace Forms
Public Class frmPagosAfactura
    Private m_CveCtaContable As String
    Private m_Referencia As String
    ''' <summary>
    ''' Starts empty; Load passes it to Convert.ToDecimal, so an unset or non-numeric value throws
    ''' into the catch, leaving the balance label unset and skipping the empty-window check.
    ''' </summary>
    Private m_Saldo As String = ""
    Private m_FhaCorte As Date
    Private m_lEsconderVentanaVacia As Boolean

#Region "Constructor"

    Public Sub New()
        MyBase.New()

        'Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The Source table is never used; this overload builds the same form as the parameterless
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal Source As DataTable)
        MyBase.New()

        'Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()
    End Sub

#End Region

    Public Property CveCtaContable() As String
        Get
            Return m_CveCtaContable
        End Get
        Set(ByVal value As String)
            m_CveCtaContable = value
        End Set
    End Property

    Public Property Referencia() As String
        Get
            Return m_Referencia
        End Get
        Set(ByVal value As String)
            m_Referencia = value
        End Set
    End Property

    Public Property Saldo() As String
        Get
            Return m_Saldo
        End Get
        Set(ByVal value As String)
            m_Saldo = value
        End Set
    End Property

    Public Property FhaCorte() As Date
        Get
            Return m_FhaCorte
        End Get
        Set(ByVal value As Date)
            m_FhaCorte = value
        End Set
    End Property

    Public Property lEsconderVentanaVacia() As Boolean
        Get
            Return m_lEsconderVentanaVacia
        End Get
        Set(ByVal value As Boolean)
            m_lEsconderVentanaVacia = value
        End Set
    End Property

    Private Sub frmPagosAFactura_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim dtiPolizas As DataTable = Nothing

        Try
            Dim strSQL As String = ""

            strSQL = "SELECT CveCtaContable as Cuenta, CONVERT(NVARCHAR,NumReferencia) as #FACTURA, CONVERT(VARCHAR(10),cast(FolioPoliza as decimal)) as FolioPoliza, "
            strSQL &= "CONVERT(NVARCHAR,NumPoliza) as NumPóliza, "
            strSQL &= "FechaPoliza, ReferenciaMovto, Cargo, Credito, "
            strSQL &= "FechaDocumento"
            strSQL &= " FROM ePoliza"
            ' Single quotes in the key values are doubled so each value stays inside its SQL
            ' string literal.
            strSQL &= " WHERE CveCtaContable= '" & Replace(CveCtaContable, "'", "''") & "' AND NumReferencia= '" & Replace(Referencia, "'", "''") & "'"
            ' The dateadd/datediff pair drops the time part of FechaPoliza, so postings at any
            ' hour of the cutoff day are included; the cutoff is sent as month/day/year text.
            strSQL &= " AND dateadd(dd, datediff(dd, 0, FechaPoliza ), 0) <=  '" & Format(FhaCorte, "MM/dd/yyyy") & "'"
            strSQL &= " AND num_Doc > 0"
            strSQL &= " ORDER BY foliopoliza, numReferencia"
            dtiPolizas = SqlHelper.ExecuteDatatable(strSQL, [GLOBAL].CONFIG.SystemConnectionString)

            GridControl.DataSource = dtiPolizas

            LoadNumericalTotals()
            TituloLabel.Text = "Factura #" & Referencia.ToString.Trim & " / Fecha De Corte: " & FhaCorte.ToShortDateString
            ' For example, a Saldo of "1234.5" displays as "SALDO:  $1,234.50 pesos", with the
            ' group and decimal separators taken from the current culture.
            Titulo2Label.Text = "SALDO:  $" & String.Format("{0:n2}", Convert.ToDecimal(Saldo)) & " pesos"

            ' When no rows came back, the form closes as soon as loading has finished, so the caller
            ' never sees it.
            If lEsconderVentanaVacia Then
                ' An empty result hides the window only when lEsconderVentanaVacia was set;
                ' otherwise an empty grid is shown.
                If dtiPolizas.Rows.Count = 0 Then
                    ' The close is queued on the message loop so it runs after this Load handler
                    ' has returned.
                    Me.BeginInvoke(New MethodInvoker(AddressOf CerrarVentanaVacia))
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("frmClientesCtaAltaAutomatica_Load: " & ex.Message)
        End Try
    End Sub

    Private Sub CerrarVentanaVacia()
        ' By the time the queued call runs the form may already have been disposed, for example by
        ' Escape or a button.
        If Me.IsDisposed Then
            Exit Sub
        End If
        Me.Close()
        MyBase.Dispose()
    End Sub

    Private Sub LoadNumericalTotals()
        Try
            Dim Table As DataTable = CType(GridControl.DataSource, DataTable)

            If Table Is Nothing OrElse Table.Columns.Count = 0 Then
                Exit Sub
            End If

            ' Each table column is looked up in GridView by the same name, so the grid must have
            ' generated a column for every column in the table.
            For Each column As DataColumn In Table.Columns
                ' Turn off the focusing for all columns
                GridView.Columns(column.ColumnName).OptionsColumn.AllowFocus = False

                If column.ColumnName = "ReferenciaMovto" Then
                    GridView.Columns(column.ColumnName).Width = 220
                End If

                ' Only Double, Integer and Int64 columns get a sum footer and currency display;
                ' columns of other types, Decimal included, keep the grid's default formatting.
                If GetType(Double).Equals(column.DataType) OrElse _
                    GetType(Integer).Equals(column.DataType) OrElse _
                    GetType(Int64).Equals(column.DataType) Then

                    GridView.Columns(column.ColumnName).Summary.Add(DevExpress.Data.SummaryItemType.Sum, column.ColumnName, "{0:c2}")
                    GridView.Columns(column.ColumnName).DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                    GridView.Columns(column.ColumnName).DisplayFormat.FormatString = "c2"
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("LoadNumericalTotals: " & ex.Message)
        End Try
    End Sub


#Region " Components and Form Events code "
    Private Sub frmPagosAFactura_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape closes and disposes the form the same way as both buttons.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
            MyBase.Dispose()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
        MyBase.Dispose()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
        MyBase.Dispose()
    End Sub
#End Region

End Class
End Namespace
