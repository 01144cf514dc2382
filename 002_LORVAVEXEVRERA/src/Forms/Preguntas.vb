' Lets a user submit questions, review the questions stored in table FALLAS__, and browse forum
' entries, all shown in one DataGrid. Load shrinks the form and opens oConn, and the first
' Activated disposes the form unless the caller has set userInitials, userName and userLevel. The
' list buttons call loadQuestions or loadFAQs, which build a query and hand it to CargaDataGrig to
' refill ds and the grid. Opening a row passes it to Preguntar and then reloads whichever list
' displayedGrid records.
Imports Microsoft.VisualBasic
Namespace Forms
Public Class Preguntas

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Opened by Conectar on Load and closed on Closed; the grid queries use their own adapter
    ''' connection instead.
    ''' </summary>
    Dim oConn As New SqlClient.SqlConnection
    ''' <summary>
    ''' Replaced on every grid load and read by the double-click handler, so the row it opens comes
    ''' from the most recent query.
    ''' </summary>
    Dim ds As DataSet
    Public userInitials As String
    Public userName As String
    Public userLevel As String
    ''' <summary>
    ''' 0 means the question list is showing and 1 the forum list; it decides which query reloads
    ''' after a row is viewed.
    ''' </summary>
    Dim displayedGrid As Integer = 0
    ''' <summary>
    ''' Makes the user-field check in Activated run only on the first activation.
    ''' </summary>
    Dim inicio As Boolean = True

    'Metodo que carga los datos en el grid
    Private Sub CargaDataGrig(ByVal sSQL As String, ByVal ParamArray NombreCampos() As String)

        Dim det() As DataGridTextBoxColumn
        Dim ts As New DataGridTableStyle
        Dim DataAdapt As SqlClient.SqlDataAdapter
        Dim dCol As DataColumn
        Dim nCols, nCount As Integer


        Try
            ' The adapter opens and closes its own connection from the configured string on Fill.
            DataAdapt = New SqlClient.SqlDataAdapter(sSQL, [GLOBAL].CONFIG.CONN_STRING_PASS)
            ds = New DataSet
            DataAdapt.MissingSchemaAction = MissingSchemaAction.AddWithKey
            DataAdapt.Fill(ds)

        Catch Excep As Exception
            MessageBox.Show(Excep.Message)
            ' A failed query still leaves an empty Tables(0), so the later ds.Tables(0) reads see
            ' zero rows instead of failing.
            ds = New DataSet
            ds.Tables.Add()
            dgLista.DataSource = ds.Tables(0)
            Exit Sub
        End Try

        nCols = NombreCampos.Length
        ReDim det(nCols)
        ' The style applies only while its MappingName matches the bound table's name.
        ts.MappingName = ds.Tables(0).TableName
        ts.ReadOnly = True
        dgLista.DataSource = ds.Tables(0)

        For nCount = LBound(NombreCampos) To UBound(NombreCampos)
            det(nCount) = New DataGridTextBoxColumn
            det(nCount).HeaderText = NombreCampos(nCount)
            ' Headers pair with result columns by position, so "ESTATUS" maps to the fourth
            ' column, the CASE label. Only as many styles as headers are added, so the remaining
            ' columns are not shown but stay in each row.
            dCol = ds.Tables(0).Columns(nCount)

            det(nCount).MappingName = dCol.ColumnName
            Try
                ' Splits the grid width evenly after a 56-pixel margin, e.g. width 556 with 5
                ' headers gives (556-56)/5 = 100 per column.
                det(nCount).Width = (dgLista.Width - 56) / nCols
            Catch ex As Exception
            End Try
            ts.GridColumnStyles.Add(det(nCount))
        Next
        Try
            dgLista.TableStyles.Clear()
            dgLista.TableStyles.Add(ts)
            dgLista.CaptionVisible = False
        Catch ex As Exception
            MsgBox(ex)
        End Try
    End Sub
    'Fin del metodo de carga de datos en el grid

    'Metodo de conexion
    Private Sub Conectar()
        Dim sqlConx As SqlClient.SqlConnection = oConn
        sqlConx.ConnectionString = [GLOBAL].CONFIG.CONN_STRING_PASS
        sqlConx.Open()
    End Sub
    'Fin del metodo de conexion

    'Procedimiento que regresa el form a su posicion original
    Private Sub RegresaPantalla()
        ' Compact size with the list hidden; loadQuestions and loadFAQs enlarge it to 590 by 428.
        Me.Width = 256
        Me.Height = 196
        gbSeleccion.Visible = False
    End Sub

    'Evento de carga del form para conectarse
    Private Sub frmPreguntas_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        RegresaPantalla()
        Try
            Conectar()
        Catch Excep As Exception
            MessageBox.Show("No se pudo establecer la conexión al servidor.")
            ' If the connection cannot open, the form is disposed and Return skips Show.
            Me.Dispose()
            Return
        End Try
        Me.Show()
    End Sub

    'Evento click para el boton de revisar preguntas
    Private Sub btnRevisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRevisar.Click
        displayedGrid = 0
        loadQuestions()
    End Sub

    'Evento click al salir y regresar a la pantalla principal
    Private Sub btnSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        RegresaPantalla()
        btnPreguntar.Focus()
    End Sub

    'Evento de cerrado del form
    Private Sub frmPreguntas_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        'Cierra la conexion
        oConn.Close()
    End Sub

    'Evento de doble click en el datagrid
    Private Sub dgLista_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgLista.DoubleClick, btnSeleccionar.Click

        Dim selForm As Preguntar
        'Valida que hayan registros que procesar
        If ds.Tables(0).Rows.Count = 0 OrElse ds.Tables(0).Rows.Count < dgLista.CurrentRowIndex Then
            MsgBox("No hay preguntas")
            Exit Sub
        End If

        selForm = New Preguntar
        With selForm
            'Datos a enviar al form
            .Fila = ds.Tables(0).DefaultView(dgLista.CurrentRowIndex).Row
            ' Passing the Columns lets Preguntar read every column of the query, including those
            ' the grid hides.
            .Columnas = ds.Tables(0).Columns
            .Editar = False
            .AllowAnswerEdit = True
            .userInitials = Me.userInitials
            .userName = Me.userName
            .userLevel = Me.userLevel
            'Muestra el form
            .ShowDialog()
        End With

        'Actualiza el grid dependiendo de cual grid debe cargar
        If displayedGrid = 0 Then
            loadQuestions()
        Else
            loadFAQs()
        End If

    End Sub
    'Fin del evento doble click

    'Evento click para el boton de preguntar
    Private Sub btnPreguntar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreguntar.Click
        Dim selForm As New Preguntar

        'Esconde la pantalla principal
        RegresaPantalla()

        'Inserta una pregunta o sugerencia
        With selForm
            ' Editar True with no Fila set opens Preguntar for a new entry, and no grid reload
            ' follows.
            .Editar = True
            .userInitials = Me.userInitials
            .userName = Me.userName
            .userLevel = Me.userLevel
            .ShowDialog()
        End With
    End Sub

    Private Sub btnTemaGral_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTemaGral.Click
        displayedGrid = 1
        loadFAQs()
    End Sub

    ''' <summary>
    ''' Focusing either list button collapses the form, so the grid is hidden again until a click
    ''' reloads it.
    ''' </summary>
    Private Sub btnRevisar_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTemaGral.GotFocus, btnRevisar.GotFocus
        RegresaPantalla()
    End Sub

    Private Sub btnPreguntar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnSalirTotal.KeyDown, btnTemaGral.KeyDown, btnRevisar.KeyDown, btnPreguntar.KeyDown, btnConfig.KeyDown
        ' Escape on the main buttons closes the whole form.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If
    End Sub

    Private Sub dgLista_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnSalir.KeyDown, dgLista.KeyDown, gbSeleccion.KeyDown, btnSeleccionar.KeyDown
        ' Escape inside the list only collapses back to the compact view.
        If e.KeyCode = Keys.Escape Then
            'Esconde la pantalla principal
            RegresaPantalla()
            btnPreguntar.Focus()
            Exit Sub
        End If

    End Sub

    Private Sub btnSalirTotal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalirTotal.Click
        Me.Dispose()
    End Sub

    Private Sub loadQuestions()
        'Carga el programa de preguntas
        Dim sSQL As String
        ' The CASE turns status 1 or 2 into a label. Entries of type 'T' are forum entries and are
        ' left out of this query.
        sSQL = "SELECT f.FOLIO___, f.DESCR1__, f.NOMSIS__, case f.STATUS__ when 1 then 'NUEVA' when 2 then 'CONTESTADA' end, f.FECHA___, f.CVESIS__, f.DESCR2__,f.HORA____,f.INIRES__,f.NOMRES__,f.SISREA__,f.NOMREA__,f.RESP1___,f.RESP2___,f.TIPEVE__, f.STATUS__, f.INICIA__, f.NOMBRE__ FROM FALLAS__ f WHERE f.TIPEVE__ <>'T' "


        'Validar acceso de super usuario
        If userLevel <> "1" Then
            ' Users whose level is not "1" see only the rows they started. Single quotes are
            ' doubled before the initials are embedded, e.g. O'B becomes O''B.
            sSQL += "and f.inicia__='" & Replace(userInitials, "'", "''") & "' "
        End If

        sSQL += "order by f.folio___"
        ' Only the first five query columns get headers, so only those appear in the grid.
        CargaDataGrig(sSQL, "FOLIO", "PREGUNTA", "TEMA", "ESTATUS", "FECHA")
        Me.Width = 590
        Me.Height = 428
        gbSeleccion.Text = "Selección de Preguntas"
        gbSeleccion.Visible = True
        gbSeleccion.Focus()
    End Sub

    Private Sub loadFAQs()
        'Carga el programa de preguntas
        Dim sSQL As String
        ' Forum entries are listed for every user, with no level or initials filter.
        sSQL = "SELECT f.FOLIO___, f.DESCR1__, f.NOMSIS__, case f.STATUS__ when 1 then 'NUEVA' when 2 then 'CONTESTADA' end, f.FECHA___, f.CVESIS__, f.DESCR2__,f.HORA____,f.INIRES__,f.NOMRES__,f.SISREA__,f.NOMREA__,f.RESP1___,f.RESP2___,f.TIPEVE__, f.STATUS__, f.INICIA__, f.NOMBRE__ FROM FALLAS__ f WHERE f.TIPEVE__ ='T' order by f.folio___"
        CargaDataGrig(sSQL, "FOLIO", "PREGUNTA", "TEMA", "ESTATUS", "FECHA")
        Me.Width = 590
        Me.Height = 428
        gbSeleccion.Text = "Selección de Foro de Discusion"
        gbSeleccion.Visible = True
        gbSeleccion.Focus()
    End Sub


    Private Sub btnConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnConfig.Click
        ' Opening the subject form first collapses this form to its compact size.
        Dim configform As New frmFAQSubjects

        RegresaPantalla()

        With configform
            .ShowDialog()
        End With
    End Sub

    Private Sub Preguntas_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Each missing caller field shows its own message and disposes the form. They are checked
        ' in order, so only the first missing one is reported.
        If inicio Then
            inicio = False
            If Me.userInitials Is Nothing Then
                MessageBox.Show("Se deben especificar las iniciales del usuario en la propiedad 'userInitials'", "Error interno")
                Me.Dispose()
            Else
                If Me.userName Is Nothing Then
                    MessageBox.Show("Se debe especificar el nombre del usuario en la propiedad 'userName'", "Error interno")
                    Me.Dispose()
                Else
                    If Me.userLevel Is Nothing Then
                        MessageBox.Show("Se debe especificar el nivel del usuario en la propiedad 'userLevel'", "Error interno")
                        Me.Dispose()
                    Else
                    End If
                End If
            End If

        Else


        End If
    End Sub
End Class
End Namespace
