' Holds a satellite serial key record together with its sale code and a sale quantity, which can
' be fractional.
Namespace EntityObjects
Public Class CLS_SatelliteSerialKeyInfo

    Public Property ProgramCode As String
    Public Property SerialKey As String
    Public Property CreationDate As Date
    Public Property IsActive As Boolean
    Public Property ExpirationDate As Date
    Public Property SaleCode As String
    Public Property SaleQuantity As Double

End Class
End Namespace
