Namespace BusinessLayer
    ''' <summary>
    ''' Declared by ValidateLicenseXtraUserControl and created by xCNC170010; neither uses a member of it.
    ''' </summary>
    Public Class CLS_License
    End Class
End Namespace
