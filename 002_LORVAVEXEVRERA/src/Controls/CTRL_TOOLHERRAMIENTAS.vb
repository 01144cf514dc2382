' Provides a toolbar whose buttons, chosen by position, open tool dialogs, change the user's
' password, launch the external agenda program or close the hosting form. The handlers act on the
' global gUsuario, which the constructor that takes a user assigns. The keys and desc arrays are
' parallel lists of shortcut names and descriptions handed to the Teclas dialog. After the
' messages dialog closes, the control checks messages again and raises MessageFormClosed so the
' host can react.
Imports LORVAVEX.EVRERA.Forms

Namespace Controls
Public Class CTRL_TOOLHERRAMIENTAS

    ''' <summary>
    ''' Each entry of keys lines up by index with the entry of desc at the same position.
    ''' </summary>
    Private keys() As String = {"F2", "F6", "F8", "F9", "F10", "F12", "Ctrl>+<B"}
    Private desc() As String = {"Configuración de Permisos", "Configuración books", "Usuarios y contraseñas",
          "Licencia y proyectos", "Configuración de ejecutables", "Configuración de menus",
          "___ Consulta bitacora"}

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal Usuario As LORVAVEX.EVRERA.Classes.CLS_USUARIO, ByVal FormaPrincipal As System.Windows.Forms.Form)
        InitializeComponent()
        gUsuario = Usuario
    End Sub

    Public Event MessageFormClosed()

    Public Property keyNames() As String()
        Get
            Return keys
        End Get

        Set(ByVal keyz As String())
            keys = keyz
        End Set
    End Property

    Public Property keyDescriptions() As String()
        Get
            Return desc
        End Get

        Set(ByVal Values As String())
            desc = Values
        End Set
    End Property

    Private Sub ToolBarHerramientas_ButtonClick(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) _
        Handles ToolBarHerramientas.ButtonClick

        Dim Frm As Form = Nothing

        Try

            ' Buttons are identified by their index in the toolbar, so reordering or inserting
            ' buttons changes which action runs.
            Select Case ToolBarHerramientas.Buttons.IndexOf(e.Button)

                Case 0
                    ' Only users of level 1 pass the key and description arrays to Teclas. Other
                    ' levels open it through its parameterless constructor.
                    If gUsuario.Nivel = 1 Then
                        Frm = New Forms.Teclas(keys, desc)
                        Frm.ShowDialog()
                    Else
                        Frm = New Forms.Teclas()
                        Frm.ShowDialog()
                    End If

                Case 1
                    Frm = New Forms.Calculadora
                    Frm.ShowDialog()

                Case 2
                    Frm = New Forms.Calendario
                    Frm.ShowDialog()

                Case 3
                    Frm = New Forms.Mensajes(gUsuario)
                    Frm.ShowDialog()
                    verificaMensajes_()

                    RaiseEvent MessageFormClosed()

                Case 4
                    Frm = New Forms.Agenda()
                    Frm.ShowDialog()

                Case 5
                    Dim Frm2 As Forms.Preguntas = New Forms.Preguntas
                    Frm = Frm2
                    Frm2.userInitials = gUsuario.Iniciales
                    Frm2.userName = gUsuario.Nombre
                    Frm2.userLevel = CStr(gUsuario.Nivel)
                    Frm2.ShowDialog()

                Case 6
                    ChPass_(gUsuario)

                Case 7
                    startNewAgenda()
                Case 8
                    ' Closes the form that hosts this control. Exit Sub still runs the Finally
                    ' block, which finds Frm Nothing and disposes nothing.
                    If Me.FindForm IsNot Nothing Then Me.FindForm.Close()

                    Exit Sub
            End Select

        Catch ex As Exception
            MessageBox.Show("toolHerramientas_ButtonClick: " & ex.Message)
        Finally
            ' Disposes whichever dialog a case created, including the Preguntas form through its
            ' Frm alias. Cases 6 to 8 leave Frm as Nothing.
            If Frm IsNot Nothing Then Frm.Dispose()
        End Try
    End Sub

    Private Sub verificaMensajes_()

        Dim Result As Integer = CheckNewMessage_(CStr(gUsuario.ID))

        If Result > 0 Then
        Else
        End If

    End Sub

    ''' <summary>
    ''' Runs AgendaActividades.exe from the folder returned by mod_path_ and blocks the calling
    ''' thread until it exits. The user ID and login go in as space-separated arguments, so a login
    ''' that contains spaces arrives as more than two arguments.
    ''' </summary>
    Public Sub startNewAgenda()
        Dim camino As String
        Dim startInfo As ProcessStartInfo
        Dim newProcess As Process

        Dim bResult As Boolean = True

        camino = Application.StartupPath
        bResult = True


        If System.IO.File.Exists(mod_path_(camino) + "AgendaActividades.exe") Then

            startInfo = New ProcessStartInfo()
            newProcess = New Process()

            ' push_bitacora_ runs before Start, so it has already run if Start then throws.
            push_bitacora_(gUsuario, "Agenda de Actividades", 3)

            'se invoca a la applicación de: ProcessStartInfo
            startInfo.FileName = mod_path_(camino) & "AgendaActividades.exe"
            startInfo.WorkingDirectory = camino

            startInfo.Arguments = gUsuario.ID & " " & gUsuario.Login
            newProcess.StartInfo = startInfo
            newProcess.Start()
            newProcess.WaitForExit()
            newProcess.Dispose()
        Else
            MessageBox.Show("No puedo ejecutar la agenda", "Aviso")
        End If

    End Sub

End Class
End Namespace
