' Shows a login dialog that checks the typed login and password through CLS_USUARIO and copies the
' matching user's record into a user object that the caller reads back through Usuario. The form
' closes only when the user's day-of-month, weekday and hour-range rules allow access right now.
' Either constructor can supply the object to fill, and the parameterless one creates its own.
' Obligatorio decides whether an unknown login keeps the dialog open with a warning or closes it,
' leaving Nivel 99 and Existe False. Cancel sets bSalir so the caller can tell a deliberate exit
' from a close after login.
Imports LORVAVEX.EVRERA.Classes
Namespace Forms
Public Class Login
    ''' <summary>
    ''' The object the result is written into. Fields are copied into it rather than the reference
    ''' being replaced, so a caller that passed its own object to New(usr) sees the result through
    ''' that same reference.
    ''' </summary>
    Private _USUARIO As CLS_USUARIO
    ''' <summary>
    ''' Within this form, only the Cancel button sets this to True.
    ''' </summary>
    Public bSalir As Boolean = False

    ''' <summary>
    ''' Both constructors start this at True.
    ''' </summary>
    Private _obligatorio As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        _USUARIO = New CLS_USUARIO()
        _obligatorio = True
        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Use this overload to have the login fill an object the caller already holds.
    ''' </summary>
    Public Sub New(usr As CLS_USUARIO)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        _USUARIO = usr
        _obligatorio = True
        'Add any initialization after the InitializeComponent() call

    End Sub

    Public ReadOnly Property Usuario As CLS_USUARIO
        Get
            Return _USUARIO
        End Get
    End Property
    Public Property Obligatorio As Boolean
        Get
            Return _obligatorio
        End Get
        Set(value As Boolean)
            _obligatorio = value
        End Set
    End Property

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        ' The credentials are checked first, and then the full record is fetched by login alone.
        If CLS_USUARIO.ExistUsuario_(txtLogin.Text, txtPass.Text) Then
            Dim usr As CLS_USUARIO = CLS_USUARIO.GetUsuaurioByLogin_(txtLogin.Text)
            _USUARIO.ID = usr.ID
            _USUARIO.Nombre = usr.Nombre
            _USUARIO.Iniciales = usr.Iniciales
            _USUARIO.Login = usr.Login
            _USUARIO.Password = usr.Password
            _USUARIO.Nivel = usr.Nivel
            _USUARIO.Puesto = usr.Puesto
            _USUARIO.Correo = usr.Correo
            _USUARIO.DiaInicio = usr.DiaInicio
            _USUARIO.DiaFin = usr.DiaFin
            _USUARIO.HoraInicial = usr.HoraInicial
            _USUARIO.HoraFinal = usr.HoraFinal
            _USUARIO.MinutoInicial = usr.MinutoInicial
            _USUARIO.MinutoFinal = usr.MinutoFinal

            _USUARIO.Domingo = usr.Domingo
            _USUARIO.Lunes = usr.Lunes
            _USUARIO.Martes = usr.Martes
            _USUARIO.Miercoles = usr.Miercoles
            _USUARIO.Jueves = usr.Jueves
            _USUARIO.Viernes = usr.Viernes
            _USUARIO.Sabado = usr.Sabado
            ' Existe is set before validaUsuario_ runs; a user turned away by the schedule is reset
            ' below to Nivel 99 and Existe False, as an unknown user.
            _USUARIO.Existe = True
            _USUARIO.Permisos = usr.Permisos
            _USUARIO.GroupId = usr.GroupId
            _USUARIO.GroupCode = usr.GroupCode
            _USUARIO.PositionCode = usr.PositionCode
            ' On refusal, validaUsuario_ has already shown its own message, and the dialog stays
            ' open for another try.
            If validaUsuario_(_USUARIO) Then
                Me.Close()
            Else
                _USUARIO.Nivel = 99
                _USUARIO.Existe = False
            End If
        Else
            ' An unknown login keeps the typed text, and Nivel 99 with Existe False marks the user
            ' as unknown.
            _USUARIO.Login = txtLogin.Text
            _USUARIO.Password = txtPass.Text
            _USUARIO.Nivel = 99
            _USUARIO.Existe = False
            ' When obligatory, the form stays open and focus returns to the password box.
            ' Otherwise it closes, and the caller must check Existe.
            If _obligatorio Then
                MessageBox.Show("Usuario no registrado", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtPass.Focus()

            Else
                Me.Close()
            End If

        End If
    End Sub
    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        bSalir = True
        Me.Close()
    End Sub
    Private Sub txtLogin_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLogin.KeyPress
        ' Enter acts like Tab and moves to the next control instead of submitting the form.
        If e.KeyChar = ChrW(Keys.Return) Then
            Me.ProcessTabKey(True)
        End If
    End Sub

    Private Sub txtPass_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPass.KeyPress
        If e.KeyChar = ChrW(Keys.Return) Then
            Me.ProcessTabKey(True)
        End If
    End Sub

    Private Sub txtPass_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPass.KeyDown
        ' F1 passes this control and a help text to ayudaF1_.
        If e.KeyCode = Keys.F1 Then Call EVRERA.Funciones.ayudaF1_(txtPass, "Contraseña de usuario para acceder al sistema.")
    End Sub

    Private Sub txtLogin_KeyDown(sender As Object, e As KeyEventArgs) Handles txtLogin.KeyDown
        ' For F1 here, ayudaF1_ receives a fresh CLS_USUARIO with Nivel 1 instead of a text.
        Dim lst_ As New CLS_USUARIO
        lst_.Nivel = 1
        If e.KeyCode = Keys.F1 Then Call EVRERA.Funciones.ayudaF1_(txtLogin, lst_)
    End Sub

    Private Sub txtLogin_GotFocus(sender As Object, e As EventArgs) Handles txtLogin.GotFocus
        ' Selecting all on focus lets new typing replace the old login.
        txtLogin.SelectAll()
    End Sub

    Private Sub txtPass_GotFocus(sender As Object, e As EventArgs) Handles txtPass.GotFocus
        ' After a refused login, focus returns here with the old password selected, so typing
        ' overwrites it.
        txtPass.SelectAll()
    End Sub

    ''' <summary>
    ''' Runs three checks in order: day of month, weekday, then time of day. The first one that
    ''' fails shows its message and returns False.
    ''' </summary>
    Private Function validaUsuario_(mUSER As CLS_USUARIO) As Boolean
        Try
            validaUsuario_ = True
            ' Both bounds are inclusive. With DiaInicio 1 and DiaFin 15, days 1 through 15 pass
            ' and day 20 is refused.
            If Date.Now.Day < mUSER.DiaInicio Or Date.Now.Day > mUSER.DiaFin Then
                MessageBox.Show("Usted no tiene acceso este día  del mes", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            ' Each weekday is checked against its own flag, and a False flag refuses access for
            ' that day.
            Select Case Date.Now.DayOfWeek
                Case DayOfWeek.Sunday
                    If mUSER.Domingo = False Then
                        MessageBox.Show("Usted no tiene acceso este día  de la semana", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                Case DayOfWeek.Monday
                    If mUSER.Lunes = False Then
                        MessageBox.Show("Usted no tiene acceso este día  de la semana", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                Case DayOfWeek.Tuesday
                    If mUSER.Martes = False Then
                        MessageBox.Show("Usted no tiene acceso este día  de la semana", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                Case DayOfWeek.Wednesday
                    If mUSER.Miercoles = False Then
                        MessageBox.Show("Usted no tiene acceso este día  de la semana", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                Case DayOfWeek.Thursday
                    If mUSER.Jueves = False Then
                        MessageBox.Show("Usted no tiene acceso este día  de la semana", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                Case DayOfWeek.Friday
                    If mUSER.Viernes = False Then
                        MessageBox.Show("Usted no tiene acceso este día  de la semana", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                Case DayOfWeek.Saturday
                    If mUSER.Sabado = False Then
                        MessageBox.Show("Usted no tiene acceso este día  de la semana", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
            End Select

            ' The times are compared as "HH:mm" strings. With the "0#" format padding each part to
            ' two digits, string order matches clock order. For 8:05 to 17:30, horaI is "08:05"
            ' and horaF is "17:30", so "07:59" is refused and "17:30" still passes.
            Dim ahora As String = Format(Now, "HH:mm")
            Dim horaI As String = Format(mUSER.HoraInicial, "0#") & ":" & Format(mUSER.MinutoInicial, "0#")
            Dim horaF As String = Format(mUSER.HoraFinal, "0#") & ":" & Format(mUSER.MinutoFinal, "0#")
            ' A window whose start is later than its end, such as 22:00 to 02:00, refuses every
            ' time of day.
            If ahora < horaI Or ahora > horaF Then
                MessageBox.Show("Usted no tiene acceso a esta hora del día", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            Return True
        Catch ex As Exception
            ' The message is prefixed with the function name.
            MessageBox.Show("validaUsuario_: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The login text is only read when Aceptar is clicked, so this handler does nothing.
    ''' </summary>
    Private Sub txtLogin_TextChanged(sender As Object, e As EventArgs) Handles txtLogin.TextChanged

    End Sub
End Class
End Namespace
