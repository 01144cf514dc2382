' Entity with four integer properties, built on Domain.EntidadBase.
Namespace CORE
Public Class ClsEqubarra
    Inherits Domain.EntidadBase

    Public Property iNumConsecutivo As Integer
    Public Property iIDPatio As Integer
    Public Property iNumEquiv As Integer
    Public Property iNumDiam As Integer

End Class
End Namespace
