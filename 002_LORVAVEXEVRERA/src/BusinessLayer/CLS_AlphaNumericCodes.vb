' Generates successive codes. GetNextCode36 counts in base 36 over the digits and then the
' uppercase letters, and GetNextLetter steps a letter string the way column names advance (a, b,
' …, z, aa). Both work from the last character leftward and carry into the next position when a
' character wraps around.
Option Strict On
Option Explicit On

Namespace BusinessLayer
Public Class CLS_AlphaNumericCodes
    ''' <summary>
    ''' Dada una clave alfanumérica
    ''' genera la siguiente clave en
    ''' orden alfanumérico
    ''' </summary>
    ''' <param name="ActualCode">Clave anterior, sólo caracteres alfanuméricos en mayúsculas</param>
    ''' <returns>Siguiente clave, o exception si se alcanza valor máximo o
    ''' si la clave anterior contiene un caracter invalido
    ''' </returns>
    Public Shared Function GetNextCode36(ByVal ActualCode As String) As String
        Dim siguienteClave As String = ""
        Dim entero As Integer
        ' Rejects codes longer than four characters, the value "ZZZZ", and any character outside
        ' 0-9 and A-Z. Lowercase letters are therefore rejected, and an empty code returns an
        ' empty string.
        validar(ActualCode)
        For i As Integer = ActualCode.Length - 1 To 0 Step -1
            entero = getEnteroDeCaracterClave36(ActualCode.Chars(i)) + 1
            ' A digit that overflows past Z becomes 0 and the carry moves left. At the leftmost
            ' position the carry adds a new leading 1, so "ZZZ" becomes "1000".
            If entero >= 36 Then
                If i = 0 Then
                    siguienteClave = "10" + siguienteClave
                Else
                    siguienteClave = "0" + siguienteClave
                End If
                Continue For
            Else
                siguienteClave = getCaracterClave36DeValorEntero(entero) + siguienteClave
                ' The untouched prefix is put back in front. For example, "A9Z" gives Z→0 with a
                ' carry, then 9→A, which produces "AA0".
                siguienteClave = ActualCode.Substring(0, i) + siguienteClave
                Exit For
            End If
        Next
        Return siguienteClave

    End Function
    ''' <summary>
    ''' Obtener la siguiente Letra
    ''' </summary>
    Public Shared Function GetNextLetter(ByVal Letter As String) As String
        Dim Actual As String
        Dim letrerLen As Long = Len(Letter)
        ' When i reaches 0, every character has wrapped, so an extra "a" is prepended: "zz"
        ' becomes "aaa". Note that "Z" also wraps to lowercase "a".
        For i As Long = letrerLen To 0 Step -1
            If i = 0 Then
                Letter = "a" & Letter
                Exit For
            Else
                Actual = Mid(Letter, CInt(i), 1)
                If Actual = "z" OrElse Actual = "Z" Then
                    Letter = Left(Letter, CInt(i - 1)) & "a" & Mid(Letter, CInt(i + 1), CInt(letrerLen))
                Else
                    Letter = Left(Letter, CInt(i - 1)) & Chr(Asc(Actual) + 1) & Mid(Letter, CInt(i + 1), CInt(letrerLen))
                    Exit For
                End If
            End If
        Next i
        Return Letter
    End Function
    Private Shared Function getEnteroDeCaracterClave36(ByVal caracter As Char) As Integer
        Dim valorASCII As Integer = Asc(caracter)
        ' Uppercase letters map to 10-35 ('A' is 65, so 65-55 = 10); digits map to 0-9.
        If valorASCII >= 65 And valorASCII <= 90 Then
            Return valorASCII - 55
        Else
            Return valorASCII - 48
        End If
    End Function
    Private Shared Function getCaracterClave36DeValorEntero(ByVal entero As Integer) As Char
        If entero >= 0 And entero <= 9 Then
            Return Chr(entero + 48)
        Else
            Return Chr(entero + 55)
        End If
    End Function
    Private Shared Sub validarCaracter(ByVal caracter As Char)
        Dim caracterASCII As Integer = Asc(caracter)
        If Not (caracterASCII >= 65 And caracterASCII <= 90 Or caracterASCII >= 48 And caracterASCII <= 57) Then
            Throw New Exception("Caracter invalido: " + caracter)
        End If
    End Sub
    Private Shared Sub validar(ByVal claveAnterior As String)
        ' The length check runs before the character check, so an overlong code fails with the
        ' length message even if it also contains invalid characters.
        If claveAnterior.Length > 4 Then
            Throw New Exception("4 caracteres maximo")
        End If
        If claveAnterior.Equals("ZZZZ") Then
            Throw New Exception("Maximo valor alcanzado")
        End If
        For i As Integer = 0 To claveAnterior.Length - 1
            validarCaracter(claveAnterior.Chars(i))
        Next
    End Sub
End Class
End Namespace
