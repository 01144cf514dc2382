' Holds two month-first format strings, one date-only and one with 24-hour time.
Namespace CONSTANTS
    Public Module DateFormat
        Public Const SQLDateFormat As String = "MM/dd/yyyy"
        Public Const SQLDateTimeFormat As String = "MM/dd/yyyy HH:mm:ss"
    End Module
End Namespace
