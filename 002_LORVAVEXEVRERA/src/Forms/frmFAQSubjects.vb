Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient
Namespace Forms
Public Class frmFAQSubjects

#Region "Declaraciones"
    ''Declaramos la capa de datos
    Private daActivityType As New CLS_DATA([GLOBAL].CONFIG.CONN_STRING_PASS)
    Private dtTable As New DataTable
#End Region

#Region "Eventos del formulario"

    Private Sub frmFAQSubjects_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '' Obtenemos los tipos actuales
        Me.getAllSubjects()
    End Sub

    Private Sub getAllSubjects()
        ''Cargamos los tipos actuales
        Dim sql As String = "SELECT id,dessis99 FROM dbTEMAS ORDER BY dessis99"
        daActivityType.SetDataAdapter_(sql)
        ' The table keeps every rename and insert in memory only; nothing reaches the database
        ' until btnAceptar_Click passes it to this same adapter's Update.
        daActivityType.DataAdapter.Fill(dtTable)
        ''Si no hay registros, deshabilitamos el boton de Modificar
        If dtTable.Rows.Count = 0 Then
            ' With no topics there is nothing to rename; inserting a topic enables the button
            ' again.
            btnUpdateType.Enabled = False
        End If
        ''Fijamos el filtro como ordenamiento
        dtTable.DefaultView.Sort = "dessis99"
        ''Fijamos la informacion en la lista
        lstActTypes.DataSource = dtTable
        lstActTypes.DisplayMember = "dessis99"
        lstActTypes.ValueMember = "id"

    End Sub

    Private Sub lstActTypes_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstActTypes.SelectedValueChanged
        ''Seleccionamos en la parte de modificacion
        Call SelValChd()
    End Sub

    Private Sub SelValChd()
        ' This runs on every selection change, so with no selected value the edit box keeps its
        ' previous text and Tag.
        If Not dtTable Is Nothing And Not lstActTypes.SelectedValue Is Nothing Then
            ' Tag keeps the row id, which btnUpdateType_Click uses to find the row to rename.
            txtCurrentType.Tag = lstActTypes.SelectedValue()
            txtCurrentType.Text = lstActTypes.GetItemText(lstActTypes.SelectedItem()).Trim
            txtCurrentType.Focus()
        End If
    End Sub

    Private Sub btnUpdateType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateType.Click
        If txtCurrentType.Text.Trim.Length = 0 Then
            MessageBox.Show("Favor de especificar el nombre del Tema")
            txtCurrentType.Focus()
            Exit Sub
        End If
        ''Realizamos la actualizacion del nombre del tema
        If Not dtTable Is Nothing And Not lstActTypes.SelectedValue Is Nothing And Not txtCurrentType.Tag Is Nothing Then
            '' Obtenemos el indice del registro de actualizar en el DataAdapter
            Dim row() As DataRow = dtTable.Select("id=" & txtCurrentType.Tag, "", DataViewRowState.CurrentRows)
            ' The filter is built from the Tag, so id 1234 gives "id=1234".
            row(0).Item("dessis99") = txtCurrentType.Text.Trim
            '' Seleccionamos el valor anterior
            Call SelValChd()
        End If
    End Sub

    Private Sub btnInsertType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsertType.Click
        ''Verificamos que exista informaction
        If Len(txtNewType.Text.Trim) > 0 Then
            ''Generamos un ID random
            Dim rnd As New Random(Now.Millisecond)
            ''Insertamos el nuevo registro en el ADO.NET
            Dim row As DataRow
            row = dtTable.NewRow
            row.Item("dessis99") = txtNewType.Text.Trim
            ' Next excludes its upper bound, so ids run from 1000 to 9999.
            Dim newId As Integer = rnd.Next(1000, 10000)
            Do While dtTable.Select("id=" & newId, "", DataViewRowState.CurrentRows).Length > 0
                newId = rnd.Next(1000, 10000)
            Loop
            row.Item("id") = newId
            dtTable.Rows.Add(row)
            '' Seleccionamos el valor anterior
            lstActTypes.SelectedValue() = row.Item("id")
            btnUpdateType.Enabled = True
            Call SelValChd()
            ''Limpiamos el texto del tema
            txtNewType.Text = ""
        Else
            MessageBox.Show("Favor de especificar el nombre del tema")
            txtNewType.Focus()
        End If
    End Sub

    Private Sub txtCurrentType_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCurrentType.GotFocus
        ''Seleccionamos el texto autmáticamente
        txtCurrentType.SelectionStart = 0
        ' The length counts the trimmed text, so trailing spaces stay out of the selection.
        txtCurrentType.SelectionLength = Len(txtCurrentType.Text.Trim)
    End Sub

    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        ''Actualizamos
        daActivityType.DataAdapter.Update(dtTable)
        MessageBox.Show("Informacion grabada correctamente")
        Me.Dispose()
    End Sub

    Private Sub btnSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' KeyPreview is set on the form, so Escape arrives here even while a child control has focus.
    ''' </summary>
    Private Sub frmFAQSubjects_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then
            Me.Dispose()
        End If

    End Sub
#End Region

End Class
End Namespace
