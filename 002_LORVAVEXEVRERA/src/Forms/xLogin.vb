' Shows a login dialog that checks a typed login and password, fills a user object with the stored
' record, and then applies that record's access schedule. The Aceptar button asks CLS_USUARIO
' whether the credentials exist, loads the full record by login, and copies it into the form's
' user object. validaUsuario_ then checks the day of the month, the weekday and the time window,
' and the form closes only if all three pass. The caller reads Usuario for the outcome, with
' Existe and Nivel showing success, and reads bSalir to tell a cancel apart from a login.
Imports DevExpress.XtraEditors
Imports System.Windows.Forms
Imports System.DirectoryServices.AccountManagement

Namespace Forms
Public Class xLogin
    ''' <summary>
    ''' Either a fresh object or the one passed to the constructor; it is filled in place and never
    ''' replaced, so a caller holding that instance sees the result.
    ''' </summary>
    Private _USUARIO As Classes.CLS_USUARIO
    ''' <summary>
    ''' Set only by the Cancelar button, so a caller can tell a deliberate exit from a failed or
    ''' unfinished login.
    ''' </summary>
    Public bSalir As Boolean = False

    ReadOnly Property Usuario As Classes.CLS_USUARIO
        Get
            Return _USUARIO
        End Get
    End Property
    Private _obligatorio As Boolean
    ''' <summary>
    ''' Both constructors set this True; when False, an unknown login closes the form silently,
    ''' leaving Existe False and Nivel 99.
    ''' </summary>
    Property Obligatorio As Boolean
        Get
            Return _obligatorio
        End Get
        Set(value As Boolean)
            _obligatorio = value
        End Set
    End Property

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        _USUARIO = New Classes.CLS_USUARIO

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        _obligatorio = True
    End Sub
    ''' <summary>
    ''' The given object is mutated by the login attempt rather than copied.
    ''' </summary>
    Public Sub New(ByVal usr As Classes.CLS_USUARIO)
        InitializeComponent()
        _USUARIO = usr
        _obligatorio = True
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click


        ' Existence is checked with login and password, but the record below is fetched by login
        ' alone.
        If Classes.CLS_USUARIO.ExistUsuario_(txtLogin.Text, txtPass.Text) Then
            Dim mtemp As Classes.CLS_USUARIO
            mtemp = Classes.CLS_USUARIO.GetUsuaurioByLogin_(txtLogin.Text)
            ' Field-by-field copying keeps the same object reference that the caller may already
            ' hold.
            _USUARIO.ID = mtemp.ID
            _USUARIO.Nombre = mtemp.Nombre
            _USUARIO.Iniciales = mtemp.Iniciales
            _USUARIO.Login = mtemp.Login
            _USUARIO.Password = mtemp.Password
            _USUARIO.Nivel = mtemp.Nivel
            _USUARIO.Puesto = mtemp.Puesto
            _USUARIO.Correo = mtemp.Correo
            _USUARIO.DiaInicio = mtemp.DiaInicio
            _USUARIO.DiaFin = mtemp.DiaFin
            _USUARIO.HoraInicial = mtemp.HoraInicial
            _USUARIO.HoraFinal = mtemp.HoraFinal
            _USUARIO.MinutoInicial = mtemp.MinutoInicial
            _USUARIO.MinutoFinal = mtemp.MinutoFinal
            _USUARIO.Domingo = mtemp.Domingo
            _USUARIO.Lunes = mtemp.Lunes
            _USUARIO.Martes = mtemp.Martes
            _USUARIO.Miercoles = mtemp.Miercoles
            _USUARIO.Jueves = mtemp.Jueves
            _USUARIO.Viernes = mtemp.Viernes
            _USUARIO.Sabado = mtemp.Sabado
            ' Existe is set here rather than copied from the fetched record.
            _USUARIO.Existe = True
            _USUARIO.Permisos = mtemp.Permisos
            _USUARIO.GroupId = mtemp.GroupId
            _USUARIO.GroupCode = mtemp.GroupCode
            _USUARIO.PositionCode = mtemp.PositionCode

            ' On a schedule failure the form stays open and the copied fields remain, but Nivel 99
            ' and Existe False mark the user as not admitted.
            If validaUsuario_(_USUARIO) Then
                Me.Close()
            Else
                _USUARIO.Nivel = 99
                _USUARIO.Existe = False
            End If

        Else
            ' The typed values are kept even though the login failed.
            _USUARIO.Login = txtLogin.Text
            _USUARIO.Password = txtPass.Text
            _USUARIO.Nivel = 99
            _USUARIO.Existe = False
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

    Private Sub txtLogin_GotFocus(sender As Object, e As EventArgs) Handles txtLogin.GotFocus, txtPass.GotFocus
        ' Late-bound call on sender; it works for both text boxes because both handle this event.
        sender.SelectAll()
    End Sub

    Private Sub txtLogin_KeyDown(sender As Object, e As KeyEventArgs) Handles txtLogin.KeyDown
        ' A throwaway user at Nivel 1 is passed to the F1 help routine for the login box.
        Dim obj As New Classes.CLS_USUARIO
        obj.Nivel = 1
        If e.KeyCode = Keys.F1 Then
            Funciones.ayudaF1_(Me.txtLogin, obj)
        End If
    End Sub
    Private Sub txtLogin_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLogin.KeyPress, txtPass.KeyPress
        ' Enter acts like Tab, moving focus forward from either text box.
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Then
            Me.ProcessTabKey(True)
        End If
    End Sub
    Private Sub txtPass_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPass.KeyDown
        If e.KeyCode = Keys.F1 Then
            Funciones.ayudaF1_(Me.txtPass, "Contraseña de usuario para acceder al sistema.")
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order: day of month, then weekday flag, then time of day; the first failure
    ''' shows its message and returns False.
    ''' </summary>
    Private Function validaUsuario_(ByVal mUSER As Classes.CLS_USUARIO) As Boolean
        Try
            validaUsuario_ = True
            ' Both bounds are inclusive; with DiaInicio 1 and DiaFin 15, the 20th is rejected.
            If Now.Day < mUSER.DiaInicio Or Now.Day > mUSER.DiaFin Then
                MessageBox.Show("Usted no tiene acceso este día  del mes", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            ' Each weekday maps to one Boolean flag on the user; a False flag denies access.
            Select Case Now.DayOfWeek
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
            Dim smiNow As String
            Dim smiMin As String
            Dim smiMax As String

            ' Both sides use zero-padded "HH:mm" strings, so a plain string comparison orders them
            ' like times.
            smiNow = Format(Now, "HH:mm")
            ' With HoraInicial 8 and MinutoInicial 0 this gives "08:00"; at 07:59, "07:59" <
            ' "08:00" and access is denied.
            smiMin = Format(mUSER.HoraInicial, "0#") & ":" & Format(mUSER.MinutoInicial, "0#")
            smiMax = Format(mUSER.HoraFinal, "0#") & ":" & Format(mUSER.MinutoFinal, "0#")

            ' The upper bound is inclusive; with an end of 18:30, 18:30 passes and 18:31 fails.
            If smiNow < smiMin Or smiNow > smiMax Then
                MessageBox.Show("Usted no tiene acceso a esta hora del día", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            validaUsuario_ = True
        Catch ex As Exception
            ' The message names the method so the error can be traced to this check.
            MessageBox.Show("validaUsuario_: " & ex.Message)
        End Try
    End Function


    Private Sub xLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The label's Text follows the ProjectName property of the global configuration object
        ' through data binding.
        ProjectNameLabelControl.DataBindings.Add("Text", [GLOBAL].CONFIG, "ProjectName")
    End Sub
End Class
End Namespace
