' Entity with two integer properties and one Double, built on Domain.EntidadBase.
Namespace CORE
Public Class ClsSobreseq
    Inherits Domain.EntidadBase

    Public Property iNumConsecutivo As Integer
    Public Property iIDPatio As Integer
    Public Property fNumTension As Double

End Class
End Namespace
