' Spells whole numbers out in uppercase Spanish words, builds the list of numeric format strings
' with Spanish labels, keeps only numeric characters, and rounds decimals one place at a time.
' Num2Text calls itself: it names the largest part of the value and recurses on the quotient and
' the remainder. Every function is shared and keeps no state. Failures are rethrown as a plain
' Exception that carries only the message.
Imports LORVAVEX.EVRERA.Data

Namespace BusinessLayer
Public Class CLS_Numeric
    Public Shared Function Num2Text(value As Long) As String
        Dim Resultado As String
        Dim Prefijo As String = ""
        Try
            ' A negative value is spelled as its absolute value with "(-)" in front. Long.MinValue
            ' has no positive counterpart, so Math.Abs overflows and the error goes to the Catch.
            If value < 0 Then
                Prefijo = "(-)"
                value = Math.Abs(value)
            End If
            ' Cases are tested from top to bottom, so each "Is <" range only gets values that no
            ' exact case above it matched. For example, 17 falls through to "Is < 20" and gives
            ' "DIECI" & "SIETE".
            Select Case (value)
                Case 0 : Resultado = "CERO"
                Case 1 : Resultado = "UN"
                Case 2 : Resultado = "DOS"
                Case 3 : Resultado = "TRES"
                Case 4 : Resultado = "CUATRO"
                Case 5 : Resultado = "CINCO"
                Case 6 : Resultado = "SEIS"
                Case 7 : Resultado = "SIETE"
                Case 8 : Resultado = "OCHO"
                Case 9 : Resultado = "NUEVE"
                Case 10 : Resultado = "DIEZ"
                Case 11 : Resultado = "ONCE"
                Case 12 : Resultado = "DOCE"
                Case 13 : Resultado = "TRECE"
                Case 14 : Resultado = "CATORCE"
                Case 15 : Resultado = "QUINCE"
                Case Is < 20 : Resultado = "DIECI" & Num2Text(value - 10)
                Case 20 : Resultado = "VEINTE"
                ' Covers 21 to 29. For example, 23 gives "VEINTI" & "TRES" = "VEINTITRES".
                Case Is < 30 : Resultado = "VEINTI" & Num2Text(value - 20)
                Case 30 : Resultado = "TREINTA"
                Case 40 : Resultado = "CUARENTA"
                Case 50 : Resultado = "CINCUENTA"
                Case 60 : Resultado = "SESENTA"
                Case 70 : Resultado = "SETENTA"
                Case 80 : Resultado = "OCHENTA"
                Case 90 : Resultado = "NOVENTA"
                ' For example, 47 gives Num2Text(40) & " Y " & Num2Text(7) = "CUARENTA Y SIETE".
                Case Is < 100 : Resultado = Num2Text(Int(value \ 10) * 10) & " Y " & Num2Text(value Mod 10)
                Case 100 : Resultado = "CIEN"
                Case Is < 200 : Resultado = "CIENTO " & Num2Text(value - 100)
                ' Regular hundreds join the unit word to "CIENTOS", so 300 gives "TRESCIENTOS".
                ' 500, 700 and 900 are irregular and are listed separately below.
                Case 200, 300, 400, 600, 800 : Resultado = Num2Text(Int(value \ 100)) & "CIENTOS"
                Case 500 : Resultado = "QUINIENTOS"
                Case 700 : Resultado = "SETECIENTOS"
                Case 900 : Resultado = "NOVECIENTOS"
                ' For example, 347 gives "TRESCIENTOS" & " " & Num2Text(47).
                Case Is < 1000 : Resultado = Num2Text(Int(value \ 100) * 100) & " " & Num2Text(value Mod 100)
                Case 1000 : Resultado = "MIL"
                Case Is < 2000 : Resultado = "MIL " & Num2Text(value Mod 1000)
                Case Is < 1000000
                    Resultado = Num2Text(Int(value \ 1000)) & " MIL"
                    ' A nonzero remainder converts to True, so 5000 gives "CINCO MIL" and not
                    ' "CINCO MIL CERO".
                    If value Mod 1000 Then Resultado = Resultado & " " & Num2Text(value Mod 1000)
                Case 1000000 : Resultado = "UN MILLON"
                Case Is < 2000000 : Resultado = "UN MILLON " & Num2Text(value Mod 1000000)
                Case Is < 1000000000000
                    ' For example, 2500000 gives Int(2.5) = 2, so "DOS MILLONES", and the
                    ' remainder 500000 adds " QUINIENTOS MIL".
                    Resultado = Num2Text(CLng(Int(value / 1000000))) & " MILLONES"
                    If (value - Int(value / 1000000) * 1000000) <> 0 Then Resultado = Resultado & " " & Num2Text(CLng(value - Int(value / 1000000) * 1000000))
                Case 1000000000000
                    Resultado = "UN BILLON"
                Case Is < 2000000000000
                    Resultado = "UN BILLON " & Num2Text(CLng(value - Int(value / 1000000000000) * CDbl(1000000000000)))
                Case Else
                    ' From two trillion (10^12) up, the quotient is at most about 9.2 million and
                    ' is spelled by the millions branches.
                    Resultado = Num2Text(CLng(Int(value / CDbl(1000000000000)))) & " BILLONES"
                    If (value - Int(value / 1000000000000) * CDbl(1000000000000)) <> 0 Then Resultado = Resultado & " " & Num2Text(CLng(value - Int(value / 1000000000000) * 1000000000000))
            End Select
            ' Recursive calls always receive nonnegative values, so "(-)" appears only once, at
            ' the outermost call.
            Return Prefijo & Resultado
        Catch ex As Exception
            Console.WriteLine("ModFunciones.Num2Text: " & ex.Message)
            ' Every recursion level catches and rethrows, so an inner failure gets the label once
            ' for each level.
            Throw New Exception("ModFunciones.Num2Text: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Builds a new table on each call. It holds four rows whose Value is a .NET standard numeric
    ''' format string: "c" is currency and "n" is number, followed by the number of decimals.
    ''' </summary>
    Public Shared Function GetFormatStringTable() As GeneralTables.ValueDescriptionDataTableDataTable
        Try

            Dim FormatTable As New GeneralTables.ValueDescriptionDataTableDataTable()
            Dim FormatRow As GeneralTables.ValueDescriptionDataTableRow

            FormatRow = FormatTable.NewValueDescriptionDataTableRow
            FormatRow.Value = "c2"
            FormatRow.Description = "Moneda 2 decimales"
            FormatTable.Rows.Add(FormatRow)

            FormatRow = FormatTable.NewValueDescriptionDataTableRow
            FormatRow.Value = "c0"
            FormatRow.Description = "Moneda 0 decimales"
            FormatTable.Rows.Add(FormatRow)

            FormatRow = FormatTable.NewValueDescriptionDataTableRow
            FormatRow.Value = "n2"
            FormatRow.Description = "Numerico 2 decimales"
            FormatTable.Rows.Add(FormatRow)

            FormatRow = FormatTable.NewValueDescriptionDataTableRow
            FormatRow.Value = "n0"
            FormatRow.Description = "Numerico sin decimales"
            FormatTable.Rows.Add(FormatRow)

            Return FormatTable
        Catch exp As Exception
            Dim msg As String = String.Format("CLS_Numeric.GetFormatStringTable: {0}", exp.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    Public Shared Function Justnum(Chars As Char) As String
        Try
            Dim Texto As String = String.Empty

            ' The Char is returned as a one-character string when IsNumeric accepts it. Otherwise
            ' the result is an empty string.
            If (IsNumeric(Chars) = True) Then
                Return Chars
            Else
                Return ""
            End If

        Catch exp As Exception
            Throw New Exception(exp.Message)
        End Try
    End Function
    Public Shared Function JustnumC(Chars As String) As String
        Try
            Dim Texto As String = String.Empty
            If (IsNumeric(Chars) = True) Then
                Return Chars
            ElseIf String.Compare(Chars, ".") = 0 Then
                Return Chars
            Else
                Return ""
            End If
        Catch exp As Exception
            Throw New Exception(exp.Message)
        End Try
    End Function
    Public Shared Function RoundToUp(ByVal Value As Decimal, Decimals As Integer, Round As Integer, mode As MidpointRounding) As Decimal
        Try
            Dim rv As Decimal
            rv = Value
            ' Rounds from Decimals down to Round, one place per step, so each rounding feeds the
            ' next. For example, 2.4449 with 4 and 2 and AwayFromZero goes 2.4449, then 2.445,
            ' then 2.45, where one Math.Round to 2 places gives 2.44. If Round is greater than
            ' Decimals, the loop does not run and Value comes back unchanged.
            For i As Integer = Decimals To Round Step -1
                rv = Math.Round(rv, i, mode)
            Next
            Return rv
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
End Class
End Namespace
