Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Text
Imports System.Security.Cryptography

Namespace BusinessLayer
    ''' <summary>
    '''     Class for validating and inserting values in the system
    ''' </summary>
    ''' <remarks>
    '''     000-000-000 23-Noviembre-2016 Se agrega validacion de personas fisicas que no manejan "-"
    '''     000-000-000 03-Marzo-2017 Se agrega validacion de RFC
    ''' </remarks>
    Public Class CLS_RegEx

        ''' <summary>
        '''     Valida que el RFC, con el formato correcto para Personas Fisicas y Personas Morales
        ''' </summary>
        ''' <param name="Value">Cadena que se validara</param>
        ''' <returns>Verdadero si cumple con el formato correcto; de lo contrario Falso</returns>
        ''' <remarks>
        '''     000-000-000 11-Abril-2016 Creacion de la Clase
        ''' </remarks>

        Public Shared Function IsRFCValid(Value As String) As Boolean
            ' Null or empty input returns True without matching. Other input is trimmed and
            ' matched case-sensitively, so lowercase letters fail.
            Try

                If Not String.IsNullOrEmpty(Value) Then
                    ' Three or four uppercase letters or &, then six digits, then an optional
                    ' block of exactly three characters of any kind. "ABC123456" and
                    ' "ABCD123456XY1" both pass.
                    Dim Pattern As String = "^[A-Z&]{3,4}(\d{6})((\D|\d){3})?$"
                    Dim m As Match = Regex.Match(Value.Trim(), Pattern)
                    If Not m.Success Then
                        Return False
                    End If
                End If
                Return True
            Catch ex As Exception
                Throw New Exception($"IsRFCValid: {ex.Message}")
            End Try
        End Function

        Public Shared Function IsRFCValidPersonaFisica(Value As String) As Boolean
            Try

                If Not String.IsNullOrEmpty(Value) Then
                    ' Same shape as IsRFCValid, but Ñ is allowed in the prefix and the tail must
                    ' be uppercase letters or digits.
                    Dim Pattern As String = "^[A-ZÑ&]{3,4}(\d{6})(([A-Z0-9]){3})?$"
                    Dim m As Match = Regex.Match(Value.Trim(), Pattern)
                    If Not m.Success Then
                        Return False
                    End If
                End If
                Return True
            Catch ex As Exception
                Throw New Exception($"IsRFCValid: {ex.Message}")
            End Try
        End Function
        Public Shared Function IsRFCValidPersonaFisica_Guion(Value As String) As Boolean
            Try

                If Not String.IsNullOrEmpty(Value) Then
                    ' Hyphens are required after the prefix and after the digits even when the
                    ' tail is absent: "ABCD-123456-" passes and "ABCD-123456" fails.
                    Dim Pattern As String = "^[A-ZÑ&]{3,4}-(\d{6})-((\D|\d){3})?$"
                    Dim m As Match = Regex.Match(Value.Trim(), Pattern)
                    If Not m.Success Then
                        Return False
                    End If
                End If
                Return True
            Catch ex As Exception
                Throw New Exception($"IsRFCValid: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        '''     Valida que los nombres de archivos del proyecto comiencen por letra Mayúscula y que únicamente puedan venir dígitos
        '''     y letras
        ''' </summary>
        ''' <param name="FileName">Nombre de archivo que se evaluara</param>
        ''' <returns>Verdadero o Falso</returns>
        ''' <remarks>
        '''     000-000-000 11-Abril-2016 Creacion de la Clase
        ''' </remarks>
        Public Shared Function FileNameIsValid(FileName As String) As Boolean
            Try
                If Not String.IsNullOrEmpty(FileName) Then
                    ' Accepts one uppercase letter, followed by any number of letters, digits or
                    ' underscores: "A", "Ab" and "Abc" pass. Empty input returns True.
                    Dim Pattern As String = "^[A-Z]{1}[a-zA-Z0-9_]*$"
                    Dim m As Match = Regex.Match(FileName.Trim(), Pattern)
                    If Not m.Success Then
                        Return False
                    End If
                End If
                Return True
            Catch ex As Exception
                Dim Message As String = $"ValidationFunctions.FileNameIsValid: {ex.Message}"
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function
        ''' <summary>
        '''     Cadena a quitar los acentos y regresar solamente los caractéres estándares de AlfaNúmericos
        ''' </summary>
        ''' <param name="Value">Cadena que se transformara</param>
        ''' <returns>Cadena de Caracteres Estándar</returns>
        ''' <remarks>
        '''     000-000-000 22-Abril-2016 Creacion de la Clase
        ''' </remarks>
        Public Shared Function CleanDiacritics(Value As String, Optional Regex As String = "[^&^_@|a-zA-Z0-9 ,./-]") As String
            Try
                ' Null or empty Value is returned unchanged.
                If Not String.IsNullOrEmpty(Value) Then
                    ' FormD splits an accented letter into its base letter plus a combining mark,
                    ' e.g. "é" into "e" and U+0301, so a pattern can remove the mark alone.
                    Dim Normalized As String = Value.Normalize(System.Text.NormalizationForm.FormD)
                    Dim regex_ As New Regex(Regex)
                    ' Every match of the supplied pattern is removed, and characters outside it
                    ' are kept.
                    Return regex_.Replace(Normalized, "")
                End If
                Return Value
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        Public Shared Function IsRFCValid2(Value As String) As Boolean
            Try
                If Not String.IsNullOrEmpty(Value) Then
                    ' Total length is fixed at 12 or 13 characters. Among the six digits, the
                    ' third must be 0-1 and the fifth 0-3: "ABCD850101AB1" passes, "ABCD852101AB1"
                    ' fails. The last character must be a digit or "A".
                    Dim Pattern As String = "^[A-ZÑ&]{3,4}[0-9]{2}[0-1][0-9][0-3][0-9][A-Z,0-9][A-Z,0-9][0-9A]$"
                    Dim m As Match = Regex.Match(Value.Trim(), Pattern)
                    If Not m.Success Then
                        Return False
                    End If
                End If
                Return True
            Catch ex As Exception
                Throw New Exception($"IsRFCValid: {ex.Message}")
            End Try
        End Function
    End Class
End Namespace
