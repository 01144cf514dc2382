Public Class CLS_ENUMERATORS
    ''' <summary>
    ''' Nivel de seguridad de un password: número de criterios cumplidos (0 a 5).
    ''' </summary>
    Public Enum eSecurityLevel
        NONE = 0
        VERY_WEAK = 1
        WEAK = 2
        MEDIUM = 3
        STRONG = 4
        VERY_STRONG = 5
    End Enum
End Class
