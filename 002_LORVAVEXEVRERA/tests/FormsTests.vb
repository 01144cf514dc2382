''' <summary>
''' Each test opens a dialog of LORVAVEX.EVRERA the way its caller does and plays the user's part
''' through UiDriver (type into boxes, click buttons, press keys), then reads the dialog's result.
''' </summary>
<Collection("UI")>
Public Class FormsTests

    ''' <summary>
    ''' Builds a fresh three-row table on each call, so a test that deletes rows or changes state
    ''' never affects another test. "ACME" appears in two names (C01 and C03), which lets the word
    ''' filter test tell a one-word match from a two-word match.
    ''' </summary>
    Private Shared Function Clientes() As DataTable
        Dim dt As New DataTable("CLIENTES")
        dt.Columns.Add("CLAVE", GetType(String))
        dt.Columns.Add("NOMBRE", GetType(String))
        dt.Rows.Add("C01", "ACME SA")
        dt.Rows.Add("C02", "BETA SERVICIOS")
        dt.Rows.Add("C03", "GAMMA ACME")
        Return dt
    End Function

    <Fact>
    Public Sub AyudaF4x_FilterByWordsAndPick()
        ' The script is registered before the call that shows the dialog, because
        ' Funciones.ayudaF4x_ returns only after the dialog has closed; ui.Done then ends the wait
        ' for that script.
        Dim ui = UiDriver.When(Of Forms.ayudaF4x)(Sub(d)
                                                      UiDriver.Ctl(Of TextBox)(d, "txtFiltro").Focus()
                                                      UiDriver.Key(Keys.F4)       ' search the second column
                                                      ' Both words must match in the NOMBRE column. "ACME
                                                      ' SA" has "acme" but not "gam", and "BETA SERVICIOS"
                                                      ' has neither. Only "GAMMA ACME" has both, so Enter
                                                      ' returns C03.
                                                      UiDriver.Ctl(Of TextBox)(d, "txtFiltro").Text = "acme gam"
                                                      UiDriver.Key(Keys.Enter)
                                                  End Sub)
        ' The trailing pair of arguments names the second column ("NOMBRE", "Nombre"), which is
        ' the one the F4 key switches the filter to.
        Dim row = Funciones.ayudaF4x_(Clientes(), "", "Clientes", "CLAVE", "Clave", "NOMBRE", "Nombre")
        ui.Done()
        Assert.Equal("C03", row("CLAVE"))

        ui = UiDriver.When(Of Forms.ayudaF4x)(Sub(d)
                                                  ' Moving the grid to row 2 first proves that typing
                                                  ' a new filter moves the highlight back. "C0"
                                                  ' matches all three keys, the highlight returns to
                                                  ' row 0, and Enter returns C01 rather than C03.
                                                  UiDriver.Ctl(Of DataGrid)(d, "ucrGrid").CurrentRowIndex = 2
                                                  UiDriver.Ctl(Of TextBox)(d, "txtFiltro").Focus()
                                                  UiDriver.Ctl(Of TextBox)(d, "txtFiltro").Text = "C0"   ' row 0 highlighted again
                                                  UiDriver.Key(Keys.Enter)
                                              End Sub)
        row = Funciones.ayudaF4x_(Clientes(), "", "Clientes", "CLAVE", "Clave", "NOMBRE", "Nombre")
        ui.Done()
        Assert.Equal("C01", row("CLAVE"))
    End Sub

    <Fact>
    Public Sub AyudaF4x_CancelGivesNothing()
        ' Cancel must give Nothing rather than an empty row, so callers can tell "no choice" from
        ' a choice.
        Dim ui = UiDriver.When(Of Forms.ayudaF4x)(Sub(d) UiDriver.Click(d, "btnCancelar"))
        ' Called without the second column pair, so the dialog has to work with a single column.
        Dim row = Funciones.ayudaF4x_(Clientes(), "", "Clientes", "CLAVE", "Clave")
        ui.Done()
        Assert.Null(row)
    End Sub

    <Fact>
    Public Sub Ayuda_PrefixFilterAndSeleccionar()
        Dim ui = UiDriver.When(Of Forms.ayuda)(Sub(d) UiDriver.Click(d, "btnSeleccionar"))
        ' The initial text "C02" is matched as a prefix of CLAVE. Seleccionar returns the one
        ' remaining row, whose NOMBRE is "BETA SERVICIOS".
        Dim row = Funciones.ayudaF4_(Clientes(), "C02", "Clientes", "CLAVE", "Clave", "NOMBRE", "Nombre")
        ui.Done()
        Assert.Equal("BETA SERVICIOS", row("NOMBRE"))

        ui = UiDriver.When(Of Forms.ayuda)(Sub(d) UiDriver.Click(d, "btnCancelar"))
        Funciones.ayudaF4_(Clientes(), "C*0", "Clientes", "CLAVE", "Clave", "NOMBRE", "Nombre")   ' an asterisk inside a word is taken as typed
        ui.Done()
        ' The only claim is that the asterisk filter raises no message box. The returned row is
        ' not checked, because Cancel was clicked.
        Assert.Empty(ui.Messages)
    End Sub

    <Fact>
    Public Sub AyudaF4_FilterThenEnterInGrid()
        Dim ui = UiDriver.When(Of Forms.AyudaF4)(Sub(d)
                                                     ' The control name is lowercase "txtfiltro" here,
                                                     ' unlike "txtFiltro" in the other dialogs, and
                                                     ' "DataGrid1" is the grid of this form.
                                                     UiDriver.Ctl(Of TextBox)(d, "txtfiltro").Text = "C03"
                                                     UiDriver.Ctl(Of Control)(d, "DataGrid1").Focus()
                                                     ' Enter is pressed with the grid focused, not the
                                                     ' filter box, so the grid's own key handling must
                                                     ' return the current row. "C03" leaves only the
                                                     ' GAMMA ACME row.
                                                     UiDriver.Key(Keys.Enter)
                                                 End Sub)
        Dim row = Funciones.ayuda_F4("Clientes", Clientes(), "", "CLAVE", "Clave", "NOMBRE", "Nombre")
        ui.Done()
        Assert.Equal("GAMMA ACME", row("NOMBRE"))
    End Sub

    <Fact>
    Public Sub Calculadora_HandsTheShownNumberToTheTextBox()
        Dim box As New TextBox
        Dim ui = UiDriver.When(Of Forms.Calculadora)(Sub(d)
                                                         UiDriver.Click(d, "btn1")
                                                         UiDriver.Click(d, "btn2")
                                                         ' 1 and 2 build 12, "*3=" evaluates 12 × 3 = 36, and
                                                         ' the next digit starts a new number instead of
                                                         ' appending to 36.
                                                         UiDriver.Type("*3=")          ' 36 shown
                                                         UiDriver.Type("5")            ' a new number: 5 shown
                                                         UiDriver.Key(Keys.Enter)
                                                     End Sub)
        ' The function returns 0 and writes the result into the TextBox passed in. What it writes
        ' is the number on display (5), not the last computed result (36).
        Assert.Equal(0, Funciones.Calculadora_(box))
        ui.Done()
        Assert.Equal("5", box.Text)

        ' Each operator applies the pending one; under a comma culture the display keeps the "." that Val and the inverse read.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' es-ES uses a comma as its decimal separator. The following steps check that the display
        ' and the arithmetic still work under it.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-ES")
        Try
            ui = UiDriver.When(Of Forms.Calculadora)(Sub(d)
                                                         ' Pressing "-" holds 2. Pressing "+" applies it,
                                                         ' giving 2 − 3 = −1. Then "+4=" gives −1 + 4 = 3.
                                                         UiDriver.Type("2-3+4=")
                                                         Assert.Equal("3", UiDriver.Ctl(Of TextBox)(d, "txtdisplay").Text)
                                                         ' 1 / 4 = 0.25, and then 0.25 × 4 = 1. The display
                                                         ' shows "1", not "1.0" or "1,00".
                                                         UiDriver.Type("1/4=*4=")
                                                         Assert.Equal("1", UiDriver.Ctl(Of TextBox)(d, "txtdisplay").Text)
                                                         ' Builds 0.5 with the point button, and then the
                                                         ' inverse gives 1 / 0.5 = 2. This value is handed to
                                                         ' the box when Enter is pressed.
                                                         For Each b In {"btn0", "btnpoint", "btn5", "btninverse"}
                                                             UiDriver.Click(d, b)
                                                         Next
                                                         UiDriver.Key(Keys.Enter)
                                                     End Sub)
            Funciones.Calculadora_(box)
            ui.Done()
        Finally
            ' The culture is restored in Finally, so a failed assertion cannot leave later tests
            ' on the thread running under es-ES.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal("2", box.Text)
    End Sub

    <Fact>
    Public Sub Calendario_EnterWritesThePickedDate()
        Dim picker As New DateTimePicker
        Dim ui = UiDriver.When(Of Forms.Calendario)(Sub(d)
                                                        Dim cal = UiDriver.Ctl(Of MonthCalendar)(d, "calCalendario")
                                                        ' 29 February 2024 is a leap day, so the date is
                                                        ' written back exactly, without day clamping.
                                                        cal.SetDate(New Date(2024, 2, 29))
                                                        cal.Focus()
                                                        UiDriver.Key(Keys.Enter)
                                                    End Sub)
        ' As with the calculator, the return value is 0, and the result is written into the
        ' control passed in, here the picker's Value.
        Assert.Equal(0, Funciones.Calendario_(picker))
        ui.Done()
        Assert.Equal(New Date(2024, 2, 29), picker.Value.Date)
    End Sub

    <Fact>
    Public Sub Calendario_EscLeavesTheCallersDate()
        ' The picker starts on a known date, so the assertion can show that Esc left it untouched
        ' even though the calendar was moved.
        Dim picker As New DateTimePicker With {.Value = New Date(2020, 1, 1)}
        Dim ui = UiDriver.When(Of Forms.Calendario)(Sub(d)
                                                        UiDriver.Ctl(Of MonthCalendar)(d, "calCalendario").SetDate(New Date(2024, 2, 29))
                                                        UiDriver.Key(Keys.Escape)
                                                    End Sub)
        Assert.Equal(0, Funciones.Calendario_(picker))
        ui.Done()
        Assert.Equal(New Date(2020, 1, 1), picker.Value.Date)
    End Sub

    <Fact>
    Public Sub AyudaMultiple_TickTwoGivesTheirValues()
        Dim ui = UiDriver.When(Of Forms.ayudaMultiple)(Sub(d)
                                                           Dim list = UiDriver.Ctl(Of CheckedListBox)(d, "clbLista")
                                                           ' Ticks indices 0 and 2, whose CLAVE values are C01
                                                           ' and C03. The test passes "NOMBRE" as the shown
                                                           ' column and "CLAVE" as the returned one.
                                                           list.SetItemChecked(0, True)
                                                           list.SetItemChecked(2, True)
                                                           UiDriver.Click(d, "btnSeleccionar")
                                                       End Sub)
        Dim valores = Funciones.ayudaMultiple_(Clientes(), "NOMBRE", "CLAVE")
        ui.Done()
        Assert.Equal({"C01", "C03"}, valores.Cast(Of Object).Where(Function(v) v IsNot Nothing).Cast(Of String).ToArray())
        ' Together with the filtered comparison above, the length check means the array holds
        ' exactly the two ticked values and no Nothing entries for unticked rows.
        Assert.Equal(2, valores.Length)
    End Sub

    <Fact>
    Public Sub AyudaMultiplex_KeepsInitialTicksAndAddsOne()
        Dim ui = UiDriver.When(Of Forms.ayudaMultiplex)(Sub(d)
                                                            Dim list = UiDriver.Ctl(Of ListView)(d, "lsvAyuda")
                                                            ' The initial value "C02" arrives already ticked at
                                                            ' index 1, which confirms that existing choices are
                                                            ' restored from the text argument.
                                                            Assert.True(list.Items(1).Checked)
                                                            list.Items(2).Checked = True
                                                            UiDriver.Click(d, "btnAceptar")
                                                        End Sub)
        ' The result is one string with the ticked keys joined by "; " in table row order.
        Dim seleccion = Funciones.ayudaMultiplex_(Clientes(), "C02", "Clientes", "CLAVE", "Clave", "NOMBRE", "Nombre")
        ui.Done()
        Assert.Equal("C02; C03", seleccion)
    End Sub

    <Fact>
    Public Sub AyudaMultiplex_SelectAllThenAceptar()
        Dim ui = UiDriver.When(Of Forms.ayudaMultiplex)(Sub(d)
                                                            ' btnSelect ticks every item, so all three keys are
                                                            ' returned as "C01; C02; C03".
                                                            UiDriver.Click(d, "btnSelect")
                                                            UiDriver.Click(d, "btnAceptar")
                                                        End Sub)
        Dim seleccion = Funciones.ayudaMultiplex_(Clientes(), "", "Clientes", "CLAVE", "Clave")
        ui.Done()
        Assert.Equal("C01; C02; C03", seleccion)

        Dim dt = Clientes()
        ' AcceptChanges makes the rows Unchanged. Delete then marks row 0 as Deleted instead of
        ' removing it, so the row is still present in dt.Rows.
        dt.AcceptChanges()
        dt.Rows(0).Delete()   ' deleted, not yet accepted
        ui = UiDriver.When(Of Forms.ayudaMultiplex)(Sub(d)
                                                        ' Only the key column was passed, so the list view
                                                        ' shows one column.
                                                        Assert.Equal(1, UiDriver.Ctl(Of ListView)(d, "lsvAyuda").Columns.Count)
                                                        UiDriver.Click(d, "btnSelect")
                                                        UiDriver.Click(d, "btnAceptar")
                                                    End Sub)
        ' The Deleted row is left out of both the list and the result, giving "C02; C03". In
        ' ADO.NET, reading a Deleted row's current values raises an exception, and the empty
        ' Messages check confirms no error was shown.
        Assert.Equal("C02; C03", Funciones.ayudaMultiplex_(dt, "", "Clientes", "CLAVE", "Clave"))
        ui.Done()
        Assert.Empty(ui.Messages)
    End Sub

    <Fact>
    Public Sub Teclas_ListsTheCallersKeys()
        Dim shown As New List(Of String)
        Dim ui = UiDriver.When(Of Forms.Teclas)(Sub(d)
                                                    ' Collects the Text of each visible control in the
                                                    ' panel, in control order. Hidden controls left over
                                                    ' for unused key slots are excluded.
                                                    shown.AddRange(UiDriver.Ctl(Of Panel)(d, "pnlOpciones").Controls.Cast(Of Control).Where(Function(c) c.Visible).Select(Function(c) c.Text))
                                                    UiDriver.Click(d, "btnSalir")
                                                End Sub)
        Funciones.Shortcuts_({"F2", "F3"}, {"Grabar", "Borrar"})
        ui.Done()
        ' Keys and descriptions are paired by index. Each key is shown wrapped in angle brackets
        ' and followed by its description.
        Assert.Equal({"<F2>", "Grabar", "<F3>", "Borrar"}, shown.ToArray())
    End Sub

    <Fact>
    Public Sub FRM_EBook_Grl1_EscCloses()
        Dim f As New Forms.Generic.FRM_EBook_Grl1
        Dim ui = UiDriver.When(Of Forms.Generic.FRM_EBook_Grl1)(Sub(d) UiDriver.Key(Keys.Escape))
        ' The form is shown directly rather than through a Funciones wrapper. Esc alone must close
        ' it with DialogResult.Cancel.
        Assert.Equal(DialogResult.Cancel, f.ShowDialog())
        ui.Done()
    End Sub

    <Fact>
    Public Sub CtrlListviewDetails_ShowsTheTable()
        Dim host As New Form
        ' The control is hosted in a plain Form, and When waits for the control type, so the
        ' script runs once the control is on screen inside the host.
        Dim lv As New Controls.CTRL_LISTVIEW_DETAILS With {.Dock = DockStyle.Fill}
        host.Controls.Add(lv)
        Dim ui = UiDriver.When(Of Controls.CTRL_LISTVIEW_DETAILS)(Sub(d)
                                                                      ' Setting DataSource builds one column per table
                                                                      ' column, named after the column, and one item per
                                                                      ' row. Sub-item 1 of item 1 is C02's NOMBRE.
                                                                      d.DataSource = Clientes()
                                                                      Dim list = UiDriver.Ctl(Of ListView)(d, "lsvCatalogo")
                                                                      Assert.Equal({"CLAVE", "NOMBRE"}, list.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text).ToArray())
                                                                      Assert.Equal("BETA SERVICIOS", list.Items(1).SubItems(1).Text)
                                                                      ' Closing the host from inside the script is what
                                                                      ' lets host.ShowDialog return.
                                                                      host.Close()
                                                                  End Sub)
        host.ShowDialog()
        ui.Done()
    End Sub

    <Fact>
    Public Sub CtrlListviewDetails_NewSourceReplacesTheShownTable()
        Dim host As New Form
        host.Controls.Add(New Controls.CTRL_LISTVIEW_DETAILS With {.Dock = DockStyle.Fill})
        Dim ui = UiDriver.When(Of Controls.CTRL_LISTVIEW_DETAILS)(Sub(d)
                                                                      d.DataSource = Clientes()
                                                                      ' A second assignment must replace the contents
                                                                      ' rather than append to them. Appending would give 4
                                                                      ' columns and 6 items instead of 2 and 3.
                                                                      d.DataSource = Clientes()   ' a refresh
                                                                      Dim list = UiDriver.Ctl(Of ListView)(d, "lsvCatalogo")
                                                                      Assert.Equal(2, list.Columns.Count)
                                                                      Assert.Equal(3, list.Items.Count)
                                                                      host.Close()
                                                                  End Sub)
        host.ShowDialog()
        ui.Done()
    End Sub

    <Fact>
    Public Sub XFrmSimpleComboSelector_OkGivesTheChosenItem()
        Dim f As New Forms.Generic.xFrmSimpleComboSelector
        ' The items are filled before ShowDialog, as a caller would do. The chosen text is read
        ' back from EditValue after the dialog closes.
        f.ComboBoxEdit.Properties.Items.AddRange({"Norte", "Sur"})
        Dim ui = UiDriver.When(Of Forms.Generic.xFrmSimpleComboSelector)(Sub(d)
                                                                             d.ComboBoxEdit.SelectedIndex = 1
                                                                             UiDriver.Click(d, "OKSimpleButton")
                                                                         End Sub)
        Assert.Equal(DialogResult.OK, f.ShowDialog())
        ui.Done()
        Assert.Equal("Sur", f.ComboBoxEdit.EditValue)
    End Sub

    <Fact>
    Public Sub XFrmSimpleComboSelector_MandatoryKeepsTheDialogOpenWithoutAChoice()
        ' IsMandatory makes OK refuse to close while nothing is selected.
        Dim f As New Forms.Generic.xFrmSimpleComboSelector With {.IsMandatory = True}
        f.ComboBoxEdit.Properties.Items.AddRange({"Norte", "Sur"})
        Dim afterOk As DialogResult
        Dim ui = UiDriver.When(Of Forms.Generic.xFrmSimpleComboSelector)(Sub(d)
                                                                             UiDriver.Click(d, "OKSimpleButton")
                                                                             ' DialogResult is captured right after OK. A value
                                                                             ' of None means the dialog stayed open, and Cancel
                                                                             ' is then the only way out.
                                                                             afterOk = d.DialogResult
                                                                             UiDriver.Click(d, "CancelSimpleButton")
                                                                         End Sub)
        f.ShowDialog()
        ui.Done()
        Assert.Equal(DialogResult.None, afterOk)
        ' The refusal is reported to the user through a message containing this text.
        Assert.Contains(ui.Messages, Function(m) m.Contains("Debe seleccionar una opción."))
    End Sub

    <Fact>
    Public Sub XFrmSimpleLookUpSelector_OkGivesTheChosenKey()
        Dim f As New Forms.Generic.xFrmSimpleLookUpSelector
        f.LookUpEdit.Properties.DataSource = Clientes()
        f.LookUpEdit.Properties.DisplayMember = "NOMBRE"
        f.LookUpEdit.Properties.ValueMember = "CLAVE"
        ' EditValue holds the ValueMember key (CLAVE). The editor shows the matching DisplayMember
        ' text, which is checked inside the script.
        f.LookUpEdit.EditValue = "C02"
        Dim ui = UiDriver.When(Of Forms.Generic.xFrmSimpleLookUpSelector)(Sub(d)
                                                                              Assert.Equal("BETA SERVICIOS", d.LookUpEdit.Text)
                                                                              UiDriver.Click(d, "OKSimpleButton")
                                                                          End Sub)
        Assert.Equal(DialogResult.OK, f.ShowDialog())
        ui.Done()
        Assert.Equal("C02", f.LookUpEdit.EditValue)
    End Sub

    <Fact>
    Public Sub XFrmSimpleMemoEditor_OkGivesTheText()
        Dim f As New Forms.Generic.xFrmSimpleMemoEditor
        f.MemoEdit1.EditValue = "primera"
        Dim ui = UiDriver.When(Of Forms.Generic.xFrmSimpleMemoEditor)(Sub(d)
                                                                          d.MemoEdit1.Focus()
                                                                          ' Selecting all before typing makes the typed text
                                                                          ' replace "primera" instead of being inserted beside
                                                                          ' it.
                                                                          d.MemoEdit1.SelectAll()
                                                                          UiDriver.Type("otra")
                                                                          UiDriver.Click(d, "OKSimpleButton")
                                                                      End Sub)
        Assert.Equal(DialogResult.OK, f.ShowDialog())
        ui.Done()
        Assert.Equal("otra", f.MemoEdit1.EditValue)
    End Sub

    <Fact>
    Public Sub XFrmSimpleNumericEditor_OkGivesTheValue()
        Dim f As New Forms.Generic.xFrmSimpleNumericEditor
        f.EditorSpinEdit.Value = 7
        Dim ui = UiDriver.When(Of Forms.Generic.xFrmSimpleNumericEditor)(Sub(d)
                                                                             d.EditorSpinEdit.Value = 9
                                                                             UiDriver.Click(d, "OKSimpleButton")
                                                                         End Sub)
        Assert.Equal(DialogResult.OK, f.ShowDialog())
        ui.Done()
        ' 9D makes both sides Decimal, matching the type of the SpinEdit's Value.
        Assert.Equal(9D, f.EditorSpinEdit.Value)
    End Sub

    <Fact>
    Public Sub ServerZeroClientConfig_AceptarStoresTheEdits()
        Dim info As New BusinessLayer.CLS_ServerZeroClient.ConnectionInfo With {.HostName = "127.0.0.1", .Port = 3578}
        ' The form edits the ConnectionInfo object it is given. The test later reads the same
        ' object, not anything from the form.
        Dim f As New Forms.ServerZeroClientConfig With {.ConnectionInfo = info}
        Dim ui = UiDriver.When(Of Forms.ServerZeroClientConfig)(Sub(d)
                                                                    ' The host name from the info is shown in the text
                                                                    ' box when the form opens.
                                                                    Assert.Equal("127.0.0.1", UiDriver.Ctl(Of Control)(d, "HostNametextEdit").Text)
                                                                    UiDriver.Ctl(Of CheckBox)(d, "EnabledcheckEdit").Checked = True
                                                                    UiDriver.Ctl(Of NumericUpDown)(d, "PortspinEdit").Value = 4000
                                                                    ' Aceptar writes the checkbox and port back into
                                                                    ' info and closes with OK.
                                                                    UiDriver.Click(d, "AceptarsimpleButton")
                                                                End Sub)
        Assert.Equal(DialogResult.OK, f.ShowDialog())
        ui.Done()
        Assert.True(info.Enabled)
        Assert.Equal(4000, info.Port)
    End Sub

    <Fact>
    Public Sub CtrlLoadingSplash_ShowsCenteredWithCappedProgress()
        Dim host As New Form With {.ClientSize = New System.Drawing.Size(600, 400)}
        ' The splash is attached to the host form, and the ProgressBar type gives it a progress
        ' value.
        Dim splash As New Controls.CTRL_LoadingSplash(host, Controls.CTRL_LoadingSplash.eLoadingType.ProgressBar)
        Dim ui = UiDriver.When(Of Form)(Sub(d)
                                            ' The splash is hidden until Show is called.
                                            Assert.False(splash.Visible)
                                            splash.Show("Por favor espere", "Cargando datos")
                                            ' 150 is above the range. The splash keeps the value
                                            ' at most 100, as the assertion below checks.
                                            splash.SetProgressValue(150)
                                            Assert.True(splash.Visible)
                                            ' The splash is centred in the host's 600 × 400 client
                                            ' area with integer division. For example, a 200 × 100
                                            ' splash would sit at (200, 150).
                                            Assert.Equal(New System.Drawing.Point((600 - splash.Width) \ 2, (400 - splash.Height) \ 2), splash.Location)
                                            Assert.Equal(100, splash.ProgressValue)
                                            Assert.Equal("Cargando datos", splash.Description)
                                        End Sub).Then(Of Form)(Sub(d) host.Close())
        host.ShowDialog()
        ui.Done()
    End Sub

End Class
