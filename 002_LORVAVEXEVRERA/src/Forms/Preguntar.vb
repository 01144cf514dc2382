Imports System.ComponentModel.Component
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.Components
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess

Namespace Forms
''' <summary>
''' Form that runs in one of three modes, chosen by public fields set before it is shown. Editar
''' creates a new FALLAS__ record. AllowAnswerEdit answers the record in Fila. Otherwise Fila is
''' only displayed. Load arranges the controls for the mode, CargaDatos copies Fila into them, and
''' btnGrabar sends the save to createQuestion or answerQuestion.
''' </summary>
Public Class Preguntar

    ''' <summary>
    ''' Must be set together with Columnas before the form is shown in answer or view mode, because
    ''' CargaDatos reads both; in create mode createQuestion replaces it with a new row of ds2.
    ''' </summary>
    Public Fila As DataRow      ' Contiene la fila de la tabla FOLIOS clickeada para su modificación
    ''' <summary>
    ''' Receives the dbTEMAS row found by the two LostFocus lookups and is read only there.
    ''' </summary>
    Private drResultados As DataRow
    Public Columnas As DataColumnCollection     'Colección de las columnas de la tabla
    ''' <summary>
    ''' When True, Load fills ds2 and shrinks the form to the question area; createQuestion needs
    ''' ds2, so this must be True whenever AllowAnswerEdit is False and a record is to be created.
    ''' </summary>
    Public Editar As Boolean            ' Indica si se quiere crear una Pgta ó si se modificará

    Public oConn2 As SqlConnection
    ''' <summary>
    ''' Filled in Load from a SELECT * over FALLAS__, so that sSQLAuto, once bound to it in
    ''' createQuestion, can build the INSERT from that schema.
    ''' </summary>
    Private da As SqlDataAdapter
    Private sSQL As New SqlCommand
    ''' <summary>
    ''' Generates the adapter's insert command once its DataAdapter property is set in
    ''' createQuestion.
    ''' </summary>
    Private sSQLAuto As New SqlCommandBuilder
    Private ds2 As DataSet   'DataSet que se va a llenar con los resultados
    Private dtAyuda As DataTable
    ''' <summary>
    ''' Holds the type buttons by index so Seleccionado can point at one; unassigned slots are
    ''' Nothing, so any loop over it must skip them.
    ''' </summary>
    Private RdoButtons(5) As RadioButton
    ''' <summary>
    ''' Index in RdoButtons of the checked type button, kept current by rdoFalla_CheckedChanged;
    ''' stays 0 (rdoPregunta) until a change is seen.
    ''' </summary>
    Private Seleccionado As Integer = 0
    Public AllowAnswerEdit As Boolean 'Indica si el form se va a usar para contestar una pregunta
    Public userInitials, userName, userLevel As String
    ''' <summary>
    ''' Lets Preguntar_Activated set the answer focus only on the first activation.
    ''' </summary>
    Private inicio As Boolean = True
    ''' <summary>
    ''' Copied from STATUS__ by CargaDatos; "1" means still open, which btnDelete uses to decide
    ''' whose initials may delete.
    ''' </summary>
    Private QuestionStatus As String
    ''' <summary>
    ''' INICIA__ of the loaded row, the initials of the user who created it, compared in btnDelete.
    ''' </summary>
    Private UserInitialsCreation As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.RdoButtons(0) = Me.rdoPregunta
        Me.RdoButtons(1) = Me.rdoSugerencia
        ' Slot 2 is left empty so the other buttons keep their positions; createQuestion maps the
        ' checked button by its name, not by its index.
        Me.RdoButtons(2) = Nothing
        Me.RdoButtons(3) = Me.rdoComentario
        Me.RdoButtons(4) = Me.rdoTemaGral
    End Sub

    ''' <summary>
    ''' In create mode it loads FALLAS__ into ds2, hides the answer group and the folio, date and
    ''' time fields, and shrinks and recentres the form; otherwise it locks the fields for view or
    ''' answer mode and loads Fila.
    ''' </summary>
    Private Sub frmPreguntar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tbTemporal As New TextBox
        Me.lblSistema.Text = ""
        Me.lblResponde.Text = ""
        Me.lblSistemaRespuesta.Text = ""
        If Me.Editar Then
            oConn2 = New SqlConnection
            oConn2.ConnectionString = [GLOBAL].CONFIG.CONN_STRING_PASS
            ' abrir la conexión
            oConn2.Open()
            sSQL.CommandText = "SELECT * FROM FALLAS__ ORDER BY FOLIO___"
            da = New SqlDataAdapter(Me.sSQL.CommandText, [GLOBAL].CONFIG.CONN_STRING_PASS)
            Try
                ds2 = New DataSet
                ' AddWithKey brings the primary key and auto-increment flags into ds2, which
                ' createQuestion checks when defaulting columns and the command builder needs to
                ' build the insert.
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da.Fill(ds2)
                ' Moves the report group up by the folio label's height and the buttons up by the
                ' answer group plus that label, so they close the gaps left by the hidden
                ' controls.
                Me.gbReporte.Top -= Me.lblFolio.Height
                Me.gbboton.Top -= (Me.gbRespuesta.Height + Me.lblFolio.Height)
                Me.lblStatus.Top = Me.gbboton.Top
                Dim Altura As Integer = Me.Height
                ' New height is just the two visible groups plus 45 pixels for the frame.
                Me.Height = Me.gbReporte.Height + Me.gbboton.Height + 45
                ' Shifts the form down by half the height removed so it stays centred on the same
                ' point; going from 600 to 400 pixels moves Top 100 pixels down.
                Me.Top += (Altura - Me.Height) / 2
                Me.gbRespuesta.Visible = False
                Me.txtFolio.Visible = False
                Me.lblFolio.Visible = False
                Me.rdoPregunta.Select()
                Me.txtSistema.Select()
                Me.txtFecha.Visible = False
                Me.txtHora.Visible = False
                Me.Label10.Visible = False
                Me.Label11.Visible = False
                Me.Label12.Visible = False
                Me.lblAskedBy.Visible = False
                ' A record being created has nothing stored yet to delete.
                Me.btnDelete.Enabled = False
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
            oConn2.Close()
        Else
            ' View mode locks every input with ReadOnly; answer mode disables the question inputs
            ' and unlocks only the answer ones.
            If Me.AllowAnswerEdit = False Then
                Me.DesactivaCaptura()
                Me.CargaDatos()
            Else
                Me.DisableQuestionFields()
                Me.CargaDatos()
            End If
        End If
    End Sub

    ''' <summary>
    ''' In create mode the form stays open after saving so another question can be entered; in
    ''' answer mode it closes only when answerQuestion returns True.
    ''' </summary>
    Private Sub btnGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGrabar.Click
        If Me.AllowAnswerEdit = False Then
            createQuestion()
        Else
            If answerQuestion() Then
                MyBase.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads MAX(FOLIO___) from the server; COALESCE makes an empty table give 0. It also returns 0
    ''' when ds2 is Nothing, and after a caught error it returns the function's default of 0.
    ''' createQuestion adds one to get the next folio.
    ''' </summary>
    Private Function GetLastFolio_() As Integer
        Dim oFILA As DataRow
        Dim Numero As Integer
        Try
            If Me.ds2 IsNot Nothing Then
                Dim dtFolio As DataTable = SqlHelper.ExecuteDatatable("SELECT COALESCE(MAX(FOLIO___), 0) AS FOLIO___ FROM FALLAS__", [GLOBAL].CONFIG.CONN_STRING_PASS)
                If dtFolio.Rows.Count > 0 Then
                    oFILA = dtFolio.Rows(0)
                    Numero = oFILA("FOLIO___")
                End If
            Else
                Numero = 0
            End If
            GetLastFolio_ = Numero
        Catch ex As Exception
            MessageBox.Show("GetLastFolio_: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Shared by the four type buttons. A change fires once for the button being cleared and once
    ''' for the one being checked, and after the second event Seleccionado ends on the checked
    ''' button.
    ''' </summary>
    Private Sub rdoFalla_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoPregunta.CheckedChanged, rdoSugerencia.CheckedChanged, rdoTemaGral.CheckedChanged, rdoComentario.CheckedChanged
        Dim ctr As Integer = 0
        Dim flag As Boolean = False
        ' Stops at the first checked button or at the end of the array; if none is checked,
        ' Seleccionado keeps its previous value.
        Do Until flag Or ctr >= Me.RdoButtons.GetLength(0)
            If Not Me.RdoButtons(ctr) Is Nothing Then
                If Me.RdoButtons(ctr).Checked Then
                    flag = True
                    Seleccionado = ctr
                End If
            End If
            ctr += 1
        Loop
    End Sub

    ''' <summary>
    ''' The Text properties are passed ByRef, so VB writes the picked code and name back into the
    ''' textbox and label when ayudaSistema returns.
    ''' </summary>
    Private Sub txtSistema_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSistema.DoubleClick
        ayudaSistema(Me.txtSistema.Text, Me.lblSistema.Text)
    End Sub

    Private Sub txtSistema_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSistema.KeyDown
        If e.KeyCode = Keys.F4 Then
            Call ayudaSistema(Me.txtSistema.Text, Me.lblSistema.Text)
        End If
    End Sub

    ''' <summary>
    ''' Turns Enter into a Tab keystroke so the user moves to the next field instead of triggering
    ''' anything else.
    ''' </summary>
    Private Sub frmPreguntar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim key As Short
        If e.KeyCode = Keys.Enter Then
            Keysend.Sendkey("{TAB}", key)
        End If
    End Sub

    ''' <summary>
    ''' Checks the typed subject code against dbTEMAS when focus leaves. Non-numeric text blanks the
    ''' label, which createQuestion rejects. An unknown number leaves the table empty, so Rows(0)
    ''' throws and the catch shows "Clave Desconocida", which also blocks saving.
    ''' </summary>
    Private Sub txtSistema_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSistema.LostFocus
        lblStatus.Text = ""

        If IsNumeric(Me.txtSistema.Text.Trim) = False Then
            Me.lblSistema.Text = ""
            Exit Sub
        End If

        ' In view mode the box is ReadOnly and its label already came from Fila, so no lookup is
        ' made.
        If Me.txtSistema.ReadOnly = False Then
            Dim arrSistema As DataTable
            If Trim(txtSistema.Text) <> "" Then
                Me.sSQL.CommandText = "SELECT * FROM dbTEMAS WHERE id = " & Trim(Me.txtSistema.Text.Trim)
                arrSistema = SqlHelper.ExecuteDatatable(Me.sSQL.CommandText, [GLOBAL].CONFIG.CONN_STRING_PASS)
                Try
                    Me.drResultados = arrSistema.Rows(0)
                    ' Writes back the id as the table holds it, so the box shows the stored key.
                    Me.txtSistema.Text = Me.drResultados.Item("id")
                    Me.lblSistema.Text = Me.drResultados.Item("DESSIS99")
                Catch ex As Exception
                    Me.lblSistema.Text = "Clave Desconocida"
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the F4 hint for the two subject boxes. Outside answer mode, when txtFolio is ReadOnly
    ''' (as DesactivaCaptura leaves it), any listed box that gets focus passes it on to btnSalir, so
    ''' nothing can be typed.
    ''' </summary>
    Private Sub txtFolio_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSistema.GotFocus, txtSistemaRespuesta.GotFocus, txtResponde.GotFocus, txtDescripcion.GotFocus, txtDetalles.GotFocus, txtDetallesRespuesta.GotFocus, txtDescripcionRespuesta.GotFocus, txtFolio.GotFocus, txtFecha.GotFocus, txtHora.GotFocus
        If TypeOf sender Is TextBox Then
            Select Case CType(sender, TextBox).Name
                Case "txtSistema", "txtSistemaRespuesta"
                    Me.lblStatus.Text = "<F4-Ayuda de Temas> "
            End Select
        End If

        If Me.AllowAnswerEdit = False Then
            If Me.txtFolio.ReadOnly Then
                Me.btnSalir.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the Funciones.ayudaF4x_ picker over all subjects from CLS_TEMA, starting at
    ''' SystemCode. When it returns no row, both arguments keep the values they had.
    ''' </summary>
    Private Sub ayudaSistema(ByRef SystemCode As String, ByRef SystemName As String)
        Try
            Dim arrArea As DataTable = CLS_TEMA.GetAllSubjects_()
            Dim drArea As DataRow
            drArea = Funciones.ayudaF4x_(arrArea, SystemCode, "Ayuda de sistemas",
                "id", "Clave", "DESSIS99", "Descripción", "", "", "", "")
            If Not drArea Is Nothing Then
                SystemCode = drArea.Item("id")
                SystemName = drArea.Item("DESSIS99")
            End If
        Catch ex As Exception
            MessageBox.Show("ayudaSistema: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears only controls directly inside the two group boxes whose exact type is TextBox, so
    ''' nested controls and TextBox subclasses keep their text; then it empties the labels and puts
    ''' the selection back on Pregunta and the subject box.
    ''' </summary>
    Private Sub Clear()
        Dim ctr As Integer
        Dim contenedor As Type
        Dim Nombre As String

        For ctr = 0 To Me.gbReporte.Controls.Count - 1
            contenedor = Me.gbReporte.Controls(ctr).GetType
            Nombre = contenedor.ToString
            Select Case Nombre
                Case "System.Windows.Forms.TextBox"
                    gbReporte.Controls(ctr).Text = ""
            End Select
        Next

        For ctr = 0 To Me.gbRespuesta.Controls.Count - 1
            contenedor = Me.gbRespuesta.Controls(ctr).GetType
            Nombre = contenedor.ToString
            Select Case Nombre
                Case "System.Windows.Forms.TextBox"
                    gbRespuesta.Controls(ctr).Text = ""
            End Select
        Next
        lblSistema.Text = ""
        lblResponde.Text = ""
        lblSistemaRespuesta.Text = ""
        rdoPregunta.Select()
        txtSistema.Select()
    End Sub

    ''' <summary>
    ''' Before filling the controls, each null column of Fila gets a default for its type, because
    ''' assigning DBNull to a Text property would throw. FECHA___ gets today's date, HORA____ the
    ''' current time of day and other date columns Now. This changes Fila itself, and types not
    ''' listed, such as integers, stay null.
    ''' </summary>
    Private Sub CargaDatos()
        Try
            Dim indice As Integer
            For indice = 0 To Columnas.Count - 1
                If Fila.IsNull(indice) Then
                    Select Case Columnas(indice).DataType.ToString
                        Case "System.String" : Fila(indice) = " "
                        Case "System.Boolean" : Fila(indice) = False
                        Case "System.Byte", "System.SByte" : Fila(indice) = CByte(0)
                        Case "System.Char" : Fila(indice) = " "c
                        Case "System.DateTime", "System.TimeSpan"
                            If Columnas(indice).ColumnName = "FECHA___" Then
                                Fila(indice) = Now.Date
                            Else
                                If Columnas(indice).ColumnName = "HORA____" Then
                                    Fila(indice) = Now.TimeOfDay
                                Else
                                    Fila(indice) = Now
                                End If
                            End If
                        Case "System.Decimal", "System.Double", "System.Single" : Fila(indice) = 0
                    End Select
                End If
            Next
            ' The one-letter type code picks the radio button; "F" selects none and leaves the
            ' current choice, and any unknown code falls back to Pregunta.
            Select Case Fila.Item("TIPEVE__")
                Case "P" : Me.rdoPregunta.Select()
                Case "S" : Me.rdoSugerencia.Select()
                Case "F"
                Case "C" : Me.rdoComentario.Select()
                Case "T" : Me.rdoTemaGral.Select()
                Case Else : Me.rdoPregunta.Select()
            End Select
            Me.txtFolio.Text = Fila.Item("FOLIO___")
            Me.txtDescripcion.Text = Fila.Item("DESCR1__")
            Me.txtSistema.Text = Fila.Item("CVESIS__")
            Me.lblSistema.Text = Fila.Item("NOMSIS__")
            Me.txtDescripcion.Text = Fila.Item("DESCR1__")
            Me.txtDetalles.Text = Fila.Item("DESCR2__")
            Me.txtFecha.Text = Fila.Item("FECHA___")
            Me.txtHora.Text = Fila.Item("HORA____")
            Me.txtResponde.Text = Fila.Item("INIRES__")
            Me.lblResponde.Text = Fila.Item("NOMRES__")
            Me.lblAskedBy.Text = Fila.Item("NOMBRE__")
            ' In answer mode a blank responder defaults to the current user; a null INIRES__ has
            ' become " " above, which trims to empty, so it gets userInitials.
            If Me.txtResponde.Text.Trim.Length = 0 Then
                If Me.AllowAnswerEdit = True Then
                    Me.txtResponde.Text = Me.userInitials
                End If
            End If
            If Me.lblResponde.Text.Trim.Length = 0 Then
                If Me.AllowAnswerEdit = True Then
                    Me.lblResponde.Text = Me.userName
                End If
            End If
            Me.txtSistemaRespuesta.Text = Fila.Item("SISREA__")
            Me.lblSistemaRespuesta.Text = Fila.Item("NOMREA__")
            ' A response subject of "0" or blank counts as unset, and in answer mode it is
            ' prefilled with the question's subject and name.
            If Me.txtSistemaRespuesta.Text.Trim = "0" Or Me.txtSistemaRespuesta.Text.Trim.Length = 0 Then
                If Me.AllowAnswerEdit = True Then
                    Me.txtSistemaRespuesta.Text = Me.txtSistema.Text
                    Me.lblSistemaRespuesta.Text = Me.lblSistema.Text
                End If
            End If
            Me.txtDetallesRespuesta.Text = Fila.Item("RESP2___")
            Me.txtDescripcionRespuesta.Text = Fila.Item("RESP1___")

            Me.QuestionStatus = Fila.Item("STATUS__")
            Me.UserInitialsCreation = Fila.Item("INICIA__")
            ' General-topic rows are always FAQ, so the box is checked and locked; answerQuestion
            ' then keeps TIPEVE__ as 'T'.
            If Me.rdoTemaGral.Checked Then
                Me.cboIsFaq.Checked = True
                Me.cboIsFaq.Enabled = False
                Me.Label1.Enabled = False
            End If
            If Me.AllowAnswerEdit Then
                Me.txtDescripcionRespuesta.Focus()
            End If
            ' Only users whose level is "1" may save or delete general-topic rows.
            If userLevel <> "1" And Fila.Item("TIPEVE__") = "T" Then
                btnGrabar.Enabled = False
                btnDelete.Enabled = False
            End If
        Catch ex As Exception
            MessageBox.Show("Error en CargaDatos: " & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' View mode: every input is made ReadOnly and saving is disabled, leaving only exit, delete
    ''' and comments.
    ''' </summary>
    Private Sub DesactivaCaptura()
        Me.txtSistema.ReadOnly = True
        Me.rdoPregunta.Enabled = False
        Me.rdoSugerencia.Enabled = False
        Me.rdoComentario.Enabled = False
        Me.rdoTemaGral.Enabled = False
        Me.txtDescripcion.ReadOnly = True
        Me.txtDetalles.ReadOnly = True
        Me.txtFecha.ReadOnly = True
        Me.txtHora.ReadOnly = True
        Me.txtResponde.ReadOnly = True
        Me.txtSistemaRespuesta.ReadOnly = True
        Me.txtDescripcionRespuesta.ReadOnly = True
        Me.txtDetallesRespuesta.ReadOnly = True
        Me.txtFolio.ReadOnly = True
        Me.btnGrabar.Enabled = False
    End Sub

    ''' <summary>
    ''' Answer mode: question fields get Enabled False or ReadOnly plus TabStop False so Tab skips
    ''' them, while the answer subject, description and details become editable.
    ''' </summary>
    Private Sub DisableQuestionFields()
        Me.txtSistema.Enabled = False
        Me.txtSistema.TabStop = False
        Me.rdoPregunta.Enabled = False
        Me.rdoSugerencia.Enabled = False
        Me.rdoComentario.Enabled = False
        Me.rdoTemaGral.Enabled = False
        Me.txtDescripcion.Enabled = False
        Me.txtDescripcion.TabStop = False
        Me.txtDetalles.Enabled = False
        Me.txtDetalles.TabStop = False
        Me.txtFecha.ReadOnly = True
        Me.txtFecha.TabStop = False
        Me.txtHora.ReadOnly = True
        Me.txtHora.TabStop = False
        Me.txtResponde.ReadOnly = True
        Me.txtResponde.TabStop = False
        Me.txtSistemaRespuesta.ReadOnly = False
        Me.txtSistemaRespuesta.Enabled = True
        Me.txtDescripcionRespuesta.ReadOnly = False
        Me.txtDescripcionRespuesta.Enabled = True
        Me.txtDetallesRespuesta.ReadOnly = False
        Me.txtDetallesRespuesta.Enabled = True
        Me.txtFolio.ReadOnly = True
        Me.txtFolio.TabStop = False
        Me.btnGrabar.Enabled = True
    End Sub

    Private Sub txtSistemaRespuesta_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSistemaRespuesta.KeyDown
        If e.KeyCode = Keys.F4 Then
            Call ayudaSistema(Me.txtSistemaRespuesta.Text, Me.lblSistemaRespuesta.Text)
        End If
    End Sub

    Private Sub txtSistemaRespuesta_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSistemaRespuesta.DoubleClick
        ayudaSistema(Me.txtSistemaRespuesta.Text, Me.lblSistemaRespuesta.Text)
    End Sub

    ''' <summary>
    ''' Creates a new row in ds2 from the form and inserts it through the adapter. The subject label
    ''' and the required fields are checked first, and a failed check returns before any column is
    ''' set.
    ''' </summary>
    Private Sub createQuestion()
        Dim indice As Integer
        Dim QuestionType As String
        Dim Hora, Minuto, Segundo As String
        Hora = ""
        Minuto = ""
        Segundo = ""

        'Grabamos el registro
        Me.Fila = Me.ds2.Tables(0).NewRow
        Me.Fila.BeginEdit()
        If Me.lblSistema.Text = "Clave Desconocida" Or Me.lblSistema.Text = "" Then
            MessageBox.Show("La clave introducida no es válida o no existe", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.txtSistema.Focus()
            Exit Sub
        End If

        If Trim(Me.txtSistema.Text) = "" OrElse Trim(Me.txtDescripcion.Text) = "" Then
            MessageBox.Show("Tiene que introducir los datos completos para la pregunta", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.txtSistema.Focus()
            Exit Sub
        End If

        ' Non-auto-increment columns that are still null get False, byte 0 or numeric 0; strings,
        ' chars and dates stay null unless they are set below.
        For indice = 0 To Me.ds2.Tables(0).Columns.Count - 1
            If Fila.IsNull(indice) Then
                If Me.ds2.Tables(0).Columns(indice).AutoIncrement = False Then
                    Select Case ds2.Tables(0).Columns(indice).DataType.ToString
                        Case "System.String"
                        Case "System.Boolean" : Fila(indice) = False
                        Case "System.Byte", "System.SByte" : Fila(indice) = CByte(0)
                        Case "System.Char"
                        Case "System.DateTime", "System.TimeSpan"
                        Case "System.Decimal", "System.Double", "System.Single" : Fila(indice) = 0
                    End Select
                End If
            End If
        Next
        Fila("INICIA__") = Me.userInitials
        Fila("NOMBRE__") = Me.userName
        ' The folio is the server's current maximum plus one, read at save time; a maximum of 41
        ' gives 42.
        Fila("FOLIO___") = GetLastFolio_() + 1
        Fila("CVESIS__") = Trim(Me.txtSistema.Text)
        Fila("NOMSIS__") = Trim(Me.lblSistema.Text)
        Fila("DESCR1__") = Trim(Me.txtDescripcion.Text)
        Fila("DESCR2__") = Trim(Me.txtDetalles.Text)
        ' answerQuestion later changes this to '2' when the question is answered.
        Fila("STATUS__") = 1 'Open question
        Fila("FECHA___") = Now.Date()
        ' Zero-pads each part to two digits, so 9:05:03 becomes "09:05:03"; Now is read again for
        ' each part.
        If Now.Hour.ToString.Length = 1 Then
            Hora = Hora & "0"
        End If
        If Now.Minute.ToString.Length = 1 Then
            Minuto = Minuto & "0"
        End If
        If Now.Second.ToString.Length = 1 Then
            Segundo = Segundo & "0"
        End If
        Hora = Hora & Now.Hour.ToString
        Minuto = Minuto & Now.Minute.ToString
        Segundo = Segundo & Now.Second.ToString
        Fila("HORA____") = Hora & ":" & Minuto & ":" & Segundo

        ' Maps the checked button by name to the code CargaDatos reads back; any other name gives
        ' "P".
        Select Case Me.RdoButtons(Me.Seleccionado).Name
            Case "rdoPregunta"
                QuestionType = "P"
            Case "rdoSugerencia"
                QuestionType = "S"
            Case "rdoFalla"
                QuestionType = "F"
            Case "rdoComentario"
                QuestionType = "C"
            Case "rdoTemaGral"
                QuestionType = "T"
            Case Else
                QuestionType = "P"
        End Select

        Fila("TIPEVE__") = QuestionType
        Fila.EndEdit()
        ' The builder must be bound before Update so the adapter has an insert command. The row is
        ' added to the table first so Update sees it as Added, and AcceptChanges marks it
        ' Unchanged so a later Update won't insert it again.
        Me.sSQLAuto.DataAdapter = Me.da
        Me.ds2.Tables(0).Rows.Add(Fila)
        Me.da.Update(Me.ds2)
        Me.ds2.AcceptChanges()
        MessageBox.Show("Creado Número de Folio : " & Fila.Item("FOLIO___"))
        Me.Clear()
    End Sub

    ''' <summary>
    ''' Validates the answer, then updates the row by folio with parameters. STATUS__ becomes '2',
    ''' FHARES__ takes the server's date and HRARES__ the client time as HH:mm:ss. It returns False
    ''' on a failed check or an exception, such as CInt on a non-numeric code, and True otherwise,
    ''' even when no row matched.
    ''' </summary>
    Private Function answerQuestion() As Boolean
        Try
            Dim registros_afectados As Integer
            Dim SSQL As String
            If Me.lblSistemaRespuesta.Text = "Clave Desconocida" Or Me.lblSistemaRespuesta.Text = "" Then
                MessageBox.Show("La clave introducida no es válida o no existe", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.txtSistemaRespuesta.Focus()
                Return False
            End If

            If Trim(Me.txtSistemaRespuesta.Text) = "" OrElse Trim(Me.txtDescripcionRespuesta.Text) = "" Then
                MessageBox.Show("Tiene que introducir los datos de la respuesta", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.txtSistemaRespuesta.Focus()
                Return False
            End If
            SSQL = "UPDATE FALLAS__ set SISREA__= @SISREA, NOMREA__=@NOMREA,INIRES__=@INIRES,NOMRES__=@NOMRES,STATUS__='2',FHARES__=getDate(),HRARES__=@HRARES,RESP1___=@RESP1,RESP2___=@RESP2 "
            ' Checking FAQ turns the row into a general topic; leaving it unchecked never changes
            ' an existing type.
            If Me.cboIsFaq.Checked Then
                SSQL += ",TIPEVE__='T' "
            End If
            SSQL += "where folio___=@FOLIO;"
            Using cnUpdate As New SqlConnection([GLOBAL].CONFIG.CONN_STRING_PASS)
                Using cmdUpdate As New SqlCommand(SSQL, cnUpdate)
                    cmdUpdate.Parameters.AddWithValue("@SISREA", CInt(Me.txtSistemaRespuesta.Text.Trim))
                    cmdUpdate.Parameters.AddWithValue("@NOMREA", Me.lblSistemaRespuesta.Text.Trim)
                    cmdUpdate.Parameters.AddWithValue("@INIRES", Me.txtResponde.Text.Trim)
                    cmdUpdate.Parameters.AddWithValue("@NOMRES", Me.lblResponde.Text.Trim)
                    cmdUpdate.Parameters.AddWithValue("@HRARES", Format(Now, "HH:mm:ss"))
                    cmdUpdate.Parameters.AddWithValue("@RESP1", Me.txtDescripcionRespuesta.Text.Trim)
                    cmdUpdate.Parameters.AddWithValue("@RESP2", Me.txtDetallesRespuesta.Text.Trim)
                    cmdUpdate.Parameters.AddWithValue("@FOLIO", CInt(Me.txtFolio.Text.Trim))
                    cnUpdate.Open()
                    registros_afectados = cmdUpdate.ExecuteNonQuery()
                End Using
            End Using
            If registros_afectados <> 0 Then
                MessageBox.Show("La respuesta se ha registrado correctamente")
            End If

        Catch ex As Exception
            MessageBox.Show("Error en AnswerQestion " & ex.Message & vbCrLf & ex.StackTrace)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Focus calls made in Load have no effect before the form is visible, so answer mode sets the
    ''' focus again on the first activation.
    ''' </summary>
    Private Sub Preguntar_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Me.inicio Then
            Me.inicio = False
            If Me.AllowAnswerEdit Then
                Me.txtDescripcionRespuesta.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as txtSistema_LostFocus, without the ReadOnly check, so it also runs in view
    ''' mode.
    ''' </summary>
    Private Sub txtSistemaRespuesta_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSistemaRespuesta.LostFocus
        lblStatus.Text = ""

        If IsNumeric(Me.txtSistemaRespuesta.Text.Trim) = False Then
            Me.lblSistemaRespuesta.Text = ""
            Exit Sub
        End If

        Dim arrSistema As DataTable
        Me.sSQL.CommandText = "SELECT * FROM dbTEMAS WHERE id = " & Trim(Me.txtSistemaRespuesta.Text.Trim)
        arrSistema = SqlHelper.ExecuteDatatable(Me.sSQL.CommandText, [GLOBAL].CONFIG.CONN_STRING_PASS)
        Try
            Me.drResultados = arrSistema.Rows(0)
            Me.txtSistemaRespuesta.Text = Me.drResultados.Item("id")
            Me.lblSistemaRespuesta.Text = Me.drResultados.Item("DESSIS99")
        Catch ex As Exception
            Me.lblSistemaRespuesta.Text = "Clave Desconocida"
        End Try
    End Sub

    ''' <summary>
    ''' For general-topic rows, only the creator may delete while the row is open, and only the
    ''' responder once it is answered; other types go straight to confirmation. The form closes
    ''' after any delete that doesn't throw, even if no row matched.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If rdoTemaGral.Checked Then
            If Me.QuestionStatus = "1" Then 'Open question
                If Me.userInitials <> Me.UserInitialsCreation Then
                    MessageBox.Show("Solamente el usuario que genero esta pregunta puede eliminarla")
                    Return
                End If
            Else
                If Me.userInitials <> Me.txtResponde.Text.Trim Then
                    MessageBox.Show("Solamente el usuario que contesto esta pregunta puede eliminarla")
                    Return
                End If
            End If
        End If

        If MessageBox.Show("Desea eliminar esta pregunta?", "Confirme", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then
            Exit Sub
        End If
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim registros_afectados As Integer
            Dim SSQL As String
            SSQL = "DELETE FALLAS__  where folio___=@FOLIO;"
            Using cnDelete As New SqlConnection([GLOBAL].CONFIG.CONN_STRING_PASS)
                Using cmdDelete As New SqlCommand(SSQL, cnDelete)
                    cmdDelete.Parameters.AddWithValue("@FOLIO", CInt(Me.txtFolio.Text.Trim))
                    cnDelete.Open()
                    registros_afectados = cmdDelete.ExecuteNonQuery()
                End Using
            End Using
            Me.Cursor = Cursors.Default
            If registros_afectados <> 0 Then
                MessageBox.Show("La pregunta se ha eliminado correctamente")
            End If

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("Error en btnDelete_Click " & ex.Message & vbCrLf & ex.StackTrace)
            Exit Sub
        End Try
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the Comment dialog modally with the question and answer texts, the folio and the
    ''' user's initials, then disposes it.
    ''' </summary>
    Private Sub btnComments_Click(sender As Object, e As EventArgs) Handles btnComments.Click
        Dim frm As New Comment
        frm.txtQSubject.Text = Me.lblSistema.Text.Trim
        frm.txtQDesc.Text = Me.txtDescripcion.Text.Trim
        frm.txtQDet.Text = Me.txtDetalles.Text.Trim
        frm.txtASubject.Text = Me.lblSistemaRespuesta.Text.Trim
        frm.txtADesc.Text = Me.txtDescripcionRespuesta.Text.Trim
        frm.txtADet.Text = Me.txtDetallesRespuesta.Text.Trim
        frm.qFolio = CInt(Me.txtFolio.Text)
        frm.userInitials = Me.userInitials
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Disposing the form closes it without saving anything.
    ''' </summary>
    Private Sub btnSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        MyBase.Dispose()
    End Sub

End Class
End Namespace
