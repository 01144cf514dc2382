' Holds one program's satellite record: code, serial key, creation and expiry dates, active flag
' and version.
Namespace EntityObjects
Public Class CLS_SatelliteInfo

    ''' <summary>
    ''' Each constant's text matches the name of a property below, so code can refer to fields by
    ''' name without typing the strings by hand.
    ''' </summary>
    Public Class FieldName
        Public Const ProgramCode As String = "ProgramCode"
        Public Const SerialKey As String = "SerialKey"
        Public Const CreationDate As String = "CreationDate"
        Public Const IsActive As String = "IsActive"
        Public Const ExpirationDate As String = "ExpirationDate"
        Public Const Version As String = "Version"

    End Class

    Public Property ProgramCode As String
    Public Property SerialKey As String
    Public Property CreationDate As Date
    Public Property IsActive As Boolean
    Public Property ExpirationDate As Date
    Public Property Version As String

End Class
End Namespace
