' Holds shared date helpers: a Spanish month-name lookup, a parser that accepts a fixed list of
' date layouts, and two ways to read the user's short date format (from the current culture or
' from the per-user registry). ParseExact relies on GetCurrentDateFormats to re-shape what it
' parses. None of the members keep state apart from the month-name array.
Imports Microsoft.Win32

Namespace BusinessLayer
    Public Class CLS_DateTime

        Public Enum eMonthNames
            Enero = 1
            Febrero
            Marzo
            Abril
            Mayo
            Junio
            Julio
            Agosto
            Septiembre
            Octubre
            Noviembre
            Diciembre
        End Enum
        ''' <summary>
        ''' The names come out in the order of their values 1 to 12, so index 0 is Enero and a month
        ''' number maps to index number minus 1.
        ''' </summary>
        Public Shared MonthArray() As String = [Enum].GetNames(GetType(eMonthNames))

        Public Shared Function GetMonthName_ESMX(MonthNumber As Integer) As String
            Dim sMonthName As String = Nothing
            Try
                ' Numbers outside 1 to 12 return Nothing instead of throwing; for example, 3 reads
                ' MonthArray(2), which is Marzo.
                If MonthNumber > 0 AndAlso MonthNumber < 13 Then
                    sMonthName = MonthArray(MonthNumber - 1)
                End If
            Catch ex As Exception
                Dim sErr As String = String.Format("CLS_DateTime.GetMonthName_ESMX: {0}", ex.Message)
                Console.WriteLine(sErr)
                Throw New Exception(sErr)
            End Try
            GetMonthName_ESMX = sMonthName
        End Function


        Public Shared Function GetCurrentDateFormats() As String
            Dim _CultureInfo As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
            Return _CultureInfo.DateTimeFormat.ShortDatePattern
        End Function
        Public Shared Function ParseExact(ByVal DateString As String) As Date
            '' String format to Date
            Try
                '' This parse handle custom formats in DataBase and output formatted date as user settings
                Dim strFormats() As String = {"dd/MM/yyyy", "yyyyMMdd", "M/d/yyyy", "MM/dd/yyyy", "dd/MM/yyyy HH:mm:ss", "MM-dd-yyyy", "yyyy/MM/dd", "yyyy-MM-dd", "yyyyMMdd HHmmss", "yyyyMMdd HH:mm:ss"}
                ' Input that matches none of the layouts throws, and the catch below rethrows it
                ' as a FormatException that keeps only the message.
                Dim TempDateString As Date = Date.ParseExact(DateString, strFormats, System.Globalization.CultureInfo.CurrentCulture, System.Globalization.DateTimeStyles.None)
                ' Formatting with the culture's short date pattern and converting back keeps a
                ' parsed time of day only if that pattern holds time fields.
                TempDateString = CDate(TempDateString.ToString(GetCurrentDateFormats()))

                Return TempDateString
            Catch ex As Exception
                Throw New System.FormatException(ex.Message)
            End Try
        End Function
        Public Shared Function GetCurrentDateFormatsCustom() As String
            Try
                Dim sKey As Object = "Control Panel\\International"
                Dim rkey As RegistryKey = Registry.CurrentUser.OpenSubKey(CStr(sKey), False)
                Dim DateFormats As String = ""

                If rkey IsNot Nothing Then
                    ' If the value is missing, the default 0 converts to "0". Any exception in
                    ' this method yields an empty string.
                    DateFormats = CStr(rkey.GetValue("sShortDate", 0))
                    rkey.Close()
                End If

                Return DateFormats
            Catch ex As Exception

                Return String.Empty
            End Try
        End Function
    End Class

End Namespace
