' Reads named values from a command-line argument shaped like a query string,
' "?name=value&name=value", and offers the three known names as the keys of an empty Hashtable.
Namespace BusinessLayer
Public Class CLS_ExecutableArguments
    Public Sub New()

    End Sub

    Public Class ArgumentNames

        Public Const USR As String = "USR"
        Public Const PASS As String = "PASS"
        Public Const URLDOC As String = "URLDOC"

    End Class

    ''' <summary>
    ''' Each key maps to Nothing; the three names differ, so Add never meets a duplicate key.
    ''' </summary>
    Public Function GetArgumentHashtable() As Hashtable
        Dim MyHash As New Hashtable
        MyHash.Add(ArgumentNames.USR, Nothing)
        MyHash.Add(ArgumentNames.PASS, Nothing)
        MyHash.Add(ArgumentNames.URLDOC, Nothing)

        Return MyHash

    End Function

    ''' <summary>
    ''' Scans every argument and returns the value of the first matching piece. It returns "" when
    ''' CommandLine is Nothing or empty or nothing matches, so a missing name and an empty value
    ''' look the same.
    ''' </summary>
    Public Shared Function ArgumentRequest(CommandLine As System.Collections.ObjectModel.ReadOnlyCollection(Of String), DesiredArgument As String) As String
        Dim Result As String = ""

        If (Not CommandLine Is Nothing AndAlso CommandLine.Count > 0) Then
            For Each argument As String In CommandLine
                If (argument.Trim().StartsWith("?", StringComparison.Ordinal)) Then
                    Dim Arguments As String() = argument.TrimStart().Substring(1).Split("&")
                    If (Not Arguments Is Nothing AndAlso Arguments.Count > 0) Then
                        For Each individualargument As String In Arguments
                            ' A piece matches when the text before its first "=" is the name.
                            ' The first match wins.
                            If (InStr(individualargument, "=") > 0 AndAlso individualargument.Substring(0, InStr(individualargument, "=") - 1) = DesiredArgument) Then
                                ' InStr is 1-based, so its result is the 0-based index just past
                                ' "=": in "USR=ana" it is 4, and Substring(4) gives "ana". Any
                                ' later "=" stays in the value, so "a=b=c" yields "b=c".
                                Dim IndexStart = InStr(individualargument, "=")
                                Result = individualargument.Substring(IndexStart)
                                Return Result
                            End If
                        Next
                    End If
                End If
            Next
        End If

        Return Result
    End Function

End Class
End Namespace
