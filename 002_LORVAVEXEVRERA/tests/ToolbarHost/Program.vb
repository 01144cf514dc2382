''' <summary>
''' Runs CTRL_TOOLHERRAMIENTAS.startNewAgenda as the signed-in user (arguments: user id, login) from a program
''' in the tests' folder, as the application would from its own folder.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        LORVAVEX.EVRERA.GLOBAL.gUsuario = New LORVAVEX.EVRERA.Classes.CLS_USUARIO With {.ID = CInt(args(0)), .Login = args(1)}
        Call New LORVAVEX.EVRERA.Controls.CTRL_TOOLHERRAMIENTAS().startNewAgenda()
    End Sub
End Module
