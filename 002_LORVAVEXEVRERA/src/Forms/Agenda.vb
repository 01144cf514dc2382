' A contact-book form loads every row of dbAGENDA into an in-memory table named CONTACTO, keyed on
' NOMBRE, and lets the user look up, add, edit and delete contacts through text boxes. When the
' name box loses focus, the form looks up the typed name and sets bExiste, which btnGrabar_Click
' reads to choose between adding a new row and editing the found one. F4 or a double-click on the
' name box opens a lookup through Funciones.ayudaF4x_, with lContinua cleared so the lost-focus
' search is skipped meanwhile. Edits stay in the DataSet until the form is disposed, when the
' Disposed handler writes them back through the adapter.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Components

Namespace Forms
Public Class Agenda

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created on load; its DataAdapter both fills the table and, in Agenda_Disposed, sends the
    ''' accumulated changes back to the database.
    ''' </summary>
    Private daAGENDA As CLS_DATA
    Private ds As DataSet

    ''' <summary>
    ''' Cleared while the lookup runs so that txtNombre_LostFocus does not search and overwrite the
    ''' fields during that time.
    ''' </summary>
    Dim lContinua As Boolean = True
    ''' <summary>
    ''' True when the last name left in txtNombre matched an existing row; btnGrabar_Click uses it
    ''' to decide between inserting and editing.
    ''' </summary>
    Dim bExiste As Boolean = False
    Dim npos As Integer = -1

    Public Sub New()
        MyBase.New()
        'Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()
        'Agregar cualquier inicialización después de la llamada a InitializeComponent()
    End Sub

    Public Sub New(ByVal path As String)
        MyBase.New()
        'Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()
        'Agregar cualquier inicialización después de la llamada a InitializeComponent()
    End Sub

    Private Sub Agenda_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' PrimaryKey takes an array, so the single key column NOMBRE goes into a one-element
        ' array.
        Dim myKey(0) As DataColumn
        Try
            daAGENDA = New CLS_DATA([GLOBAL].CONFIG.CONN_STRING_PASS)
            ds = New DataSet("AGENDA")
            daAGENDA.SetDataAdapter_("SELECT * FROM dbAGENDA")
            daAGENDA.DataAdapter.Fill(ds, "CONTACTO")

            ' Rows.Find in the other handlers needs this primary key. If the loaded data already
            ' holds duplicate names, setting the key throws, and the Catch below reports it.
            If ds.Tables.Count > 0 Then
                myKey(0) = ds.Tables(0).Columns("NOMBRE")
                ds.Tables(0).PrimaryKey = myKey
            End If

            ' Delete stays off until the name box has text; txtNombre_TextChanged toggles it from
            ' then on.
            btnBorrar.Enabled = False
        Catch ex As Exception
            MessageBox.Show("Agenda_Load: " & ex.Message)
        End Try
    End Sub

    Private Sub txtNombre_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNombre.KeyPress
        ' Enter (ChrW(13)) is turned into "{TAB}" through Keysend.Sendkey so that pressing Enter
        ' advances to the next field like Tab.
        If e.KeyChar = ChrW(13) Then
            Keysend.Sendkey("{TAB}", 0)
        End If
    End Sub

    Private Sub txtDireccion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDireccion.KeyPress
        If e.KeyChar = ChrW(13) Then
            Keysend.Sendkey("{TAB}", 0)
        End If
    End Sub

    Private Sub txtCiudad_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCiudad.KeyPress
        If e.KeyChar = ChrW(13) Then
            Keysend.Sendkey("{TAB}", 0)
        End If
    End Sub
    Private Sub txtTelefono_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTelefono.KeyPress
        If e.KeyChar = ChrW(13) Then
            Keysend.Sendkey("{TAB}", 0)
        End If
        ' Only digits and control characters get through. For example, "5" and Backspace pass,
        ' while "-" or "a" are suppressed by setting Handled; Enter is a control character, so the
        ' Tab step above still applies.
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtFax_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFax.KeyPress
        If e.KeyChar = ChrW(13) Then
            Keysend.Sendkey("{TAB}", 0)
        End If
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtCell_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCell.KeyPress
        If e.KeyChar = ChrW(13) Then
            Keysend.Sendkey("{TAB}", 0)
        End If
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub btnSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        ' Disposing the form raises Disposed, which is where Agenda_Disposed saves the pending
        ' changes to the database.
        Dispose(True)
    End Sub


    Private Sub btnGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGrabar.Click
        Dim dataR As DataRow
        Try
            If validaDatos() Then
                ' bExiste reflects the lookup done when the name box last lost focus, not a fresh
                ' search at save time.
                If bExiste = False Then
                    dataR = ds.Tables(0).NewRow
                    dataR("NOMBRE") = txtNombre.Text.Trim
                    dataR("DIRECCION") = txtDireccion.Text.Trim
                    dataR("CIUDAD") = txtCiudad.Text.Trim
                    dataR("TELEFONO") = txtTelefono.Text.Trim
                    dataR("FAX") = txtFax.Text.Trim
                    dataR("CELULAR") = txtCell.Text.Trim
                    dataR("COMENTARIO") = txtComentarios.Text.Trim
                    dataR("EMAIL") = txtEmail.Text.Trim
                    ' Because NOMBRE is the primary key, adding a name already in the table throws
                    ' a constraint exception, which the Catch shows.
                    ds.Tables(0).Rows.Add(dataR)
                Else
                    ' Find matches the trimmed name against the NOMBRE key; the row is then edited
                    ' in place.
                    dataR = ds.Tables(0).Rows.Find(txtNombre.Text.Trim)
                    dataR("NOMBRE") = txtNombre.Text.Trim
                    dataR("DIRECCION") = txtDireccion.Text.Trim
                    dataR("CIUDAD") = txtCiudad.Text.Trim
                    dataR("TELEFONO") = txtTelefono.Text.Trim
                    dataR("FAX") = txtFax.Text.Trim
                    dataR("CELULAR") = txtCell.Text.Trim
                    dataR("COMENTARIO") = txtComentarios.Text.Trim
                    dataR("EMAIL") = txtEmail.Text.Trim
                End If

                ' The message appears on both paths; the change exists only in the DataSet until
                ' the form is disposed.
                MessageBox.Show("Registro actualizado.", "Presione el botón para continuar.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtNombre.Focus()
                limpia_Texto_()
            End If
        Catch ex As Exception
            MessageBox.Show("btnGrabar_Click: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' F4 opens the contact lookup, with lContinua cleared for the duration so the lost-focus
    ''' search stays quiet.
    ''' </summary>
    Private Sub txtNombre_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNombre.KeyDown
        If e.KeyCode = Keys.F4 Then
            lContinua = False
            ayuda_Contactos()
            lContinua = True
        End If
    End Sub

    Private Sub ayuda_Contactos()
        Dim r As DataRow
        ' The table, the current name and the column to show are passed in; a result of Nothing
        ' leaves every field as it was. This path does not set bExiste; that happens on the next
        ' LostFocus of the name box.
        r = Funciones.ayudaF4x_(ds.Tables("CONTACTO"), txtNombre.Text.Trim, "Ayuda", "NOMBRE", "Nombre", "", "", "", "", "", "")
        If r IsNot Nothing Then
            txtNombre.Text = r("NOMBRE")
            txtDireccion.Text = r("DIRECCION").ToString
            txtCiudad.Text = r("CIUDAD").ToString
            txtTelefono.Text = r("TELEFONO").ToString
            txtFax.Text = r("FAX").ToString
            txtCell.Text = r("CELULAR").ToString
            txtComentarios.Text = r("COMENTARIO").ToString
            txtEmail.Text = r("EMAIL").ToString.Trim
        End If
    End Sub

    Private Sub txtNombre_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.GotFocus
        ' Status panel 1 shows the F4 hint only while the name box has focus; every other GotFocus
        ' handler blanks it.
        staBar.Panels(1).Text = "<F4> Ayuda de contactos"
    End Sub

    Private Sub txtDireccion_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDireccion.GotFocus
        staBar.Panels(1).Text = ""
    End Sub

    Private Sub txtCiudad_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCiudad.GotFocus
        staBar.Panels(1).Text = ""
    End Sub

    Private Sub txtTelefono_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTelefono.GotFocus
        staBar.Panels(1).Text = ""
    End Sub

    Private Sub txtFax_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFax.GotFocus
        staBar.Panels(1).Text = ""
    End Sub

    Private Sub txtCell_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCell.GotFocus
        staBar.Panels(1).Text = ""
    End Sub

    Private Sub btnGrabar_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGrabar.GotFocus
        staBar.Panels(1).Text = ""
    End Sub

    ''' <summary>
    ''' Existing bindings are cleared first, because adding a second binding for the same Text
    ''' property on a control throws.
    ''' </summary>
    Private Sub crea_Binding_()
        limpia_Binding_()
        txtNombre.DataBindings.Add("Text", ds.Tables("contacto"), "nombre")
        txtDireccion.DataBindings.Add("Text", ds.Tables("contacto"), "dir")
        txtTelefono.DataBindings.Add("Text", ds.Tables("contacto"), "tel")
        txtCiudad.DataBindings.Add("Text", ds.Tables("contacto"), "cd")
        txtFax.DataBindings.Add("Text", ds.Tables("contacto"), "fax")
        txtCell.DataBindings.Add("Text", ds.Tables("contacto"), "cel")
        txtComentarios.DataBindings.Add("Text", ds.Tables("contacto"), "com")
    End Sub

    Private Sub limpia_Binding_()
        txtNombre.DataBindings.Clear()
        txtDireccion.DataBindings.Clear()
        txtTelefono.DataBindings.Clear()
        txtCiudad.DataBindings.Clear()
        txtFax.DataBindings.Clear()
        txtCell.DataBindings.Clear()
        txtComentarios.DataBindings.Clear()
    End Sub

    ''' <summary>
    ''' All eight boxes are reset, including email. Emptying txtNombre fires TextChanged, which
    ''' disables the delete button.
    ''' </summary>
    Private Sub limpia_Texto_()
        txtNombre.Text = ""
        txtDireccion.Text = ""
        txtTelefono.Text = ""
        txtCiudad.Text = ""
        txtFax.Text = ""
        txtCell.Text = ""
        txtComentarios.Text = ""
        txtEmail.Text = ""
    End Sub

    ''' <summary>
    ''' Leaving the name box acts as the lookup step. It fills the other fields from a matching row
    ''' and records in bExiste whether one was found.
    ''' </summary>
    Private Sub txtNombre_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.LostFocus
        Dim dataRow As DataRow
        If lContinua = True Then
            ' An empty or blank name skips the lookup entirely and leaves bExiste unchanged.
            If txtNombre.Text.Trim <> String.Empty Then
                dataRow = ds.Tables("CONTACTO").Rows.Find(txtNombre.Text.Trim)
                If dataRow IsNot Nothing Then
                    ' The stored spelling replaces what was typed. With the DataSet's default
                    ' case-insensitive comparison, typing "ana" finds "Ana", and the box then
                    ' shows "Ana".
                    txtNombre.Text = dataRow("NOMBRE")
                    txtDireccion.Text = dataRow("DIRECCION").ToString
                    txtCiudad.Text = dataRow("CIUDAD").ToString
                    txtTelefono.Text = dataRow("TELEFONO").ToString
                    txtFax.Text = dataRow("FAX").ToString
                    txtCell.Text = dataRow("CELULAR").ToString
                    txtComentarios.Text = dataRow("COMENTARIO").ToString
                    txtEmail.Text = dataRow("EMAIL").ToString.Trim
                    bExiste = True
                Else
                    ' An unknown name keeps the typed text but blanks the other fields, so a new
                    ' contact starts empty.
                    bExiste = False
                    txtDireccion.Text = ""
                    txtTelefono.Text = ""
                    txtCiudad.Text = ""
                    txtFax.Text = ""
                    txtCell.Text = ""
                    txtComentarios.Text = ""
                    txtEmail.Text = ""
                End If
            End If
        End If
    End Sub

    Private Sub btnBorrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBorrar.Click
        Try
            Dim dataRow As DataRow
            Dim result As DialogResult

            ' If no row has this name, the handler does nothing: no prompt and no clearing.
            dataRow = ds.Tables("CONTACTO").Rows.Find(txtNombre.Text)
            If Not dataRow Is Nothing Then
                result = MessageBox.Show("¿Desea eliminar el registro?", _
                                        "Seleccione una opción", _
                                        MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Question)
                If result = DialogResult.Yes Then
                    With dataRow
                        ' Delete only marks the row as deleted, or removes it outright if it was
                        ' added in this session. The database row goes away at the Update in
                        ' Agenda_Disposed.
                        .Delete()
                    End With
                    MessageBox.Show("Registro borrado.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' The fields are cleared whether the user answered Yes or No.
                limpia_Texto_()
                txtNombre.Focus()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Agenda_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        Try
            ' One Update call sends every insert, edit and delete made since load; a failure is
            ' shown but does not stop the form from closing.
            daAGENDA.DataAdapter.Update(ds.Tables("CONTACTO"))
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The only rule checked is a non-blank name. When it fails, focus returns to the name box and
    ''' the save is abandoned.
    ''' </summary>
    Private Function validaDatos() As Boolean
        Dim _lista As Boolean = True

        If txtNombre.Text.Trim = String.Empty Then
            MessageBox.Show("Indique nombre del contacto.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            _lista = False
            txtNombre.Focus()
        End If
        Return _lista
    End Function


    Private Sub btnAyuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub txtNombre_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNombre.TextChanged
        ' A name of only spaces counts as empty, so the delete button stays disabled for it.
        If txtNombre.Text.Trim.Length = 0 Then
            btnBorrar.Enabled = False
        Else
            btnBorrar.Enabled = True
        End If
    End Sub

    Private Sub txtEmail_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmail.GotFocus
        staBar.Panels(1).Text = ""
    End Sub

    ''' <summary>
    ''' A double-click does the same as F4, with the same lContinua guard around the lookup.
    ''' </summary>
    Private Sub txtNombre_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNombre.DoubleClick
        lContinua = False
        ayuda_Contactos()
        lContinua = True
    End Sub

End Class
End Namespace
