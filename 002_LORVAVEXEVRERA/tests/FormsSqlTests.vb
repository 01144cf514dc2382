''' <summary>
''' Dialogs that read and write the Password database, run against the SQL Server stand-in
''' (UiSqlFixture), each opened the way its caller opens it.
''' </summary>
<Collection("UI")>
Public Class FormsSqlTests

    ''' <summary>
    ''' Queues steps for the xLogin dialog that fill login and password and press Aceptar; they are
    ''' queued before the code under test opens the dialog, since ShowDialog blocks this thread, and
    ''' callers chain further steps with Then.
    ''' </summary>
    Private Shared Function SignIn(ByVal login As String, ByVal password As String, ByVal usr As Classes.CLS_USUARIO) As UiDriver
        Return UiDriver.When(Of Forms.xLogin)(Sub(d)
                                                  UiDriver.Ctl(Of TextBox)(d, "txtLogin").Text = login
                                                  UiDriver.Ctl(Of TextBox)(d, "txtPass").Text = password
                                                  UiDriver.Click(d, "btnAceptar")
                                              End Sub)
    End Function

    ''' <summary>
    ''' A login whose schedule gives no access today is refused, and a refused user object stays
    ''' empty whether the dialog is left by Cancel or by the close box.
    ''' </summary>
    <Fact>
    Public Sub Login_ScheduleRefusesADayWithoutAccess()
        Dim usr As New Classes.CLS_USUARIO
        ' After the refusal the dialog is still open, so the chained step cancels it; login_ must
        ' then return False and the schedule message must have been shown.
        Dim ui = SignIn("ben", UiSqlFixture.Password, usr).Then(Of Forms.xLogin)(Sub(d) UiDriver.Click(d, "btnCancelar"))
        Assert.False(Funciones.login_(usr))
        ' Done is called after the code under test returns, and only then are the collected
        ' message texts checked.
        ui.Done()
        Assert.Contains(ui.Messages, Function(m) m.Contains("no tiene acceso este día  de la semana"))

        Dim closed As New Classes.CLS_USUARIO
        ui = SignIn("ben", UiSqlFixture.Password, closed).Then(Of Forms.xLogin)(Sub(d) d.Close())   ' the close box, not Cancel
        Funciones.login_(closed)
        ui.Done()
        ' Leaving through the close box must not fill the user object either.
        Assert.False(closed.Existe)
    End Sub

    ''' <summary>
    ''' Types the old password, then the new one twice, moving between boxes with Enter, and checks
    ''' that only the new password matches afterwards.
    ''' </summary>
    <Fact>
    Public Sub ChPass_ChangesThePassword()
        ' The user is read from the Password database the fixture set up.
        Dim usr = Classes.CLS_USUARIO.GetUsuaurioByLogin_("cruz")
        Dim ui = UiDriver.When(Of Forms.ChPass)(Sub(d)
                                                    UiDriver.Ctl(Of TextBox)(d, "txtOld").Focus()
                                                    UiDriver.Type(UiSqlFixture.Password)
                                                    UiDriver.Key(Keys.Enter)      ' Enter moves on, as Tab
                                                    UiDriver.Type("Nueva22")
                                                    UiDriver.Key(Keys.Enter)
                                                    UiDriver.Type("Nueva22")
                                                    UiDriver.Click(d, "btnAceptar")
                                                End Sub)
        ' ChPass_ opens the dialog modally and returns once the queued steps have closed it.
        Funciones.ChPass_(usr)
        ui.Done()
        Assert.Contains(ui.Messages, Function(m) m.Contains("Contraseña actualizada"))
        Assert.True(Classes.CLS_USUARIO.ExistUsuario_("cruz", "NUEVA22"))   ' the boxes upper-case what is typed
        ' The old password must no longer match after the change.
        Assert.False(Classes.CLS_USUARIO.ExistUsuario_("cruz", UiSqlFixture.Password))
    End Sub

    <Fact>
    Public Sub ChPass_PermisosWithoutAFormKeepsTheDialog()
        ' The toolbar opens ChPass with no permissions form.
        Dim ui = UiDriver.When(Of Forms.ChPass)(Sub(d)
                                                    ' Cancelar right after Permisos only runs against an
                                                    ' open dialog, so Permisos with no form must leave
                                                    ' it open.
                                                    UiDriver.Click(d, "btnPermisos")
                                                    UiDriver.Click(d, "btnCancelar")
                                                End Sub)
        Funciones.ChPass_(Classes.CLS_USUARIO.GetUsuaurioByLogin_("cruz"))
        ui.Done()
    End Sub

    ''' <summary>
    ''' Grabar must write the name and phone to dbAGENDA.
    ''' </summary>
    <Fact>
    Public Sub Agenda_GrabarStoresTheContact()
        Dim ui = UiDriver.When(Of Forms.Agenda)(Sub(d)
                                                    UiDriver.Ctl(Of TextBox)(d, "txtNombre").Text = "LUIS RUIZ"
                                                    UiDriver.Ctl(Of TextBox)(d, "txtTelefono").Text = "5551234"
                                                    ' Grabar leaves the form open, so Salir is needed to
                                                    ' close it and let Agenda_ return.
                                                    UiDriver.Click(d, "btnGrabar")
                                                    UiDriver.Click(d, "btnSalir")
                                                End Sub)
        Funciones.Agenda_()
        ui.Done()
        ' Trim allows for padding in the stored value.
        Dim dt = UiSqlFixture.Query("SELECT TELEFONO FROM dbAGENDA WHERE NOMBRE = 'LUIS RUIZ'")
        Assert.Equal("5551234", dt.Rows(0)(0).ToString().Trim())
    End Sub

    <Fact>
    Public Sub Agenda_ContactWithoutAddressIsShownOnLeavingTheName()
        ' Inserted with name and phone only, no address, the case the form must cope with when it
        ' looks the contact up.
        UiSqlFixture.Exec("INSERT INTO dbAGENDA (NOMBRE, TELEFONO) VALUES ('EVA SOTO', '5559876')")
        Dim shown As String = Nothing
        Dim ui = UiDriver.When(Of Forms.Agenda)(Sub(d)
                                                    UiDriver.Ctl(Of TextBox)(d, "txtNombre").Focus()
                                                    ' The name box gets focus before its text is set, so
                                                    ' moving focus away later fires its leave handler.
                                                    UiDriver.Ctl(Of TextBox)(d, "txtNombre").Text = "EVA SOTO"
                                                    UiDriver.Ctl(Of TextBox)(d, "txtTelefono").Focus()   ' leaving the name looks the contact up
                                                    ' Read inside the step, while the form is still
                                                    ' open.
                                                    shown = UiDriver.Ctl(Of TextBox)(d, "txtTelefono").Text
                                                    UiDriver.Click(d, "btnSalir")
                                                End Sub)
        Funciones.Agenda_()
        ui.Done()
        Assert.Equal("5559876", shown)
    End Sub

    ''' <summary>
    ''' Nota_ stores the note under the names of the host form and of the control it is given.
    ''' </summary>
    <Fact>
    Public Sub Nota_GrabarStoresTheNoteOfTheControl()
        ' The box sits on a named form that is shown, since the stored row holds the form's name.
        Dim host As New Form With {.Name = "frmClientes"}
        Dim box As New TextBox With {.Name = "txtCliente"}
        host.Controls.Add(box)
        host.Show()
        Dim ui = UiDriver.When(Of Forms.Nota)(Sub(d)
                                                  UiDriver.Ctl(Of TextBox)(d, "txtNota").Text = "Llamar antes de las 10"
                                                  UiDriver.Click(d, "btnGrabar")
                                              End Sub)
        ' With a user the note editor opens; the next test passes a String instead, which is shown
        ' as the note.
        Funciones.Nota_(box, Classes.CLS_USUARIO.GetUsuaurioByLogin_("ana"))
        ui.Done()
        host.Dispose()
        Dim dt = UiSqlFixture.Query("SELECT FORMA, CONTROL, DESCRIPCION FROM dbNOTA_NN")
        ' The description is trimmed and taken from the first row as the saved note.
        Assert.Equal("Llamar antes de las 10", dt.Rows(0)("DESCRIPCION").ToString().Trim())
        Assert.Equal("frmClientes", dt.Rows(0)("FORMA").ToString().Trim())
    End Sub

    <Fact>
    Public Sub Nota_MessageGivenIsShown()
        Dim host As New Form With {.Name = "frmProveedores"}
        Dim box As New TextBox With {.Name = "txtProveedor"}
        host.Controls.Add(box)
        host.Show()
        Dim shown As String = Nothing
        Dim ui = UiDriver.When(Of Forms.Nota)(Sub(d)
                                                  ' The text handed to Nota_ must already be in the
                                                  ' note box when the form comes up.
                                                  shown = UiDriver.Ctl(Of TextBox)(d, "txtNota").Text
                                                  UiDriver.Click(d, "btnSalir")
                                              End Sub)
        Funciones.Nota_(box, "Revisar el saldo")
        ui.Done()
        host.Dispose()
        Assert.Equal("Revisar el saldo", shown)
    End Sub

    ''' <summary>
    ''' The help text entered for a control is stored under its host form's name.
    ''' </summary>
    <Fact>
    Public Sub AyudaF1_AdminSavesTheHelpText()
        Dim host As New Form With {.Name = "frmPedidos"}
        Dim box As New TextBox With {.Name = "txtFolio"}
        host.Controls.Add(box)
        host.Show()
        Dim ui = UiDriver.When(Of Forms.AyudaF1)(Sub(d)
                                                     UiDriver.Ctl(Of TextBox)(d, "txtMensaje").Text = "Folio del pedido"
                                                     ' Enter in the message box saves the text; no button
                                                     ' is clicked.
                                                     UiDriver.Key(Keys.Enter)
                                                 End Sub)
        Funciones.ayudaF1_(box, Classes.CLS_USUARIO.GetUsuaurioByLogin_("ana"))
        ui.Done()
        host.Dispose()
        ' The query filters on the host form's name, which is how the help text is keyed.
        Dim dt = UiSqlFixture.Query("SELECT DESCRIPCION FROM dbHELP_HH WHERE FORMA = 'frmPedidos'")
        Assert.Equal("Folio del pedido", dt.Rows(0)(0).ToString().Trim())
    End Sub

    <Fact>
    Public Sub LlenaTabla_LoadsTheQuery()
        ' The form loads on Activated, which only a window manager raises: the step activates it.
        Dim ui = UiDriver.When(Of Forms.frmLlenaTabla)(Sub(d) UiDriver.Activated(d))
        ' llenaTabla_ returns the loaded table once the form closes; the rows are sorted here
        ' because this query has no ORDER BY.
        Dim dt = Funciones.llenaTabla_("SELECT LOGIN FROM dbTABPASS", LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_PASS)
        ui.Done()
        Assert.Equal({"ana", "ben", "cruz"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()).OrderBy(Function(x) x).ToArray())
        ' A subquery among the columns and an ORDER BY are left out of the count, and the query is kept as written.
        ui = UiDriver.When(Of Forms.frmLlenaTabla)(Sub(d) UiDriver.Activated(d))
        ' The inner COUNT(*) and the ORDER BY must not break the count the form takes, and the
        ' rows must come back filtered and in the query's order.
        dt = Funciones.llenaTabla_("SELECT LOGIN, (SELECT COUNT(*) FROM dbTABPASS) AS N FROM dbTABPASS WHERE LOGIN <> 'ana' ORDER BY LOGIN", LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_PASS)
        ui.Done()
        ' No message box at all, so the query raised neither an error nor a warning.
        Assert.Empty(ui.Messages)
        ' No sorting here: the order asserted is the one the query's ORDER BY gave.
        Assert.Equal({"ben", "cruz"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()).ToArray())
    End Sub

    ''' <summary>
    ''' Filtering by typed text and pressing Enter returns the highlighted row; Cancel returns
    ''' Nothing.
    ''' </summary>
    <Fact>
    Public Sub AyudaF4xCxC_FilterAndEnterGivesTheRow()
        ' Two rows whose keys share a prefix, so the filter text decides which one is highlighted.
        Dim dt As New DataTable("CUENTAS")
        dt.Columns.Add("CLAVE", GetType(String))
        dt.Columns.Add("NOMBRE", GetType(String))
        dt.Rows.Add("F10", "FACTURA ACME")
        dt.Rows.Add("F20", "FACTURA BETA")
        Dim ui = UiDriver.When(Of Forms.ayudaF4x__CxC)(Sub(d)
                                                           UiDriver.Ctl(Of TextBox)(d, "txtFiltro").Focus()
                                                           ' F2 matches only the second key; Enter in the
                                                           ' filter box returns the highlighted row.
                                                           UiDriver.Ctl(Of TextBox)(d, "txtFiltro").Text = "F2"
                                                           UiDriver.Key(Keys.Enter)
                                                       End Sub)
        Dim row = Funciones.ayudaF4x__CxC(dt, "", "Cuentas", False, "CLAVE", "Clave", "NOMBRE", "Nombre")
        ui.Done()
        Assert.Equal("FACTURA BETA", row("NOMBRE"))

        ui = UiDriver.When(Of Forms.ayudaF4x__CxC)(Sub(d)
                                                       ' Moving the grid to the second row first shows that
                                                       ' typing a new filter brings the highlight back to
                                                       ' the first match.
                                                       UiDriver.Ctl(Of DataGrid)(d, "ucrGrid").CurrentRowIndex = 1
                                                       UiDriver.Ctl(Of TextBox)(d, "txtFiltro").Focus()
                                                       UiDriver.Ctl(Of TextBox)(d, "txtFiltro").Text = "F"    ' row 0 highlighted again
                                                       UiDriver.Key(Keys.Enter)
                                                   End Sub)
        row = Funciones.ayudaF4x__CxC(dt, "", "Cuentas", False, "CLAVE", "Clave", "NOMBRE", "Nombre")
        ui.Done()
        Assert.Equal("FACTURA ACME", row("NOMBRE"))

        ui = UiDriver.When(Of Forms.ayudaF4x__CxC)(Sub(d)
                                                       UiDriver.Ctl(Of TextBox)(d, "txtFiltro").Text = "F*0"   ' an asterisk inside a word: no rows
                                                       UiDriver.Click(d, "btnCancelar")
                                                   End Sub)
        ' With no matching rows and Cancel pressed, Nothing comes back instead of a row.
        Assert.Null(Funciones.ayudaF4x__CxC(dt, "", "Cuentas", False, "CLAVE", "Clave", "NOMBRE", "Nombre"))
        ui.Done()
    End Sub

    ''' <summary>
    ''' The Login form fills the user object handed to its constructor; a refused login leaves that
    ''' object empty.
    ''' </summary>
    <Fact>
    Public Sub LoginWinForms_RightPasswordFillsTheCallersUser()
        Dim usr As New Classes.CLS_USUARIO
        ' The caller keeps usr and reads the result from it after the dialog closes.
        Dim f As New Forms.Login(usr)
        Dim ui = UiDriver.When(Of Forms.Login)(Sub(d)
                                                   UiDriver.Ctl(Of TextBox)(d, "txtLogin").Text = UiSqlFixture.Login
                                                   UiDriver.Ctl(Of TextBox)(d, "txtPass").Text = UiSqlFixture.Password
                                                   UiDriver.Click(d, "btnAceptar")
                                               End Sub)
        ' No close step is queued, so ShowDialog can only return because the form closes by itself
        ' after a good sign-in.
        f.ShowDialog()
        ui.Done()
        Assert.True(usr.Existe)
        Assert.Equal("ANA LOPEZ", usr.Nombre)
        ' bSalir stays False on a successful sign-in.
        Assert.False(f.bSalir)

        Dim refused As New Classes.CLS_USUARIO
        Dim g As New Forms.Login(refused)
        ui = UiDriver.When(Of Forms.Login)(Sub(d)
                                               UiDriver.Ctl(Of TextBox)(d, "txtLogin").Text = "ben"   ' no weekday allowed
                                               UiDriver.Ctl(Of TextBox)(d, "txtPass").Text = UiSqlFixture.Password
                                               UiDriver.Click(d, "btnAceptar")
                                           End Sub).Then(Of Forms.Login)(Sub(d) d.Close())   ' the close box, not Cancel
        g.ShowDialog()
        ui.Done()
        ' The refused user must stay empty even though the dialog was left by the close box.
        Assert.False(refused.Existe)
    End Sub

    ''' <summary>
    ''' The form lists the entries of one account and invoice reference and titles itself with the
    ''' invoice number.
    ''' </summary>
    <Fact>
    Public Sub PagosAfactura_ListsTheInvoiceEntries()
        Dim sys = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        ' Two entries share account and reference, the third has another reference, so only the
        ' first two belong to the invoice.
        DataAccess.SqlHelper.ExecuteNonQuery("INSERT INTO ePoliza (CveCtaContable, NumReferencia, FolioPoliza, NumPoliza, FechaPoliza, ReferenciaMovto, Cargo, Credito, FechaDocumento, num_Doc) VALUES ('1101', 1001, 7, 70, '2024-01-10', 'PAGO 1', 0, 500, '2024-01-10', 1)", sys)
        DataAccess.SqlHelper.ExecuteNonQuery("INSERT INTO ePoliza (CveCtaContable, NumReferencia, FolioPoliza, NumPoliza, FechaPoliza, ReferenciaMovto, Cargo, Credito, FechaDocumento, num_Doc) VALUES ('1101', 1001, 8, 80, '2024-02-10', 'PAGO 2', 0, 250, '2024-02-10', 1)", sys)
        DataAccess.SqlHelper.ExecuteNonQuery("INSERT INTO ePoliza (CveCtaContable, NumReferencia, FolioPoliza, NumPoliza, FechaPoliza, ReferenciaMovto, Cargo, Credito, FechaDocumento, num_Doc) VALUES ('1101', 1002, 9, 90, '2024-02-10', 'OTRA', 0, 99, '2024-02-10', 1)", sys)
        Dim rows As Integer = -1, title As String = ""
        Dim ui = UiDriver.When(Of Forms.frmPagosAfactura)(Sub(d)
                                                              ' The grid's rows are read through reflection on
                                                              ' DataSource, so the test does not depend on the
                                                              ' grid control's type.
                                                              rows = CType(UiDriver.Ctl(Of Control)(d, "GridControl").GetType().GetProperty("DataSource").GetValue(UiDriver.Ctl(Of Control)(d, "GridControl")), DataTable).Rows.Count
                                                              title = UiDriver.Ctl(Of Control)(d, "TituloLabel").Text
                                                              UiDriver.Click(d, "Button1")
                                                          End Sub)
        ' The amount passed is the sum of the two credits, 500 + 250 = 750; the call returns True
        ' once Button1 closes the form.
        Assert.True(Funciones.frmPagosAfacturas("1101", "1001", "750", New Date(2024, 12, 31), True))
        ui.Done()
        Assert.Equal(2, rows)
        ' The title begins with the invoice number that was passed.
        Assert.StartsWith("Factura #1001", title)

        ' Start queues no steps at all, since with no entries there is no form to act on.
        ui = UiDriver.Start()
        Assert.True(Funciones.frmPagosAfacturas("1101", "1003", "0", New Date(2024, 12, 31), True))   ' no entries: closes by itself
        ui.Done()
        ' The empty case also shows no message box.
        Assert.Empty(ui.Messages)
    End Sub

    ''' <summary>
    ''' Typing a topic, inserting it and accepting stores it once in the topics table.
    ''' </summary>
    <Fact>
    Public Sub FAQSubjects_NewTopicIsSaved()
        ' Built and shown directly rather than through a Funciones entry point.
        Dim f As New Forms.frmFAQSubjects
        Dim ui = UiDriver.When(Of Forms.frmFAQSubjects)(Sub(d)
                                                            UiDriver.Ctl(Of TextBox)(d, "txtNewType").Text = "NOMINA"
                                                            ' Insert adds the topic, Aceptar saves it; the
                                                            ' confirmation message is checked afterwards.
                                                            UiDriver.Click(d, "btnInsertType")
                                                            UiDriver.Click(d, "btnAceptar")
                                                        End Sub)
        f.ShowDialog()
        ui.Done()
        Assert.Contains(ui.Messages, Function(m) m.Contains("Informacion grabada correctamente"))
        ' Single fails on zero or several matches, so this also checks the topic was stored
        ' exactly once.
        Assert.Equal("NOMINA", Classes.CLS_TEMA.GetAllSubjects_().Rows.Cast(Of DataRow).Single(Function(r) r("DESSIS99").ToString() = "NOMINA")("DESSIS99"))
    End Sub

    ''' <summary>
    ''' A message sent by one user is shown to the recipient when they open Leer.
    ''' </summary>
    <Fact>
    Public Sub Mensajes_SentMailIsReadByTheRecipient()
        Dim ana = Classes.CLS_USUARIO.GetUsuaurioByLogin_("ana")
        Dim ben = Classes.CLS_USUARIO.GetUsuaurioByLogin_("ben")
        Dim ui = UiDriver.When(Of Forms.Mensajes)(Sub(d)
                                                      UiDriver.Click(d, "btnMensajes")
                                                      UiDriver.Click(d, "btnEscribir")
                                                  End Sub).Then(Of Controls.CTRL_MENSAJES)(Sub(c)
                                                                                              Dim f = c.FindForm()   ' the control disposes itself once sent
                                                                                              ' The recipient is given by initials, not by login.
                                                                                              UiDriver.Ctl(Of TextBox)(c, "txtCVEDES").Text = "BEN"
                                                                                              UiDriver.Ctl(Of TextBox)(c, "txtMensaje").Text = "Junta a las 5"
                                                                                              UiDriver.Click(c, "btnGrabar")
                                                                                              ' Closed through the form reference taken before
                                                                                              ' sending, since the control is gone by now.
                                                                                              f.Close()
                                                                                          End Sub)
        Funciones.Mensajes_(ana)
        ui.Done()
        Assert.Contains(ui.Messages, Function(m) m.Contains("Su mensaje ha sido enviado."))
        Dim shown As String = Nothing
        ' The same flow opened as the recipient, where Leer shows the message just sent.
        ui = UiDriver.When(Of Forms.Mensajes)(Sub(d)
                                                  UiDriver.Click(d, "btnMensajes")
                                                  UiDriver.Click(d, "btnLeer")
                                              End Sub).Then(Of Controls.CTRL_MENSAJES)(Sub(c)
                                                                                          shown = UiDriver.Ctl(Of TextBox)(c, "txtMensaje").Text
                                                                                          c.FindForm().Close()
                                                                                      End Sub)
        Funciones.Mensajes_(ben)
        ui.Done()
        Assert.Equal("Junta a las 5", shown)
    End Sub

    <Fact>
    Public Sub Mensajes_AfterDeletingTheNextMessageIsMarkedRead()
        For Each n In {"Uno", "Dos"}
            ' Two unread ('N') messages of type M for the user with key 3, the one who reads them
            ' next.
            UiSqlFixture.Exec("INSERT INTO dbMENSAJES (MTIPO__77, MSTATUS77, MCVEDES77, MNOMORI77, MFHACAP77, MHRACAP77, MSENDER77, MCONFIRM77, MLINEA177) " &
                              "VALUES ('M', 'N', 3, 'ANA LOPEZ', getdate(), '09:00', 1, 0, '" & n & "')")
        Next
        ' Pumps window messages for 1.5 seconds so form timers can fire; a plain sleep would hold
        ' them back.
        Dim wait = Sub()
                       Dim until = Date.Now.AddSeconds(1.5)
                       Do While Date.Now < until
                           Application.DoEvents()
                       Loop
                   End Sub
        Dim ui = UiDriver.When(Of Forms.Mensajes)(Sub(d)
                                                      UiDriver.Click(d, "btnMensajes")
                                                      UiDriver.Click(d, "btnLeer")
                                                  End Sub).Then(Of Controls.CTRL_MENSAJES)(Sub(c)
                                                                                              wait()   ' the shown message is marked read after a second
                                                                                              ' Deleting the shown message brings up the next one,
                                                                                              ' and the second wait lets that one be marked read.
                                                                                              UiDriver.Click(c, "btnBorrar")
                                                                                              wait()
                                                                                              c.FindForm().Close()
                                                                                          End Sub)
        Funciones.Mensajes_(Classes.CLS_USUARIO.GetUsuaurioByLogin_("cruz"))
        ui.Done()
        ' After one deletion a single row must remain for key 3, and Single fails otherwise; its
        ' status must be O.
        Assert.Equal("O", UiSqlFixture.Query("SELECT MSTATUS77 FROM dbMENSAJES WHERE MCVEDES77 = 3").Rows.Cast(Of DataRow).Single()(0).ToString())
    End Sub

    ''' <summary>
    ''' A notice set up through Bandera and Aviso must be confirmed and then appear in the Editar
    ''' list.
    ''' </summary>
    <Fact>
    Public Sub Mensajes_NoticeCreatedIsListedForEditing()
        Dim ana = Classes.CLS_USUARIO.GetUsuaurioByLogin_("ana")
        Dim listed As New List(Of String)
        Dim ui = UiDriver.When(Of Forms.Mensajes)(Sub(d)
                                                      UiDriver.Click(d, "btnBandera")
                                                      UiDriver.Click(d, "btnAviso")
                                                  End Sub).Then(Of Controls.CTRL_BANDERAS)(Sub(c)
                                                                                              Dim m = c.FindForm()
                                                                                              UiDriver.Ctl(Of TextBox)(c, "txtMensaje").Text = "Antes del cierre"
                                                                                              UiDriver.Ctl(Of TextBox)(c, "txtIniciales").Focus()
                                                                                              ' Typed key by key rather than set, so the box's own
                                                                                              ' key handling runs on the initials.
                                                                                              UiDriver.Type("BEN")
                                                                                              UiDriver.Ctl(Of TextBox)(c, "txtAsunto").Focus()    ' leaving the box looks the initials up
                                                                                              UiDriver.Ctl(Of TextBox)(c, "txtAsunto").Text = "Revisar inventario"
                                                                                              UiDriver.Click(c, "btnGrabar")   ' returns once the notice is saved and the screen is back
                                                                                              ' Editar on the Mensajes form opens the notice list
                                                                                              ' that the next step reads.
                                                                                              UiDriver.Click(m, "btnEditar")
                                                                                          End Sub).Then(Of Controls.CTRL_LISTA)(Sub(l)
                                                                                                                                                                                                                                 Dim grid = UiDriver.Ctl(Of DataGrid)(l, "dgBanderas")
                                                                                                                                                                                                                                 ' Each row is flattened to its values joined by | so
                                                                                                                                                                                                                                 ' the assertion can search for the notice text.
                                                                                                                                                                                                                                 listed.AddRange(CType(grid.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
                                                                                                                                                                                                                                 l.FindForm().Close()
                                                                                                                                                                                                                             End Sub)
        Funciones.Mensajes_(ana)
        ui.Done()
        Assert.Contains(ui.Messages, Function(m) m.Contains("Su recordatorio ha sido programado."))
        Assert.Contains(listed, Function(r) r.Contains("Antes del cierre"))
        ' The notice was addressed by initials and must be stored with recipient key 2.
        Assert.Equal("2", UiSqlFixture.Query("SELECT MCVEDES77 FROM dbMENSAJES WHERE MTIPO__77 = 'A'").Rows(0)(0).ToString())
    End Sub

    ''' <summary>
    ''' The time stored for a notice is its start time minus the warning, and the start date moves
    ''' back when that crosses midnight.
    ''' </summary>
    <Fact>
    Public Sub Mensajes_NoticeShortlyAfterMidnightFiresTheDayBefore()
        Dim ui = UiDriver.When(Of Forms.Mensajes)(Sub(d)
                                                      UiDriver.Click(d, "btnBandera")
                                                      UiDriver.Click(d, "btnAviso")
                                                  End Sub).Then(Of Controls.CTRL_BANDERAS)(Sub(c)
                                                                                              Dim m = c.FindForm()
                                                                                              UiDriver.Ctl(Of TextBox)(c, "txtMensaje").Text = "Guardia nocturna"
                                                                                              UiDriver.Ctl(Of TextBox)(c, "txtIniciales").Focus()
                                                                                              UiDriver.Type("BEN")
                                                                                              UiDriver.Ctl(Of TextBox)(c, "txtAsunto").Focus()
                                                                                              ' Start at 00:10 with a 30-minute warning, chosen by
                                                                                              ' list position.
                                                                                              UiDriver.Ctl(Of DateTimePicker)(c, "dtpInicio").Value = New Date(2024, 3, 10)
                                                                                              UiDriver.Ctl(Of NumericUpDown)(c, "numHour").Value = 0
                                                                                              UiDriver.Ctl(Of NumericUpDown)(c, "numMinute").Value = 10
                                                                                              UiDriver.Ctl(Of ComboBox)(c, "cmbAviso").SelectedIndex = 2   ' 30 minutos
                                                                                              UiDriver.Click(c, "btnGrabar")
                                                                                              m.Close()
                                                                                          End Sub)
        Funciones.Mensajes_(Classes.CLS_USUARIO.GetUsuaurioByLogin_("ana"))
        ui.Done()
        Dim r = UiSqlFixture.Query("SELECT MHRACAP77, MFHAINI77 FROM dbMENSAJES WHERE MLINEA177 = 'Guardia nocturna'").Rows(0)
        ' 00:10 minus 30 minutes crosses midnight: the stored time is 23:40:00 and the start date
        ' is one day earlier.
        Assert.Equal("23:40:00", r(0).ToString())
        Assert.Equal(New Date(2024, 3, 9), CDate(r(1)).Date)
    End Sub

    <Fact>
    Public Sub Mensajes_SortedNoticeListOpensTheChosenNotice()
        ' Two notices with different start dates; Segundo has the later one.
        For Each n In {"'Primero', '2024-01-05'", "'Segundo', '2024-02-05'"}
            UiSqlFixture.Exec("INSERT INTO dbMENSAJES (MTIPO__77, MSTATUS77, MCVEDES77, MNOMORI77, MFHACAP77, MHRACAP77, MSENDER77, MCONFIRM77, MLINEA277, MLINEA377, MLINEA177, MFHAINI77) " &
                              "VALUES ('A', 'N', 2, 'BENITO DIAZ', getdate(), '09:00:00', 2, 0, '', '', " & n & ")")
        Next
        Dim shown As String = Nothing
        Dim ui = UiDriver.When(Of Forms.Mensajes)(Sub(d)
                                                      UiDriver.Click(d, "btnBandera")
                                                      UiDriver.Click(d, "btnEditar")
                                                  End Sub).Then(Of Controls.CTRL_LISTA)(Sub(l)
                                                                                           Dim grid = UiDriver.Ctl(Of DataGrid)(l, "dgBanderas")
                                                                                           CType(grid.DataSource, DataTable).DefaultView.Sort = "MFHAINI77 DESC"   ' as a click on the date header does
                                                                                           ' The current cell moves to row 1 and back to row 0,
                                                                                           ' so a change of current row is seen for row 0 of
                                                                                           ' the sorted view.
                                                                                           grid.CurrentCell = New DataGridCell(1, 0)
                                                                                           grid.CurrentCell = New DataGridCell(0, 0)
                                                                                           UiDriver.Click(l, "btnSeleccionar")
                                                                                       End Sub).Then(Of Controls.CTRL_BANDERAS)(Sub(c)
                                                                                                                                   shown = UiDriver.Ctl(Of TextBox)(c, "txtMensaje").Text
                                                                                                                                   c.FindForm().Close()
                                                                                                                               End Sub)
        Funciones.Mensajes_(Classes.CLS_USUARIO.GetUsuaurioByLogin_("ben"))
        ui.Done()
        ' After the descending sort, row 0 is the later notice, so the list must map the view row,
        ' not the table row, to the notice it opens.
        Assert.Equal("Segundo", shown)
    End Sub

    ''' <summary>
    ''' Clicking each of the seven toolbar buttons in turn must open its own tool window.
    ''' </summary>
    <Fact>
    Public Sub Toolbar_EachButtonOpensItsTool()
        Dim host As New Form
        ' The toolbar gets the user and its host form.
        host.Controls.Add(New Controls.CTRL_TOOLHERRAMIENTAS(Classes.CLS_USUARIO.GetUsuaurioByLogin_("ana"), host) With {.Dock = DockStyle.Top})
        Dim opened As New List(Of String)
        Dim ui = UiDriver.Start()
        For Each i In Enumerable.Range(0, 7)
            ' Copied so each queued step keeps the index of its own pass.
            Dim index = i
            ui.Then(Of Controls.CTRL_TOOLHERRAMIENTAS)(Sub(t)
                                                          Dim bar = UiDriver.Ctl(Of ToolBar)(t, "ToolBarHerramientas")
                                                          ' OnButtonClick is protected, so reflection calls it
                                                          ' with the button at index to stand for a click.
                                                          GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(bar, {New ToolBarButtonClickEventArgs(bar.Buttons(index))})
                                                      End Sub)
            ' Records the opened form's type name and closes it, so the next button step can run.
            Dim close = Sub(f As Form)
                            opened.Add(f.GetType().Name)
                            f.Close()
                        End Sub
            Select Case i
                Case 0 : ui.Then(Of Forms.Teclas)(close)
                Case 1 : ui.Then(Of Forms.Calculadora)(close)
                Case 2 : ui.Then(Of Forms.Calendario)(close)
                Case 3 : ui.Then(Of Forms.Mensajes)(close)
                Case 4 : ui.Then(Of Forms.Agenda)(close)
                Case 5 : ui.Then(Of Forms.Preguntas)(close)
                Case 6 : ui.Then(Of Forms.ChPass)(close)
            End Select
        Next
        ' Closing the host after the last tool ends ShowDialog below.
        ui.Then(Of Controls.CTRL_TOOLHERRAMIENTAS)(Sub(t) t.FindForm().Close())
        host.ShowDialog()
        ui.Done()
        ' The order ties each button index to its tool, 0 Teclas through 6 ChPass.
        Assert.Equal({"Teclas", "Calculadora", "Calendario", "Mensajes", "Agenda", "Preguntas", "ChPass"}, opened.ToArray())
    End Sub

    ''' <summary>
    ''' A question entered in Preguntar is stored as type P, status 1, with the asker's initials.
    ''' </summary>
    <Fact>
    Public Sub Preguntar_NewQuestionIsStoredAsOpen()
        Dim ui = UiDriver.When(Of Forms.Preguntas)(Sub(p)
                                                       UiDriver.Click(p, "btnPreguntar")   ' returns when Preguntar closes
                                                       p.Close()
                                                   End Sub).Then(Of Forms.Preguntar)(Sub(q)
                                                                                                                         ' rdoPregunta marks the entry as a question, stored
                                                                                                                         ' as type P.
                                                                                                                         UiDriver.Ctl(Of RadioButton)(q, "rdoPregunta").Checked = True
                                                                                                                         UiDriver.Ctl(Of TextBox)(q, "txtSistema").Text = "1"
                                                                                                                         ' The label is set directly, as a topic lookup would
                                                                                                                         ' fill it.
                                                                                                                         UiDriver.Ctl(Of Label)(q, "lblSistema").Text = "VENTAS"
                                                                                                                         UiDriver.Ctl(Of TextBox)(q, "txtDescripcion").Text = "Como cancelo una factura"
                                                                                                                         UiDriver.Click(q, "btnGrabar")
                                                                                                                         q.Close()
                                                                                                                     End Sub)
        Dim f As New Forms.Preguntas With {.userInitials = "ANA", .userName = "ANA LOPEZ", .userLevel = "1"}
        f.ShowDialog()
        ui.Done()
        Dim dt = UiSqlFixture.Query("SELECT TIPEVE__, DESCR1__, STATUS__, INICIA__ FROM FALLAS__")
        ' Expects type P, the description, status 1 and the initials, each trimmed.
        Assert.Equal("P|Como cancelo una factura|1|ANA", String.Join("|", dt.Rows(0).ItemArray.Select(Function(v) v.ToString().Trim())))
    End Sub

    ''' <summary>
    ''' The folio shown on saving must account for a question another user saved while the form was
    ''' open.
    ''' </summary>
    <Fact>
    Public Sub Preguntar_FolioFollowsAQuestionSavedMeanwhile()
        Dim folio As Integer
        Dim ui = UiDriver.When(Of Forms.Preguntar)(Sub(q)
                                                       ' A question with the next free folio is inserted
                                                       ' after the form opened, so the form has to take the
                                                       ' folio again when it saves.
                                                       folio = CInt(UiSqlFixture.Query("SELECT COALESCE(MAX(FOLIO___), 0) FROM FALLAS__").Rows(0)(0)) + 1
                                                       UiSqlFixture.Exec("INSERT INTO FALLAS__ (FOLIO___, TIPEVE__, DESCR1__, STATUS__, INICIA__) VALUES (" & folio & ", 'P', 'De otro usuario', 1, 'BEN')")
                                                       UiDriver.Ctl(Of TextBox)(q, "txtSistema").Text = "1"
                                                       UiDriver.Ctl(Of Label)(q, "lblSistema").Text = "VENTAS"
                                                       UiDriver.Ctl(Of TextBox)(q, "txtDescripcion").Text = "Como timbro una nota"
                                                       UiDriver.Click(q, "btnGrabar")
                                                       UiDriver.Click(q, "btnSalir")
                                                   End Sub)
        Dim f As New Forms.Preguntar With {.Editar = True, .userInitials = "ANA", .userName = "ANA LOPEZ", .userLevel = "1"}
        f.ShowDialog()
        ' Both rows are removed so later tests see the table as before.
        UiSqlFixture.Exec("DELETE FROM FALLAS__ WHERE FOLIO___ >= " & folio)
        ui.Done()
        ' The message must end with the folio after the one taken meanwhile, folio + 1.
        Assert.Contains(ui.Messages, Function(m) m.EndsWith("Creado Número de Folio : " & (folio + 1)))
    End Sub

    ''' <summary>
    ''' Sorting the question list descending and opening row 0 must open folio 902 and store the
    ''' answer under it.
    ''' </summary>
    <Fact>
    Public Sub Preguntas_SortedListOpensAndAnswersTheChosenQuestion()
        ' Folios 901 and 902, both open; descending order puts 902 first.
        UiSqlFixture.Exec("INSERT INTO FALLAS__ (FOLIO___, TIPEVE__, DESCR1__, CVESIS__, NOMSIS__, STATUS__, INICIA__) VALUES (901, 'P', 'Primera', 1, 'VENTAS', 1, 'BEN')")
        UiSqlFixture.Exec("INSERT INTO FALLAS__ (FOLIO___, TIPEVE__, DESCR1__, CVESIS__, NOMSIS__, STATUS__, INICIA__) VALUES (902, 'P', 'Segunda', 1, 'VENTAS', 1, 'BEN')")
        Dim shown As String = Nothing
        Dim ui = UiDriver.When(Of Forms.Preguntas)(Sub(p)
                                                       UiDriver.Click(p, "btnRevisar")
                                                       Dim grid = UiDriver.Ctl(Of DataGrid)(p, "dgLista")
                                                       CType(grid.DataSource, DataTable).DefaultView.Sort = "FOLIO___ DESC"   ' as a click on the FOLIO header
                                                       ' Row 0 of the sorted view is folio 902.
                                                       grid.CurrentRowIndex = 0
                                                       UiDriver.Click(p, "btnSeleccionar")   ' returns when Preguntar closes
                                                       p.Close()
                                                   End Sub).Then(Of Forms.Preguntar)(Sub(q)
                                                                                         shown = UiDriver.Ctl(Of TextBox)(q, "txtFolio").Text
                                                                                         UiDriver.Ctl(Of TextBox)(q, "txtDescripcionRespuesta").Text = "Desde el menu Ventas"
                                                                                         UiDriver.Click(q, "btnGrabar")
                                                                                     End Sub)
        Dim f As New Forms.Preguntas With {.userInitials = "ANA", .userName = "ANA LOPEZ", .userLevel = "1"}
        f.ShowDialog()
        ' Read before cleanup: only the answered row matches.
        Dim dt = UiSqlFixture.Query("SELECT FOLIO___, RESP1___ FROM FALLAS__ WHERE FOLIO___ >= 901 AND RESP1___ IS NOT NULL")
        UiSqlFixture.Exec("DELETE FROM FALLAS__ WHERE FOLIO___ >= 901")
        ui.Done()
        Assert.Equal("902", shown.Trim())
        Assert.Equal("902|Desde el menu Ventas", String.Join("|", dt.Rows(0).ItemArray.Select(Function(v) v.ToString().Trim())))
        ' The confirmation message shows that saving an answer went through.
        Assert.Contains(ui.Messages, Function(m) m.Contains("La respuesta se ha registrado correctamente"))
    End Sub

    <Fact>
    Public Sub Preguntar_TemaChosenWithF4AndSeleccionarGivesPreguntarBackEnabled()
        ' A topic with id 31 for the F4 lookup to find.
        UiSqlFixture.Exec("INSERT INTO dbTEMAS (id, DESSIS99) VALUES (31, 'CAJA')")
        Dim after As String = Nothing
        Dim ui = UiDriver.When(Of Forms.Preguntar)(Sub(q)
                                                       UiDriver.Ctl(Of TextBox)(q, "txtSistema").Text = "31"
                                                       UiDriver.Ctl(Of TextBox)(q, "txtSistema").Focus()
                                                       UiDriver.Key(Keys.F4)   ' returns when the lookup is left
                                                       ' Records whether Preguntar is enabled again and
                                                       ' which topic name the lookup put in the label.
                                                       after = q.Enabled & " " & UiDriver.Ctl(Of Label)(q, "lblSistema").Text
                                                       UiDriver.Click(q, "btnSalir")
                                                   End Sub).Then(Of Forms.ayudaF4x)(Sub(d) UiDriver.Click(d, "btnSeleccionar"))
        Dim f As New Forms.Preguntar With {.Editar = True, .userInitials = "ANA", .userName = "ANA LOPEZ", .userLevel = "1"}
        f.ShowDialog()
        Assert.Equal("True CAJA", after)
        ui.Done()
    End Sub

    ''' <summary>
    ''' The viewer shows the notice; Siguiente leaves ReturnRequested False with action 1, while the
    ''' close box sets ReturnRequested.
    ''' </summary>
    <Fact>
    Public Sub MensajesVisor_ShowsTheNoticeAndSiguienteAsksForTheNext()
        UiSqlFixture.Exec("INSERT INTO dbMENSAJES (MTIPO__77, MSTATUS77, MCVEDES77, MNOMORI77, MFHACAP77, MHRACAP77, MSENDER77, MCONFIRM77, MLINEA177, MLINEA277, MLINEA377, MFHAINI77, MFHAFIN77) " &
                          "VALUES ('A', 'N', 2, 'BENITO DIAZ', getdate(), '00:00:00', 1, 0, 'Traer facturas', 'Auditoria', 'Sala 2', getdate(), getdate())")
        ' The id of the notice just inserted, which the viewer opens.
        Dim id = CInt(UiSqlFixture.Query("SELECT MAX(ID) FROM dbMENSAJES WHERE MLINEA177 = 'Traer facturas'").Rows(0)(0))
        Dim shown As String = Nothing
        ' firstRecord is set before the viewer is shown.
        Dim f As New Forms.mensajes_visor(Classes.CLS_USUARIO.GetUsuaurioByLogin_("ben"), id) With {.firstRecord = True}
        Dim ui = UiDriver.When(Of Controls.CTRL_BANDERAS)(Sub(c)
                                                             shown = UiDriver.Ctl(Of TextBox)(c, "txtMensaje").Text
                                                             ' Siguiente asks for the next notice:
                                                             ' ReturnRequested stays False and action becomes 1.
                                                             UiDriver.Click(c, "btnNext")
                                                         End Sub)
        f.ShowDialog()
        ui.Done()
        Assert.Equal("Traer facturas", shown.Trim())
        Assert.False(f.ReturnRequested)
        Assert.Equal(1, f.action)

        Dim closed As New Forms.mensajes_visor(Classes.CLS_USUARIO.GetUsuaurioByLogin_("ben"), id) With {.firstRecord = True}
        ui = UiDriver.When(Of Controls.CTRL_BANDERAS)(Sub(c) c.FindForm().Close())   ' the close box
        closed.ShowDialog()
        ui.Done()
        ' Closing with the box instead must set ReturnRequested.
        Assert.True(closed.ReturnRequested)
    End Sub

    <Fact>
    Public Sub Comment_SavedCommentIsListedForTheFolio()
        ' qFolio ties the comment to folio 7 and userInitials to its author.
        Dim f As New Forms.Comment With {.qFolio = 7, .userInitials = "ANA"}
        Dim ui = UiDriver.When(Of Forms.Comment)(Sub(d)
                                                     UiDriver.Ctl(Of TextBox)(d, "txtNewComment").Text = "Ya quedo resuelto"
                                                     ' Save both stores the comment and closes the form,
                                                     ' so no close step is needed.
                                                     UiDriver.Click(d, "btnSave")      ' saves and closes
                                                 End Sub)
        f.ShowDialog()
        ui.Done()
        ' USER is a T-SQL keyword, hence the brackets around both column names.
        Dim dt = UiSqlFixture.Query("SELECT folio, [user], [comment] FROM dbCOMMENTS")
        Assert.Equal("7|ANA|Ya quedo resuelto", String.Join("|", dt.Rows(0).ItemArray.Select(Function(v) v.ToString().Trim())))
    End Sub

End Class
