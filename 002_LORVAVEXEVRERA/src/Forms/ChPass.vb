' Changes the password of the user handed in at construction, who types the old password once and
' the new one twice. The fields are checked in a fixed order, and the stored login is re-confirmed
' before the user object saves the new password. The form is disposed after either outcome. One
' constructor also takes a second form that the permissions button opens modally.
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.Components
Imports LORVAVEX.EVRERA.Forms.main

Namespace Forms
Public Class ChPass
    ''' <summary>
    ''' valida_Campos_ reads this user's Password, so the form needs a constructor that supplies a
    ''' user.
    ''' </summary>
    Dim mUSER As CLS_USUARIO
    Dim formPermisivos As Object

    Public Sub New()
        MyBase.New()
        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
    End Sub
    Public Sub New(ByVal mUSUARIO As CLS_USUARIO)
        MyBase.New()
        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
        'Agregue cualquier inicialización después de la llamada a InitializeComponent()
        mUSER = mUSUARIO
    End Sub

    Public Sub New(ByVal mUSUARIO As CLS_USUARIO, ByVal formPermisivos As Object)
        MyBase.New()
        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
        'Agregue cualquier inicialización después de la llamada a InitializeComponent()
        mUSER = mUSUARIO
        Me.formPermisivos = formPermisivos
    End Sub

    Private Sub chpass_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub chpass_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            ' Enter is turned into a {TAB} send, so pressing it moves through the fields.
            Case Keys.Enter : Keysend.Sendkey("{TAB}", 0)
        End Select
    End Sub

    ''' <summary>
    ''' Checks stop at the first failure, which focuses and selects the offending box. All
    ''' comparisons ignore case through UCase. The old password is trimmed on both sides, but the
    ''' two new entries are compared untrimmed, so "abc" against "ABC" passes while "abc " against
    ''' "ABC" fails.
    ''' </summary>
    Private Function valida_Campos_() As Boolean
        If txtOld.Text.Trim() = "" Then
            MessageBox.Show("Especifique contraseña anterior", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtOld.Focus()
            txtOld.SelectAll()
            Return False
        ElseIf UCase(txtOld.Text.Trim()) <> UCase(mUSER.Password.Trim()) Then
            MessageBox.Show("Contraseña incorrecta", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtOld.Focus()
            txtOld.SelectAll()
            Return False
        ElseIf txtNew.Text.Trim() = "" Then
            MessageBox.Show("Especifique nueva contraseña", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtNew.Focus()
            txtNew.SelectAll()
            Return False
        ElseIf txtReNew.Text.Trim() = "" Then
            MessageBox.Show("Verifique nueva contraseña", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtReNew.Focus()
            txtReNew.SelectAll()
            Return False
        ElseIf UCase(txtNew.Text) <> UCase(txtReNew.Text) Then
            MessageBox.Show("No coincide la contraseña", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtReNew.Focus()
            txtReNew.SelectAll()
            Return False
        End If
        Return True
    End Function

    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        Try
            If Me.valida_Campos_() = False Then Exit Sub
            ' The login is checked again against the currently stored password, and then the
            ' untrimmed new text is saved.
            If CLS_USUARIO.ExistUsuario_(mUSER.Login, mUSER.Password) Then
                mUSER.SetPassword(txtNew.Text)
                Me.Hide()
                MessageBox.Show("Contraseña actualizada", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' The form is hidden before the message box so it is no longer in view while the
                ' message shows.
                Me.Hide()
                MessageBox.Show("No es posible actualizar en este momento. Intente más tarde", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Me.Dispose(True)
        Catch ex As Exception
            ' On an exception only its message is shown, and the form stays open for another try.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        Me.Dispose(True)
    End Sub

    Private Sub btnPermisos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPermisos.Click
        ' Without a permissions form the button does nothing; the call is late-bound because the
        ' field is typed as Object.
        If formPermisivos Is Nothing Then Exit Sub
        formPermisivos.showDialog
    End Sub
End Class
End Namespace
