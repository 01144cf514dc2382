' Shared helpers for a WinForms program. They cover path and string formatting, reversible text
' encoding, writing rows to the dbBITACORA log table through SqlHelper, splitting a date range
' into a DataTable of segments, name initials, enum descriptions, password scoring, MAC lookup and
' hashing. Thin wrappers open modal forms and hand back what the user picked. The class keeps no
' state of its own; connection strings and paths come from [GLOBAL].CONFIG. Codifica_ and
' Decodifica_ form a pair, and the SQL builders pass user text through sqlEscape before it goes
' inside quotes.
Imports System.Text
Imports System.Security.Cryptography
Imports System.Net.NetworkInformation
Imports System.Management

''' <summary>
''' Every method is Shared and the constructor is private, so callers use the class name and never
''' create an instance.
''' </summary>
Public NotInheritable Class Funciones

    'Funciones para hacer Update del DataGrid
    Public Declare Function SendMessage Lib "user32.DLL" (ByVal hWnd As IntPtr,
                                                          ByVal wMsg As Integer,
                                                          ByVal wParam As Integer,
                                                          ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' Message number sent through SendMessage; for WM_SETREDRAW a wParam of 0 stops the window
    ''' repainting and 1 lets it repaint again.
    ''' </summary>
    Public Const WM_SetRedraw As Integer = 11

    ''' <summary>
    ''' Private so that no instance of this helper class can be created.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Inserta la contra barra (\) del substring final
    ''' </summary>
    ''' <remarks>Formatea texto para salida</remarks>
    Public Shared Function mod_path_(ByVal path As String) As String
        ' The input is trimmed first so trailing spaces don't hide an existing separator; for
        ' example "C:\temp " becomes "C:\temp\", and "C:\temp\" stays as it is.
        path = Trim(path)
        Dim li As String = Right(path, 1)

        ' Right gives an empty string for empty input, which differs from the separator, so an
        ' empty path comes back as just the separator.
        If Not li = IO.Path.DirectorySeparatorChar Then
            Return Trim(path) & IO.Path.DirectorySeparatorChar
        Else
            Return Trim(path)
        End If
    End Function

    ''' <summary>
    ''' Builds the per-project temporary folder and returns its path with no trailing separator, so
    ''' callers must add one (for example with mod_path_) before appending a file name.
    ''' </summary>
    Public Shared Function GetTempPath() As String

        ' Path.GetTempPath already ends with a separator, so "NASATMP" and the project code are
        ' appended directly, as in "<temp>\NASATMPXYZ".
        Dim sTemp As String = String.Format("{0}NASATMP{1}", System.IO.Path.GetTempPath(), [GLOBAL].CONFIG.ProjectCode)
        ' CreateDirectory also makes any missing parent folders; the Exists check only avoids
        ' calling it when the folder is already there.
        If Not System.IO.Directory.Exists(sTemp) Then
            System.IO.Directory.CreateDirectory(sTemp)
        End If

        Return sTemp

    End Function

    ''' <summary>
    ''' Abre un archivo o una liga con el programa que tenga asociado
    ''' </summary>
    Public Shared Sub OpenFileOrLink(ByVal FileOrLink As String, Optional ByVal WorkingDirectory As String = "")
        ' The file or link itself is the thing to start, so the program associated with it is the
        ' one that opens.
        Dim psi As New ProcessStartInfo(FileOrLink)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            ' Mono finds xdg-open but starts no program for a file or a URL on Linux; xdg-open hands it to the desktop's program.
            psi = New ProcessStartInfo("xdg-open", """" & FileOrLink & """")
        End If
        ' An empty WorkingDirectory leaves the started process in the current directory.
        psi.WorkingDirectory = WorkingDirectory
        ' Exceptions from Process.Start, such as a file with no associated program, are not caught
        ' here and reach the caller.
        Process.Start(psi)
    End Sub

    ''' <summary>
    ''' Método para codificar texto
    ''' </summary>
    ''' <param name="txt">Texto sin codificar</param>
    ''' <returns>String con texto codificado</returns>
    ''' <remarks>FORMATEA TEXTO ANTES DE ENVIAR A BD</remarks>
    Public Shared Function Codifica_(ByVal txt As String) As String

        ' Uses the AES path (use_old_method = False); Decodifica_ later tells the two formats
        ' apart by whether the text parses as Base64.
        Return Codifica_(txt, False)

    End Function

    ''' <summary>
    ''' Método para codificar texto
    ''' </summary>
    ''' <param name="txt">Texto sin codificar</param>
    ''' <returns>String con texto codificado</returns>
    ''' <remarks>FORMATEA TEXTO ANTES DE ENVIAR A BD</remarks>
    Public Shared Function Codifica_(ByVal txt As String, ByVal use_old_method As Boolean) As String

        ' The old method reverses the text and then shifts each character up by an offset that
        ' starts at 121 and grows by 1. For "ab": reversed to "ba", then 'b' (98)+121 and 'a'
        ' (97)+122 both give code 219.
        If use_old_method Then

            ' An empty txt skips the loop, and the empty array gives an empty result string.
            Dim mi, mo As Integer, mArray() As Char = "", inc As Integer = 121

            If txt.Length > 0 Then
                mArray = txt.ToCharArray
                ' The reversal must happen before the shift: Decodifica_ subtracts the same
                ' offsets from left to right and reverses afterwards, so both sides pair offset
                ' 121 with the original last character.
                Array.Reverse(mArray)

                For mi = 0 To mArray.Length - 1
                    mArray(mi) = Chr(Asc(mArray(mi)) + inc)
                    inc = inc + 1
                Next

            End If

            Return New String(mArray)

        Else

            ' The AES branch delegates to the shared encryption class; any error it raises is not
            ' caught here.
            Return BusinessLayer.CLS_Encryption.AES256_Encrypt(txt)

        End If

    End Function

    ''' <summary>
    ''' Método para Decodificar un texto Codificado
    ''' </summary>
    ''' <param name="txt">Texto Codificado</param>
    ''' <returns>String con texto descodificado</returns>
    ''' <remarks>FORMATEA TEXTO LEIDO DE BD PARA USO NORMAL</remarks>
    Public Shared Function Decodifica_(ByVal txt As String) As String

        ' The text's shape picks the branch. Anything that parses as Base64, the empty string
        ' included, goes to AES256_Decrypt; everything else is undone with the old character
        ' shift.
        If IsBase64String(txt) Then

            Return BusinessLayer.CLS_Encryption.AES256_Decrypt(txt)

        Else

            ' Mirror of the old method in Codifica_: subtract 121, 122, … from left to right, then
            ' reverse.
            Dim mi, mo As Integer, mArray() As Char = Nothing, inc As Integer = 121

            If txt.Length > 0 Then
                mArray = txt.ToCharArray
                For mi = 0 To mArray.Length - 1
                    ' The offset must start at 121 and rise by 1 exactly as in Codifica_;
                    ' otherwise every character after the first decodes wrongly.
                    mArray(mi) = Chr(Asc(mArray(mi)) - inc)
                    inc = inc + 1
                Next

                ' Reversing last restores the original order, because the encoder reversed first.
                Array.Reverse(mArray)
            End If

            Return New String(mArray)

        End If

    End Function


    ''' <summary>
    ''' PushBitacora_ accion (TIPO=1) de entrada de opcion de menu.
    ''' </summary>
    ''' <param name="mUser">User que realiza la accion, debe set el atributo ID</param>
    ''' <param name="Mensaje">Modulo que se entra</param>
    ''' <param name="Tipo">Tipo de accion:
    ''' 1:'Acceso a Estuder',
    ''' 4:'Modificaciones (Update, Insert, Delete)',
    ''' 7:'Ejecucion de procesos',
    ''' 11:'Respaldos',
    ''' 999:'Errores'.
    ''' </param>
    Public Shared Function push_bitacora_(mUser As Classes.CLS_USUARIO, Mensaje As String, Tipo As Integer) As Integer

        ' Tipo is written unchanged into TIPOBITA; the values listed above (1, 4, 7, 11, 999) are
        ' the ones the log uses, and 11 is what the backup queries below read.
        Try
            ' With no user, nothing is written and the function ends without a Return, which
            ' yields 0, the Integer default.
            If mUser IsNot Nothing Then

                If Mensaje Is Nothing Then

                    Mensaje = ""

                End If

                ' HORABITA gets the client's short time in the current culture, while FHABITA uses
                ' the server's getdate(). DESCBITA always starts with "Entra opción: ", and only
                ' Mensaje is passed through sqlEscape so its quotes are doubled inside the SQL
                ' literal.
                Dim sqlStr As String = "INSERT INTO dbBITACORA (USERBITA,HORABITA,FHABITA,TIPOBITA,DESCBITA,NETBITA)" &
                                            " VALUES(" & mUser.ID.ToString & ",'" & DateTime.Now.ToShortTimeString & "',getdate()," & Tipo.ToString &
                                            ",'Entra opción: " & sqlEscape(Mensaje) & "','" & System.Windows.Forms.SystemInformation.ComputerName & "')"


                Dim count As Integer

                ' A failure in the insert itself returns 0 quietly; only errors while building the
                ' statement reach the message box below.
                Try
                    count = DataAccess.SqlHelper.ExecuteNonQuery(sqlStr, [GLOBAL].CONFIG.CONN_STRING_SIST)
                Catch ex As Exception
                    Return 0
                End Try

                ' count is what ExecuteNonQuery returns for the single-row insert.
                Return count

            End If

        Catch ex As Exception

            ' After the message the function falls through and returns 0.
            MessageBox.Show("PushBitacoraEstuder_: " & ex.Message)

        End Try

    End Function

    Public Shared Function push_error_(mUser As Classes.CLS_USUARIO, eEx As Exception) As Integer
        Try

            Dim sqlStr As String, count As Integer
            ' Keeps the last space-separated token of the stack trace; when the trace has line
            ' numbers, this is the line number of its final frame, which is written in parentheses
            ' after the method name.
            Dim st = eEx.StackTrace.Substring(eEx.StackTrace.LastIndexOf(" ")).Trim

            ' Always logs type 999. Unlike push_bitacora_, FHABITA here is the client date
            ' formatted MM/dd/yyyy. mUser must not be Nothing, because its ID is read without a
            ' check.
            sqlStr = "INSERT INTO dbBITACORA (USERBITA,HORABITA,FHABITA,TIPOBITA,DESCBITA,NETBITA)" &
                     " VALUES(" & mUser.ID.ToString & ",'" & DateTime.Now.ToShortTimeString & "','" & Format(DateTime.Now, "MM/dd/yyyy") & "',999,'" & eEx.TargetSite.Name & " (" & st & "): " & sqlEscape(eEx.Message) &
                     "','" & System.Windows.Forms.SystemInformation.ComputerName & "')"

            ' Any failure, including the insert, ends in the message box below, and the function
            ' then returns the Integer default 0.
            count = DataAccess.SqlHelper.ExecuteNonQuery(sqlStr, [GLOBAL].CONFIG.CONN_STRING_SIST)

            Return count

        Catch ex As Exception
            MessageBox.Show("push_error_: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns every log row of type 11 (backups), or Nothing after showing a message when the
    ''' query fails.
    ''' </summary>
    Public Shared Function getRespaldosBitacoraInfo_() As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim sqlStr As String
            sqlStr = "SELECT * FROM dbBITACORA WHERE (TIPOBITA = 11)"
            dt = DataAccess.SqlHelper.ExecuteDatatable(sqlStr, [GLOBAL].CONFIG.CONN_STRING_SIST)

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("getRespaldosBitacoraInfo_: " & ex.Message)
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Returns at most one row, the type-11 entry with the newest FHABITA, or Nothing after a
    ''' message on failure.
    ''' </summary>
    Public Shared Function getLastBackupBitacoraInfo_() As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim sqlStr As String
            sqlStr = "SELECT TOP (1) * FROM dbBITACORA WHERE (TIPOBITA = 11) ORDER BY FHABITA DESC"
            dt = DataAccess.SqlHelper.ExecuteDatatable(sqlStr, [GLOBAL].CONFIG.CONN_STRING_SIST)

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("getBitacoraInfo_: " & ex.Message)
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Limita el tamaño de un String.
    ''' </summary>
    ''' <param name="String_">String a procesar</param>
    ''' <param name="MaxLength_">Largo máximo deseado</param>
    ''' <param name="ExtraString_">String extra a incrustar (opcional)</param>
    ''' <returns>String de tamaño limitado</returns>
    Public Shared Function StringLimit(String_ As String, MaxLength_ As Integer, ExtraString_ As String) As String

        ' Uses CutAtEnd, so the start of the text is kept and the marker goes at the end.
        Return Funciones.StringLimit(String_, MaxLength_, ExtraString_, eStringLimitMethod.CutAtEnd)

    End Function


    ''' <summary>
    ''' Limita el tamaño de un String.
    ''' </summary>
    ''' <param name="String_">String a procesar</param>
    ''' <param name="MaxLength_">Largo máximo deseado</param>
    ''' <param name="ExtraString_">String extra a incrustar (opcional)</param>
    ''' <param name="Method">Método para cortar el string (final, inicio o a la mitad)</param>
    ''' <returns>String de tamaño limitado</returns>
    Public Shared Function StringLimit(String_ As String, MaxLength_ As Integer, ExtraString_ As String, Method As eStringLimitMethod) As String

        Try

            ' Nothing stays Nothing and an empty string is returned unchanged, before MaxLength_
            ' is even looked at.
            If String_ Is Nothing Then Return Nothing
            If String_.ToString.Length <= 0 Then Return String_
            ' A zero or negative limit gives an empty string, whatever the input.
            If MaxLength_ <= 0 Then Return String.Empty

            ' This starting value is replaced in every branch below; each branch works from
            ' String_ again.
            Dim NewString_ As String = String_.ToString.Substring(0, Math.Min(String_.ToString.Length, MaxLength_))
            Dim ExtraString2_ As String

            ' Conserva el final del String original
            If Method = eStringLimitMethod.CutAtStart Then

                'Remover por la parte inicial (conservar la parte final)
                NewString_ = String_.ToString.Substring(String_.ToString.Length - Math.Min(String_.ToString.Length, MaxLength_), Math.Min(String_.ToString.Length, MaxLength_))

                ' The marker is applied only when something was cut, so NewString_ then has
                ' exactly MaxLength_ characters and the capped marker always fits. Example:
                ' "abcdefgh", 5, "..": the tail "defgh" has its first two characters replaced,
                ' giving "..fgh".
                If ExtraString_ IsNot Nothing AndAlso NewString_.Length < String_.ToString.Length Then

                    ' The marker is itself cut to MaxLength_ so the Substring lengths below can
                    ' never go negative; a marker as long as the limit replaces the whole result.
                    ExtraString2_ = ExtraString_.ToString.Substring(0, Math.Min(ExtraString_.ToString.Length, MaxLength_))

                    NewString_ = ExtraString2_ & NewString_.Substring(ExtraString2_.Length, NewString_.Length - (ExtraString2_.Length))

                End If

                ' Conserva el inicio y el final del String original
            ElseIf Method = eStringLimitMethod.CutInHalf Then

                ' The head gets the extra character on an odd length. For "abcdefghij" with limit
                ' 5: StartLen = 3 and EndLen = 2, giving "abc" & "ij" = "abcij".
                Dim StartLen As Integer = CInt(Math.Ceiling(Math.Min(String_.ToString.Length, MaxLength_) / 2))
                Dim EndLen As Integer = Math.Min(String_.ToString.Length, MaxLength_) - StartLen

                NewString_ = (String_.ToString.Substring(0, StartLen) & String_.ToString.Substring(String_.ToString.Length - EndLen, EndLen))

                ' Only a shortened string gets the marker, so the length is exactly MaxLength_
                ' here.
                If ExtraString_ IsNot Nothing AndAlso NewString_.Length < String_.ToString.Length Then

                    ExtraString2_ = ExtraString_.ToString.Substring(0, Math.Min(ExtraString_.ToString.Length, MaxLength_))

                    ' Continuing the example with marker "..": Middle = Ceiling((5 - 2) / 2) = 2,
                    ' so the marker is inserted at index 2.
                    Dim Middle As Integer = CInt(Math.Ceiling((NewString_.Length - ExtraString2_.Length) / 2))

                    ' Insert lengthens the text by the marker, and Remove then deletes as many
                    ' characters right after it: "ab..cij" loses "ci" and becomes "ab..j", back to
                    ' 5 characters.
                    NewString_ = NewString_.Insert(Middle, ExtraString2_)
                    NewString_ = NewString_.Remove(Middle + ExtraString2_.Length, ExtraString2_.Length)

                End If

                ' Conserva el inicio del String original
            Else

                ' Keeps the first MaxLength_ characters.
                NewString_ = String_.ToString.Substring(0, Math.Min(String_.ToString.Length, MaxLength_))

                ' A marker is added only if the text was actually cut.
                If ExtraString_ IsNot Nothing AndAlso NewString_.Length < String_.ToString.Length Then

                    ExtraString2_ = ExtraString_.ToString.Substring(0, Math.Min(ExtraString_.ToString.Length, MaxLength_))

                    ' The marker overwrites the tail: "abcdefgh", 5, ".." gives "abc" & ".." =
                    ' "abc..".
                    NewString_ = NewString_.Substring(0, NewString_.Length - ExtraString2_.Length) & ExtraString2_

                End If

            End If

            Return NewString_

        Catch ex As Exception
            ' The error is thrown again with the method name in front of the message; the original
            ' exception is not attached as the inner one.
            Throw New Exception(String.Format("StringLimit: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Remueve caracteres especiales del texto dado.
    ''' </summary>
    ''' <param name="Str">Texto a analizar</param>
    ''' <returns>String sin caracteres especiales</returns>
    Public Shared Function RemoveSpecialCharacters(Str As String) As String

        ' Null, empty and whitespace-only input give String.Empty.
        Dim ResultString_ As String = String.Empty

        Try

            If Not IsDBNull(Str) AndAlso Not String.IsNullOrWhiteSpace(Str) Then

                ' Encoding through the ISO-8859-8 code page and decoding as UTF-8 leaves ASCII
                ' unchanged; whatever the code page turns other characters into is then filtered
                ' by the regex.
                Dim ByteStr_ As Byte() = Encoding.GetEncoding("ISO-8859-8").GetBytes(Str)
                Dim NewStr_ As String = Encoding.UTF8.GetString(ByteStr_)

                ' Only ASCII letters, digits and underscore survive, so spaces and punctuation are
                ' dropped too: "a-b c_1!" becomes "abc_1".
                Dim CleanRegex_ As New System.Text.RegularExpressions.Regex("[^a-zA-Z0-9_]")

                ResultString_ = CleanRegex_.Replace(NewStr_, String.Empty)

            End If

        Catch ex As Exception
            ' Failures are thrown again with the method name in front of the message.
            Throw New Exception(String.Format("RemoveSpecialCharacters: {0}", ex.Message))
        End Try

        Return ResultString_

    End Function

    ''' <summary>
    ''' Busca la mejor forma de particionar un intervalo de tiempo dado (desde una fecha-hora dada hasta otra fecha-hora dada),
    ''' dado un límite de segmentos definido. En base a esto, ajusta el tamaño de cada segmento para efectivamente no excederse,
    ''' en lo posible.
    ''' </summary>
    ''' <param name="StartDate">Fecha-hora de inicio</param>
    ''' <param name="EndDate">Fecha-hora final</param>
    ''' <param name="Segments">Número máximo de segmentos permitidos</param>
    ''' <param name="SplitMode">Método de particionar el intervalo</param>
    ''' <returns>Un DataTable con los segmentos, tal que cada fila es un par de fechas Inicio,Fin</returns>
    Public Shared Function SplitDate(StartDate As DateTime, EndDate As DateTime, Segments As Integer, SplitMode As eSplitDateMode) As DataTable

        ' Both ends are first cut to whole seconds. A date-only range is widened to whole days,
        ' and the span is counted in each unit. A unit and a per-segment size are then chosen, and
        ' the rows are built on boundaries aligned to that unit.
        Try

            ' Rebuilding from the components drops milliseconds, so every later comparison and
            ' DateDiff works in whole seconds.
            Dim FinalStart_ As New DateTime(StartDate.Year, StartDate.Month, StartDate.Day, StartDate.Hour, StartDate.Minute, StartDate.Second)
            Dim FinalEnd_ As New DateTime(EndDate.Year, EndDate.Month, EndDate.Day, EndDate.Hour, EndDate.Minute, EndDate.Second)

            ' Time of day is used only if either end is later than 00:00:01; otherwise both ends
            ' are treated as plain dates.
            Dim UseTime_ As Boolean = (FinalStart_.TimeOfDay.TotalSeconds > 1 OrElse FinalEnd_.TimeOfDay.TotalSeconds > 1)

            If Not UseTime_ Then

                FinalStart_ = FinalStart_.Date
                FinalEnd_ = FinalEnd_.Date

            End If


            ' Same day with an end at midnight means the caller wants that whole day.
            Dim IsSameDay As Boolean = (FinalStart_.Date = FinalEnd_.Date AndAlso FinalEnd_.TimeOfDay.TotalSeconds < 1)
            Dim IncreasedEndDate As Boolean = False

            ' The end is pushed to 23:59:59 of its day when times are ignored, when the range
            ' covers one day, or when the end falls at midnight. After this step FinalEnd_ is
            ' never exactly midnight.
            If Not (UseTime_ AndAlso Not IsSameDay) OrElse FinalEnd_.TimeOfDay.TotalSeconds < 1 Then

                ' Incrementar la fecha final en un día
                IncreasedEndDate = True
                FinalEnd_ = FinalEnd_.AddDays(1).AddSeconds(-1)

            End If

            ' This check runs after the widening, so start and end on the same date are valid.
            If FinalStart_ > FinalEnd_ Then Throw New Exception("La fecha inicial debe ser menor o igual a la fecha final.")

            ' The count is inclusive: a whole day from 00:00:00 to 23:59:59 gives 86399 + 1 =
            ' 86400 seconds.
            Dim TotalSeconds_ = DateDiff(DateInterval.Second, FinalStart_, FinalEnd_) + 1
            ' Counts the clock minutes the range touches. For a whole day, minute-truncated 00:00
            ' to 23:59 is 1439, plus 1 because the end has a time of day, giving 1440.
            Dim TotalMinutes_ = DateDiff(DateInterval.Minute, FinalStart_.AddSeconds(-FinalStart_.Second), FinalEnd_.AddSeconds(-FinalEnd_.Second)) + If(FinalStart_.TimeOfDay.TotalSeconds > 0 OrElse FinalEnd_.TimeOfDay.TotalSeconds > 0, 1, 0)
            ' Counts the clock hours touched in the same way: a whole day gives 23 + 1 = 24.
            Dim TotalHours_ = DateDiff((DateInterval.Hour), FinalStart_.AddMinutes(-FinalStart_.Minute).AddSeconds(-FinalStart_.Second), FinalEnd_.AddMinutes(-FinalEnd_.Minute).AddSeconds(-FinalEnd_.Second)) + If(FinalStart_.TimeOfDay.TotalMinutes > 0 OrElse FinalEnd_.TimeOfDay.TotalMinutes > 0, 1, 0)
            ' Counts the calendar days touched. Because the end always has a time of day by now,
            ' the +1 applies: a start on day 1 at 10:00 and an end on day 3 at 05:00 give 2 + 1 =
            ' 3.
            Dim TotalDays_ = DateDiff(DateInterval.Day, FinalStart_.Date, FinalEnd_.Date) + If(FinalStart_.TimeOfDay.TotalHours > 0 OrElse FinalEnd_.TimeOfDay.TotalHours > 0, 1, 0)
            ' Measures from the Sunday on or before the start to the Saturday on or after the end
            ' (AddDays(6 - DayOfWeek)). A Wednesday to the following Monday spans 13 days, and
            ' Ceiling(13 / 7) = 2 weeks.
            Dim TotalWeeks_ = CLng(Math.Ceiling(DateDiff(DateInterval.Day, FinalStart_.Date.AddDays(-FinalStart_.DayOfWeek), FinalEnd_.Date.AddDays(7 - (FinalEnd_.DayOfWeek + 1))) / 7))
            Dim TotalMonths_ As Long = 0
            ' Counts the months touched by stepping from the first day of the start month while
            ' still before the end; a range inside one month gives 1, and one ending in the next
            ' month gives 2.
            Dim CurrentDate_ As New DateTime(FinalStart_.Year, FinalStart_.Month, 1)

            While CurrentDate_ < FinalEnd_

                TotalMonths_ += 1
                CurrentDate_ = CurrentDate_.AddMonths(1)

            End While

            ' Counts the calendar years touched, which is end year minus start year plus 1.
            Dim TotalYears_ As Long = 0

            For Year As Integer = FinalStart_.Year To FinalEnd_.Year

                TotalYears_ += 1

            Next


            ' Determinar en cuántos segmentos cabe la fecha dada, y según esto 
            ' verificar si superamos el límite dado
            Dim Mode_ As eSplitDateMode = eSplitDateMode.None
            ' Stays 1 unless a unit is chosen; Segments of 1 or less therefore produce a single
            ' row.
            Dim SegInterval_ As Integer = 1
            ' Seg_ is the number of rows requested; below it is cut down to the unit count.
            Dim Seg_ As Integer = Segments

            ' Only a request for more than one segment needs a unit; otherwise one row covers the
            ' whole range.
            If Seg_ > 1 Then

                Select Case SplitMode

                    Case eSplitDateMode.None
                        Mode_ = eSplitDateMode.None
                        ' None sets the unit count to 0, which later forces exactly one segment.
                        SegInterval_ = 0

                    Case eSplitDateMode.Auto

                        ' Auto takes the largest unit that has at least Seg_ pieces, provided the
                        ' range also spans more than one of each smaller unit. Example: one whole
                        ' day with 4 segments fails the years to days tests (each count is 1) and
                        ' picks Hours with 24. If no branch matches, Mode_ stays None with an
                        ' interval of 1 and one segment results.
                        If Seg_ <= TotalYears_ AndAlso TotalYears_ > 1 AndAlso TotalMonths_ > 1 AndAlso TotalWeeks_ > 1 AndAlso TotalDays_ > 1 AndAlso TotalHours_ > 24 AndAlso TotalMinutes_ > 60 AndAlso TotalSeconds_ > 60 Then
                            Mode_ = eSplitDateMode.Years
                            SegInterval_ = TotalYears_
                        ElseIf Seg_ <= TotalMonths_ AndAlso TotalMonths_ > 1 AndAlso TotalWeeks_ > 1 AndAlso TotalDays_ > 1 AndAlso TotalHours_ > 24 AndAlso TotalMinutes_ > 60 AndAlso TotalSeconds_ > 60 Then
                            Mode_ = eSplitDateMode.Months
                            SegInterval_ = TotalMonths_
                        ElseIf Seg_ <= TotalWeeks_ AndAlso TotalWeeks_ > 1 AndAlso TotalDays_ > 1 AndAlso TotalHours_ > 24 AndAlso TotalMinutes_ > 60 AndAlso TotalSeconds_ > 60 Then
                            Mode_ = eSplitDateMode.Weeks
                            SegInterval_ = TotalWeeks_
                        ElseIf Seg_ <= TotalDays_ AndAlso TotalDays_ > 1 AndAlso TotalHours_ > 24 AndAlso TotalMinutes_ > 60 AndAlso TotalSeconds_ > 60 Then
                            Mode_ = eSplitDateMode.Days
                            SegInterval_ = TotalDays_
                        ElseIf Seg_ <= TotalHours_ AndAlso TotalHours_ > 1 AndAlso TotalMinutes_ > 60 AndAlso TotalSeconds_ > 60 Then
                            Mode_ = eSplitDateMode.Hours
                            SegInterval_ = TotalHours_
                        ElseIf Seg_ <= TotalMinutes_ AndAlso TotalMinutes_ > 1 AndAlso TotalSeconds_ > 60 Then
                            Mode_ = eSplitDateMode.Minutes
                            SegInterval_ = TotalMinutes_
                        ElseIf Seg_ <= TotalSeconds_ Then
                            Mode_ = eSplitDateMode.Seconds
                            SegInterval_ = TotalSeconds_
                        End If

                    ' An explicit unit is used even if the range holds fewer pieces than
                    ' requested; Seg_ is then clamped to that count.
                    Case eSplitDateMode.Seconds
                        Mode_ = eSplitDateMode.Seconds
                        SegInterval_ = TotalSeconds_

                    Case eSplitDateMode.Minutes
                        Mode_ = eSplitDateMode.Minutes
                        SegInterval_ = TotalMinutes_

                    Case eSplitDateMode.Hours
                        Mode_ = eSplitDateMode.Hours
                        SegInterval_ = TotalHours_

                    Case eSplitDateMode.Days
                        Mode_ = eSplitDateMode.Days
                        SegInterval_ = TotalDays_

                    Case eSplitDateMode.Weeks
                        Mode_ = eSplitDateMode.Weeks
                        SegInterval_ = TotalWeeks_

                    Case eSplitDateMode.Months
                        Mode_ = eSplitDateMode.Months
                        SegInterval_ = TotalMonths_

                    Case eSplitDateMode.Years
                        Mode_ = eSplitDateMode.Years
                        SegInterval_ = TotalYears_

                End Select

            Else

                ' Requests of 0, 1 or a negative number all give one segment.
                Seg_ = 1

            End If


            ' Preparando para dividir el intervalo 
            If Seg_ > SegInterval_ Then Seg_ = SegInterval_
            ' Mode None leaves no interval to divide: SegInterval_ stays 0, and one segment is made below.
            If Seg_ > 0 Then SegInterval_ = CInt(SegInterval_ / Seg_)

            ' By this point Seg_ has been clamped to the unit count and SegInterval_ has become
            ' units per segment, with CInt rounding to the nearest even number on .5. With 24
            ' hours: 4 segments give 6-hour pieces, and 7 segments give 3-hour pieces whose last
            ' row runs from 18:00 to the end.
            Dim ResultDates_ As DataTable
            ' The table name records the choice, for example "Hours_6" or "None_0".
            ResultDates_ = New DataTable(String.Format("{0}_{1}", Mode_.ToString, SegInterval_))

            ' Both columns hold strings, so DateTime values are stored in their string form, and
            ' the last row parses its start back with CDate.
            ResultDates_.Columns.Add("StartDate", GetType(String))
            ResultDates_.Columns.Add("EndDate", GetType(String))

            Dim NextStartDate_ As DateTime = FinalStart_

            ' A zero interval (mode None) must still yield one row covering the whole range.
            If SegInterval_ <= 0 Then Seg_ = 1

            ' Each row starts where the previous one stopped. All boundaries after the first are
            ' aligned to the start of the unit, so the first segment may be shorter than the
            ' others.
            For Index_Date As Integer = 1 To Seg_

                ' The last row always ends at FinalEnd_, however the interval divides.
                Dim IsLastDate_ As Boolean = (Index_Date >= Seg_)
                Dim AddEndSecond_ As Boolean = True
                Dim NewRow_ As DataRow = ResultDates_.NewRow()

                ' The first row starts at the exact start, not at a unit boundary.
                NewRow_("StartDate") = NextStartDate_

                If Not IsLastDate_ Then

                    Select Case Mode_

                        Case eSplitDateMode.Years

                            ' Jumps to 1 January of the year SegInterval_ years ahead, so a start
                            ' in mid-year gives a first segment that ends on 31 December.
                            NextStartDate_ = New DateTime(NextStartDate_.Year + SegInterval_, 1, 1)

                        Case eSplitDateMode.Months

                            ' Adds the months and then steps back to day 1 and midnight: a start
                            ' on day 15 with an interval of 2 goes forward two months and back 14
                            ' days.
                            NextStartDate_ = NextStartDate_.Date.AddMonths(SegInterval_).AddDays(1 - NextStartDate_.Day)

                        Case eSplitDateMode.Weeks

                            ' Lands on a Sunday: a Wednesday start (DayOfWeek 3) with an interval
                            ' of 1 moves 7 - 3 = 4 days ahead.
                            NextStartDate_ = NextStartDate_.Date.AddDays(7 * SegInterval_ - NextStartDate_.DayOfWeek)

                        Case eSplitDateMode.Days

                            ' Moves to midnight SegInterval_ days later, dropping any time of day.
                            NextStartDate_ = NextStartDate_.Date.AddDays(SegInterval_)

                        Case eSplitDateMode.Hours

                            ' Moves to the top of an hour: 10:25:40 with an interval of 6 adds 335
                            ' minutes and removes 40 seconds, giving 16:00:00.
                            NextStartDate_ = NextStartDate_.AddMinutes(SegInterval_ * 60 - NextStartDate_.TimeOfDay.Minutes).AddSeconds(-NextStartDate_.TimeOfDay.Seconds)

                        Case eSplitDateMode.Minutes

                            ' Moves to a whole minute SegInterval_ minutes ahead, dropping the
                            ' seconds.
                            NextStartDate_ = NextStartDate_.AddSeconds(SegInterval_ * 60 - NextStartDate_.TimeOfDay.Seconds)

                        Case eSplitDateMode.Seconds

                            ' Seconds need no alignment.
                            NextStartDate_ = NextStartDate_.AddSeconds(SegInterval_)

                        Case Else

                            ' Any other mode jumps straight to the end of the range.
                            NextStartDate_ = FinalEnd_

                    End Select

                Else

                    ' The last row ends at FinalEnd_, which absorbs any remainder from the rounded
                    ' interval.
                    NextStartDate_ = FinalEnd_
                    ' The last end loses a second only when it is a caller-given end at an exact
                    ' minute (seconds 0, not widened) and differs from the row's start; an end of
                    ' 18:00:00 is shown as 17:59:59.
                    AddEndSecond_ = CDate(NewRow_("StartDate")) <> NextStartDate_ AndAlso Not IncreasedEndDate AndAlso FinalEnd_.TimeOfDay.Seconds <= 0

                End If

                ' Rows other than the last end one second before the next row starts, so rows
                ' never overlap: with 6-hour pieces, a row starting at 00:00:00 ends at 05:59:59.
                NewRow_("EndDate") = NextStartDate_.AddSeconds(If(AddEndSecond_, -1, 0))

                ' Rows are added in time order, from the start of the range to its end.
                ResultDates_.Rows.Add(NewRow_)

            Next


            ' Retornando el resultado de la función.
            Return ResultDates_


        Catch ex As Exception
            ' Any failure, including the start-after-end check, is thrown again with the method
            ' name in front.
            Throw New Exception(String.Format("SplitDate: {0}", ex.Message))
        End Try

    End Function


    ''' <summary>
    ''' Busca la mejor forma de particionar un intervalo de tiempo dado (desde una fecha-hora dada hasta otra fecha-hora dada),
    ''' dado un límite de segmentos definido. En base a esto, ajusta el tamaño de cada segmento para efectivamente no excederse,
    ''' en lo posible.
    ''' </summary>
    ''' <param name="StartDate">Fecha-hora de inicio</param>
    ''' <param name="EndDate">Fecha-hora final</param>
    ''' <param name="Segments">Número máximo de segmentos permitidos</param>
    ''' <returns>Un DataTable con los segmentos, tal que cada fila es un par de fechas Inicio,Fin</returns>
    Public Shared Function SplitDate(StartDate As DateTime, EndDate As DateTime, Segments As Integer) As DataTable

        ' Defaults to Auto, which picks the unit from the span and the requested segment count.
        Return SplitDate(StartDate, EndDate, Segments, eSplitDateMode.Auto)

    End Function

    ''' <summary>
    ''' Desglosa un nombre completo y devuelve las iniciales del mismo.
    ''' </summary>
    ''' <param name="FullName">Nombre completo</param>
    ''' <param name="NumChars">Número de carácteres deseado</param>
    ''' <returns>Iniciales del nombre</returns>
    Public Shared Function GetNameInitials(FullName As String, NumChars As Integer) As String

        ' Letters are taken round-robin across the words, one letter per word per pass, until the
        ' wanted count is reached; each word's letters are then joined in word order and made
        ' uppercase.
        Try

            ' Splits on spaces and drops empty entries, so null or blank input gives an empty
            ' array and an empty result.
            Dim SplitResult() As String = If(String.IsNullOrWhiteSpace(FullName), String.Empty, FullName).Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries), Index_ As Integer = 0
            ' NameChars runs parallel to SplitResult and collects the letters taken from each
            ' word.
            Dim NameChars() As String = New String(SplitResult.Length - 1) {}
            Dim Count_ As Integer = 0

            For Each v As String In SplitResult

                ' Each word is cleaned with RemoveSpecialCharacters, so only ASCII letters, digits
                ' and underscores can become initials, and Count_ ends up as the number of usable
                ' characters.
                SplitResult(Index_) = RemoveSpecialCharacters(v)
                Count_ += SplitResult(Index_).Length
                NameChars(Index_) = String.Empty

                Index_ += 1

            Next

            ' Zero or a negative NumChars asks for one initial per word.
            If NumChars <= 0 Then

                ' One initial a word, but never more than the letters left once symbols are removed.
                Count_ = Math.Min(SplitResult.Length, Count_)

            ElseIf NumChars < Count_ Then

                ' A larger request is cut down to Count_, so the loop below always ends.
                Count_ = NumChars

            End If

            Dim InitStr_ As String = String.Empty
            Dim StrIndex_ As Integer = 0

            ' With no words the loop is skipped and an empty string is returned.
            If SplitResult.Length > 0 Then

                ' The joined string is rebuilt after every single letter, and the loop stops as
                ' soon as it is long enough. For "Ana Luis Perez" with 5: A, L, P, then n, then u,
                ' giving NameChars "An", "Lu", "P", joined as "AnLuP".
                Do

                    ' Words left empty by cleaning, or already fully used, are skipped on each
                    ' pass.
                    If Not String.IsNullOrWhiteSpace(SplitResult(StrIndex_)) AndAlso NameChars(StrIndex_).Length < SplitResult(StrIndex_).Length Then

                        NameChars(StrIndex_) += SplitResult(StrIndex_)(NameChars(StrIndex_).Length)

                    End If

                    StrIndex_ += 1

                    ' Wraps back to the first word for the next pass.
                    If StrIndex_ >= SplitResult.Length Then

                        StrIndex_ = 0

                    End If

                    Dim SB_ As New StringBuilder()

                    For ni As Integer = 0 To NameChars.Length - 1
                        SB_.Append(NameChars(ni))
                    Next

                    InitStr_ = SB_.ToString()

                Loop While InitStr_.Length < Count_

            End If

            ' The example above returns "ANLUP".
            Return InitStr_.ToUpper()

        Catch ex As Exception
            Throw New Exception(String.Format("GetNameInitials: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Desglosa un nombre completo y devuelve las iniciales del mismo.
    ''' </summary>
    ''' <param name="FullName">Nombre completo</param>
    ''' <returns>Iniciales del nombre</returns>
    Public Shared Function GetNameInitials(FullName As String) As String

        ' Uses 0, so each word gives its first letter: "Ana Luis Perez" returns "ALP".
        Return GetNameInitials(FullName, 0)

    End Function

    ''' <summary>
    ''' Reports whether Convert.FromBase64String accepts the text; a null argument throws inside the
    ''' Try and gives False, and the empty string parses and gives True.
    ''' </summary>
    Public Shared Function IsBase64String(ByVal str As String) As Boolean

        Try
            Convert.FromBase64String(str)
            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Recupera la descripción de una enumeración dada.
    ''' </summary>
    ''' <param name="EnumConstant">Enumeración</param>
    ''' <returns>Descripción de la enumeración dada</returns>
    Public Shared Function GetEnumDescription(EnumConstant As [Enum]) As String

        ' Looks up the enum field that has the constant's name and returns its Description
        ' attribute text if there is one, otherwise the name.
        Try

            If EnumConstant Is Nothing Then Return Nothing

            ' A value that matches no single member, such as a combination of flags or an
            ' undefined number, has no field with that name.
            Dim FieldInfo_ = EnumConstant.GetType().GetField(EnumConstant.ToString())

            If FieldInfo_ Is Nothing Then Return EnumConstant.ToString()

            Dim Attr_ As System.ComponentModel.DescriptionAttribute() = DirectCast(FieldInfo_.GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False), System.ComponentModel.DescriptionAttribute())

            ' Only the first Description attribute is used.
            If Attr_.Length > 0 Then

                Return Attr_(0).Description

            End If

            Return EnumConstant.ToString()

        Catch

            Try

                Return EnumConstant.ToString()

            Catch

            End Try

        End Try

    End Function

    ''' <summary>
    ''' Recupera la lista de descripciones para una enumeración dada.
    ''' </summary>
    ''' <param name="EnumType">Tipo de la enumeración</param>
    ''' <returns>Lista con las descripciones de la enumeración dada</returns>
    Public Shared Function GetEnumDescriptions(EnumType As Type) As List(Of String)

        Try

            ' Returns Nothing, not an empty list, for a null or non-enum type.
            If EnumType Is Nothing OrElse Not EnumType.IsEnum Then Return Nothing

            Dim Values_ As Array = [Enum].GetValues(EnumType)
            Dim Result_ As New List(Of String)

            ' Descriptions come in the order of [Enum].GetValues, one entry per value it returns.
            For Each xEnum As [Enum] In Values_

                Result_.Add(GetEnumDescription(xEnum))

            Next

            Return Result_

        Catch ex As Exception
            Throw New Exception(String.Format("GetEnumDescriptions: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Evalúa un password y retorna el nivel obtenido (suponiendo un total de 5).
    ''' </summary>
    ''' <param name="password">Password dado</param>
    ''' <returns>Nivel obtenido</returns>
    Public Shared Function GetPasswordSecurityLevel(ByVal password As String) As CLS_ENUMERATORS.eSecurityLevel

        ' Null, empty or whitespace-only passwords score NONE.
        If String.IsNullOrWhiteSpace(password) Then Return CLS_ENUMERATORS.eSecurityLevel.NONE

        ' One point is added for each rule met, up to 5. Every non-blank password matches at least
        ' one of the four character classes, so the score here is 1 to 5. Example: "abc123" scores
        ' 2, and "Abc123!xyz" scores 5.
        Dim Positive_ As Integer = 0

        Dim Regex_ As New Text.RegularExpressions.Regex("\d") ' At least one number
        If Regex_.Match(password).Success Then Positive_ += 1

        Regex_ = New Text.RegularExpressions.Regex("[A-Z]") ' At least one Uppercase character
        If Regex_.Match(password).Success Then Positive_ += 1

        Regex_ = New Text.RegularExpressions.Regex("[a-z]") ' At least one lowercase character
        If Regex_.Match(password).Success Then Positive_ += 1

        Regex_ = New Text.RegularExpressions.Regex("[^a-zA-Z0-9]") ' At least one non-alphanumeric characters
        If Regex_.IsMatch(password) Then Positive_ += 1

        ' At least 10 characters
        If password.Length >= 10 Then Positive_ += 1

        ' The score is cast straight to the enum, so the eSecurityLevel member with that number (0
        ' to 5) is returned.
        Return CType(Positive_, CLS_ENUMERATORS.eSecurityLevel)

    End Function

    ''' <summary>
    ''' Consigue la dirección física del equipo local.
    ''' </summary>
    ''' <returns>Dirección física del equipo</returns>
    Public Shared Function PhysicalAddress() As String

        ' Tries WMI first for the adapter's permanent address, then falls back to the .NET
        ' interface list. Each result is returned as its source gives it, with no reformatting,
        ' and an empty string means no adapter was found.
        Try
            ' Intentando recuperar la MAC original del dispositivo medinate WMI
            Try

                ' The query asks for connected physical adapters that are not virtual.
                Using Searcher_ As New ManagementObjectSearcher("root\StandardCimv2", "Select PermanentAddress From MSFT_NetAdapter where HardwareInterface = True and ConnectorPresent = True and Virtual = False")

                    Dim Group_ As ManagementObjectCollection = Searcher_.Get()

                    If Group_ IsNot Nothing AndAlso Group_.Count > 0 Then

                        For Each Adapter_ As ManagementObject In Group_

                            ' PermanentAddress is read as a string; a missing value gives Nothing,
                            ' which the blank check below rejects.
                            Dim Obj_ As String = CType(Adapter_("PermanentAddress"), String)

                            If Not String.IsNullOrWhiteSpace(Obj_) Then

                                Return Obj_

                            End If

                            ' Only the first adapter from WMI is examined; if its address is
                            ' blank, the search moves on to the fallback below.
                            Exit For

                        Next

                    End If

                End Using

            Catch

            End Try

            ' Obtener la primera Wi-Fi o Ethernet operational NIC.
            Dim EnumNICs_ As NetworkInterface() = NetworkInterface.GetAllNetworkInterfaces()

            ' Any WMI failure was swallowed above, so this list is the only source in that case.
            If EnumNICs_ IsNot Nothing AndAlso EnumNICs_.Length > 0 Then

                ' Ordenando por nombre
                EnumNICs_ = EnumNICs_.OrderBy(Function(x As NetworkInterface) x.Name).ToArray()

                ' Buscando Wi-Fi o Ethernet
                Dim Adapters_ As NetworkInterface() = EnumNICs_.Where(Function(x As NetworkInterface) x.Name.Equals("Wi-Fi", StringComparison.OrdinalIgnoreCase) OrElse x.Name.Equals("Ethernet", StringComparison.OrdinalIgnoreCase)).ToArray()

                ' Adapters named exactly "Wi-Fi" or "Ethernet" (any case) are tried first, in
                ' sorted order.
                If Adapters_ IsNot Nothing AndAlso Adapters_.Length > 0 Then

                    ' PhysicalAddress.ToString gives the hex digits with no separators.
                    Dim Macc_ As System.Net.NetworkInformation.PhysicalAddress = Adapters_(0).GetPhysicalAddress()

                    If Macc_ IsNot Nothing Then

                        Return Macc_.ToString()

                    End If

                End If

                ' Buscando por tipo Ethernet o inalámbrico
                Adapters_ = EnumNICs_.Where(Function(x As NetworkInterface) x.NetworkInterfaceType = NetworkInterfaceType.Ethernet OrElse x.NetworkInterfaceType = NetworkInterfaceType.Wireless80211).ToArray()

                If Adapters_ IsNot Nothing AndAlso Adapters_.Length > 0 Then

                    Dim Macc_ As System.Net.NetworkInformation.PhysicalAddress = Adapters_(0).GetPhysicalAddress()

                    If Macc_ IsNot Nothing Then

                        Return Macc_.ToString()

                    End If

                End If

            End If

            ' Returned when no source gave an address.
            Return String.Empty

        Catch ex As Exception
            ' Unlike the swallowed WMI step, failures here are thrown again with the method name
            ' in front.
            Throw New Exception(String.Format("PhysicalAddress: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Genera el hash de un texto dado para el método MD5.
    ''' </summary>
    ''' <param name="plain_text">Texto a Hashear</param>
    ''' <returns>Hash MD5 generado</returns>
    Public Shared Function GetHash_MD5(ByVal plain_text As String) As String

        ' Null input is hashed as an empty string; the UTF-8 bytes are hashed and written as
        ' lowercase hex, 32 characters for MD5.
        Try

            Dim PlainString_ As Byte() = Encoding.UTF8.GetBytes(If(plain_text Is Nothing, String.Empty, plain_text))
            Dim Hash_ As MD5 = MD5.Create()
            Dim PasswordData As Byte() = Hash_.ComputeHash(PlainString_)
            Dim Builder_ As New StringBuilder()

            ' Each byte becomes two hex digits ("x2"), so a byte of 10 gives "0a".
            For Each v As Integer In PasswordData
                Builder_.Append(v.ToString("x2"))
            Next

            Return Builder_.ToString()

        Catch ex As Exception
            Throw New Exception(String.Format("GetHash_MD5: {0}", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Genera el hash de un texto dado para el método SHA-256.
    ''' </summary>
    ''' <param name="plain_text">Texto a Hashear</param>
    ''' <returns>Hash SHA-256 generado</returns>
    Public Shared Function GetHash_SHA256(ByVal plain_text As String) As String

        ' Same steps as GetHash_MD5 but with SHA-256, giving 64 lowercase hex characters.
        Try

            Dim PlainString_ As Byte() = Encoding.UTF8.GetBytes(If(plain_text Is Nothing, String.Empty, plain_text))
            Dim Hash_ As SHA256 = SHA256.Create()
            Dim PasswordData As Byte() = Hash_.ComputeHash(PlainString_)
            Dim Builder_ As New StringBuilder()

            For Each v As Integer In PasswordData
                Builder_.Append(v.ToString("x2"))
            Next

            Return Builder_.ToString()

        Catch ex As Exception
            Throw New Exception(String.Format("GetHash_SHA256: {0}", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Opens the help form for the control using the configured path and blocks until it closes. A
    ''' form shown with ShowDialog is not disposed when it closes, so it is disposed here.
    ''' </summary>
    Public Shared Sub ayudaF1_(ByVal xcontrol As System.Windows.Forms.Control)
        Dim ayudaF14 As New LORVAVEX.EVRERA.Forms.AyudaF1([GLOBAL].CONFIG.PATH_STRING, xcontrol)
        ayudaF14.ShowDialog()
        ayudaF14.Dispose()

    End Sub

    ''' <summary>
    ''' Passes an empty index to the three-argument overload.
    ''' </summary>
    Public Shared Sub ayudaF1_(ByVal xcontrol As System.Windows.Forms.Control, ByVal xuser As LORVAVEX.EVRERA.Classes.CLS_USUARIO)
        ayudaF1_(xcontrol, xuser, "")
    End Sub

    Public Shared Sub ayudaF1_(ByVal xcontrol As System.Windows.Forms.Control, ByVal xuser As LORVAVEX.EVRERA.Classes.CLS_USUARIO, ByVal xindex As String)
        Dim ayudaF14 As New LORVAVEX.EVRERA.Forms.AyudaF1([GLOBAL].CONFIG.PATH_STRING, xcontrol, xindex, xuser)
        ayudaF14.ShowDialog()
        ayudaF14.Dispose()

    End Sub

    ''' <summary>
    ''' This overload takes a message instead of the configured path.
    ''' </summary>
    Public Shared Sub ayudaF1_(ByVal xcontrol As System.Windows.Forms.Control, ByVal cmsg As String)
        Dim ayudaF14 As New LORVAVEX.EVRERA.Forms.AyudaF1(xcontrol, cmsg)
        ayudaF14.ShowDialog()
        ayudaF14.Dispose()
    End Sub


    ''' <summary>
    ''' Same pattern as ayudaF1_: build the Nota form, show it modally, then dispose it.
    ''' </summary>
    Public Shared Sub Nota_(ByVal xcontrol As System.Windows.Forms.Control)
        Dim Nota As New LORVAVEX.EVRERA.Forms.Nota(xcontrol)
        Nota.ShowDialog()
        Nota.Dispose()

    End Sub

    ''' <summary>
    ''' Passes an empty index to the three-argument overload.
    ''' </summary>
    Public Shared Sub Nota_(ByVal xcontrol As System.Windows.Forms.Control, ByVal xuser As LORVAVEX.EVRERA.Classes.CLS_USUARIO)
        Nota_(xcontrol, xuser, "")
    End Sub

    Public Shared Sub Nota_(ByVal xcontrol As System.Windows.Forms.Control, ByVal xuser As LORVAVEX.EVRERA.Classes.CLS_USUARIO, ByVal xindex As String)
        Dim Nota As New LORVAVEX.EVRERA.Forms.Nota(xcontrol, xuser, xindex)
        Nota.ShowDialog()
        Nota.Dispose()

    End Sub

    Public Shared Sub Nota_(ByVal xcontrol As System.Windows.Forms.Control, ByVal cmsg As String)
        Dim Nota As New LORVAVEX.EVRERA.Forms.Nota(xcontrol, cmsg)
        Nota.ShowDialog()
        Nota.Dispose()

    End Sub

    ''' <summary>
    ''' Shows the ayuda picker over dt with up to three columns and returns the row the user chose.
    ''' It returns Nothing when dt is null or empty (after a warning), when nothing is picked, or
    ''' after an error message.
    ''' </summary>
    Public Shared Function ayudaF4_(ByVal dt As DataTable, Filtro As String, ByVal Titulo As String,
    ByVal Campo1 As String, ByVal Titulo1 As String, Optional ByVal Campo2 As String = "",
    Optional ByVal Titulo2 As String = "", Optional ByVal Campo3 As String = "",
    Optional ByVal Titulo3 As String = "") As DataRow

        Dim ayudaF4x As LORVAVEX.EVRERA.Forms.ayuda
        Dim Selected As DataRow = Nothing, ayudaF41 As DataRow = Nothing

        Try

            ' Null and empty tables both get the same "no data" warning and no dialog.
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    ayudaF4x = New LORVAVEX.EVRERA.Forms.ayuda()
                    ayudaF4x.DataSource = dt
                    ayudaF4x.Filtro = Filtro
                    ayudaF4x.Caption = Titulo
                    ayudaF4x.Campo1 = Campo1
                    ayudaF4x.Campo2 = Campo2
                    ayudaF4x.Campo3 = Campo3
                    ayudaF4x.Titulo1 = Titulo1
                    ayudaF4x.Titulo2 = Titulo2
                    ayudaF4x.Titulo3 = Titulo3
                    ayudaF4x.ShowDialog()
                    ' Whatever the form exposes as SelectedRow after closing is returned
                    ' unchanged.
                    ayudaF41 = ayudaF4x.SelectedRow
                Else
                    MessageBox.Show("No hay datos para ser desplegados", "Presione el botón para continuar", MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No hay datos para ser desplegados", "Presione el botón para continuar", MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
            End If

            Selected = ayudaF41

        Catch ex As Exception
            MessageBox.Show("ayudaF4_: " & ex.Message)
        End Try

        Return Selected

    End Function

    ''' <summary>
    ''' Same contract as ayudaF4_ but uses the AyudaF4 form, which takes all settings in its
    ''' constructor and uses Descripcion as the window title.
    ''' </summary>
    Public Shared Function ayuda_F4(ByVal Descripcion As String, ByVal TablaAyuda As System.Data.DataTable, ByVal PalabraFiltro As String, ByVal Columna1 As String, ByVal TituloColumna1 As String, Optional ByVal Columna2 As String = "", Optional ByVal TituloColumna2 As String = "", Optional ByVal Columna3 As String = "", Optional ByVal TituloColumna3 As String = "") As System.Data.DataRow

        Dim RegistroSeleccionado As System.Data.DataRow = Nothing, frmAyudaF4 As LORVAVEX.EVRERA.Forms.AyudaF4
        Dim Selected As System.Data.DataRow = Nothing

        Try


            If Not TablaAyuda Is Nothing Then
                If TablaAyuda.Rows.Count > 0 Then
                    frmAyudaF4 = New LORVAVEX.EVRERA.Forms.AyudaF4(TablaAyuda,
                    PalabraFiltro, Columna1, TituloColumna1, Columna2, TituloColumna2,
                    Columna3, TituloColumna3)
                    frmAyudaF4.Text = Descripcion
                    frmAyudaF4.ShowDialog()
                    RegistroSeleccionado = frmAyudaF4.RowSelected
                Else
                    MessageBox.Show("No hay datos para ser desplegados", "Presione el botón para continuar",
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No hay datos para ser desplegados", "Presione el botón para continuar",
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            Selected = RegistroSeleccionado

        Catch ex As Exception

            MessageBox.Show("Ayuda_F4: " & ex.Message)

        End Try

        Return Selected

    End Function

    ''' <summary>
    ''' Like ayudaF4_ with up to four columns, but the form is bound to a copy of dt in which every
    ''' column is a string.
    ''' </summary>
    Public Shared Function ayudaF4x_(ByVal dt As DataTable, Filtro As String, ByVal Titulo As String,
    ByVal Campo1 As String, ByVal Titulo1 As String, Optional ByVal Campo2 As String = "",
    Optional ByVal Titulo2 As String = "", Optional ByVal Campo3 As String = "",
    Optional ByVal Titulo3 As String = "", Optional ByVal Campo4 As String = "",
    Optional ByVal Titulo4 As String = "") As DataRow

        Dim ayudaF4x As LORVAVEX.EVRERA.Forms.ayudaF4x
        Dim Selected As DataRow = Nothing, ayudaF41 As DataRow = Nothing

        Try

            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    ' Clone copies the schema without rows.
                    Dim dt1 As DataTable = dt.Clone()
                    ' A column's DataType can only be changed while the table holds no data, so
                    ' the conversion to String must come before the rows are imported.
                    For Each c As DataColumn In dt1.Columns
                        If Not c.DataType.Equals(Type.GetType("System.String")) Then
                            c.DataType = Type.GetType("System.String")
                        End If
                    Next
                    ' ImportRow copies each row's values into the string columns, turning them
                    ' into text.
                    For Each row As DataRow In dt.Rows
                        ayudaF41 = row
                        dt1.ImportRow(ayudaF41)
                    Next
                    ayudaF4x = New LORVAVEX.EVRERA.Forms.ayudaF4x()
                    ayudaF4x.DataSource = dt1
                    ayudaF4x.Filtro = Filtro
                    ayudaF4x.Caption = Titulo
                    ayudaF4x.Campo1 = Campo1
                    ayudaF4x.Campo2 = Campo2
                    ayudaF4x.Campo3 = Campo3
                    ayudaF4x.Campo4 = Campo4
                    ayudaF4x.Titulo1 = Titulo1
                    ayudaF4x.Titulo2 = Titulo2
                    ayudaF4x.Titulo3 = Titulo3
                    ayudaF4x.Titulo4 = Titulo4
                    ayudaF4x.ShowDialog()
                    ' The form is bound to dt1, so the rows it shows belong to the string copy,
                    ' not to dt.
                    ayudaF41 = ayudaF4x.SelectedRow
                Else
                    MessageBox.Show("No hay datos para ser desplegados", "Presione el botón para continuar", MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No hay datos para ser desplegados", "Presione el botón para continuar", MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
            End If

            Selected = ayudaF41

        Catch ex As Exception
            MessageBox.Show("ayudaF4_: " & ex.Message)
        End Try

        Return Selected

    End Function

    ''' <summary>
    ''' Same string-copy approach as ayudaF4x_, with up to six columns and the btnFactura flag
    ''' passed to the form.
    ''' </summary>
    Public Shared Function ayudaF4x__CxC(ByVal dt As DataTable, Filtro As String, ByVal Titulo As String, ByVal btnFactura As Boolean,
    ByVal Campo1 As String, ByVal Titulo1 As String, Optional ByVal Campo2 As String = "",
    Optional ByVal Titulo2 As String = "", Optional ByVal Campo3 As String = "",
    Optional ByVal Titulo3 As String = "", Optional ByVal Campo4 As String = "",
    Optional ByVal Titulo4 As String = "", Optional ByVal Campo5 As String = "",
    Optional ByVal Titulo5 As String = "", Optional ByVal Campo6 As String = "",
    Optional ByVal Titulo6 As String = "") As DataRow

        Dim ayudaF4x As LORVAVEX.EVRERA.Forms.ayudaF4x__CxC
        Dim Selected As DataRow = Nothing, ayudaF41 As DataRow = Nothing

        Try

            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    Dim dt1 As DataTable = dt.Clone()
                    For Each c As DataColumn In dt1.Columns
                        If Not c.DataType.Equals(Type.GetType("System.String")) Then
                            c.DataType = Type.GetType("System.String")
                        End If
                    Next
                    For Each row As DataRow In dt.Rows
                        ayudaF41 = row
                        dt1.ImportRow(ayudaF41)
                    Next
                    ayudaF4x = New LORVAVEX.EVRERA.Forms.ayudaF4x__CxC()
                    ayudaF4x.DataSource = dt1
                    ayudaF4x.Filtro = Filtro
                    ayudaF4x.Caption = Titulo
                    ayudaF4x.Campo1 = Campo1
                    ayudaF4x.Campo2 = Campo2
                    ayudaF4x.Campo3 = Campo3
                    ayudaF4x.Campo4 = Campo4
                    ayudaF4x.Campo5 = Campo5
                    ayudaF4x.Campo6 = Campo6
                    ayudaF4x.Titulo1 = Titulo1
                    ayudaF4x.Titulo2 = Titulo2
                    ayudaF4x.Titulo3 = Titulo3
                    ayudaF4x.Titulo4 = Titulo4
                    ayudaF4x.Titulo5 = Titulo5
                    ayudaF4x.Titulo6 = Titulo6
                    ayudaF4x.btnFactura = btnFactura
                    ayudaF4x.ShowDialog()
                    ayudaF41 = ayudaF4x.SelectedRow
                Else
                    MessageBox.Show("No hay datos para ser desplegados", "Presione el botón para continuar", MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No hay datos para ser desplegados", "Presione el botón para continuar", MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
            End If

            Selected = ayudaF41

        Catch ex As Exception
            MessageBox.Show("ayudaF4x__CxC: " & ex.Message)
        End Try

        Return Selected

    End Function

    ''' <summary>
    ''' Fills the payments form, shows it modally and returns True once it closes. After an error
    ''' message the function ends without a Return and gives False.
    ''' </summary>
    Public Shared Function frmPagosAfacturas(CveCtaContable As String, Referencia As String, Saldo As String, FhaCorte As Date, lEsconderVentanaVacia As Boolean) As Boolean

        Dim frmPago As LORVAVEX.EVRERA.Forms.frmPagosAfactura

        Try
            frmPago = New LORVAVEX.EVRERA.Forms.frmPagosAfactura()
            frmPago.CveCtaContable = CveCtaContable
            frmPago.Referencia = Referencia
            frmPago.Saldo = Saldo
            frmPago.FhaCorte = FhaCorte
            frmPago.lEsconderVentanaVacia = True
            frmPago.ShowDialog()

            Return True
        Catch ex As Exception
            MessageBox.Show("frmPagosAfacturas: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Unlike the pickers above, this one doesn't check dt before showing the form. It returns the
    ''' form's Valores array, or Nothing after an error message.
    ''' </summary>
    Public Shared Function ayudaMultiple_(ByVal dt As DataTable, ByVal Display As String, ByVal Value As String) As Array

        Dim select1 As LORVAVEX.EVRERA.Forms.ayudaMultiple, Selected As Array = Nothing
        Try

            select1 = New LORVAVEX.EVRERA.Forms.ayudaMultiple()
            select1.DataSource = dt
            select1.Display = Display
            select1.Valor = Value
            select1.ShowDialog()
            Selected = select1.Valores
        Catch ex As Exception
            MessageBox.Show("ayudaMultiple_: " & ex.Message)
        End Try

        Return Selected

    End Function

    ''' <summary>
    ''' Shows the multi-select form with Filtro as its starting selection and returns the selection
    ''' text, trimmed, after the form closes. It returns "" when no form was shown.
    ''' </summary>
    Public Shared Function ayudaMultiplex_(ByVal dt As DataTable, ByVal Filtro As String, ByVal Titulo As String,
                                    ByVal Campo1 As String, ByVal Titulo1 As String,
                                    Optional ByVal Campo2 As String = "", Optional ByVal Titulo2 As String = "",
                                    Optional ByVal Campo3 As String = "", Optional ByVal Titulo3 As String = "",
                                    Optional ByVal Campo4 As String = "", Optional ByVal Titulo4 As String = "") As String

        Dim Seleccion As String = ""
        Dim select1 As LORVAVEX.EVRERA.Forms.ayudaMultiplex = Nothing

        Try

            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    select1 = New LORVAVEX.EVRERA.Forms.ayudaMultiplex()
                    select1.DataSource = dt
                    select1.Seleccion = Filtro
                    select1.Caption = Titulo
                    select1.Campo1 = Campo1
                    select1.Campo2 = Campo2
                    select1.Campo3 = Campo3
                    select1.Campo4 = Campo4
                    select1.Titulo1 = Titulo1
                    select1.Titulo2 = Titulo2
                    select1.Titulo3 = Titulo3
                    select1.Titulo4 = Titulo4
                    ' TopMost keeps the picker above other windows while it is open.
                    select1.TopMost = True
                    select1.ShowDialog()
                Else
                    MessageBox.Show("No hay datos para ser desplegados", "Presione el botón para continuar", MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No hay datos para ser desplegados", "Presione el botón para continuar", MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
            End If

            ' select1 is set only when the dialog was shown, so the "no data" paths keep the empty
            ' string.
            If select1 IsNot Nothing Then
                Seleccion = select1.Seleccion.Trim
            End If

        Catch ex As Exception
            MessageBox.Show("ayudaMultiplex_: " & ex.Message)
        End Try

        Return Seleccion

    End Function

    ''' <summary>
    ''' Proceso de login de usuario.
    ''' </summary>
    ''' <param name="xUsr">Usuario para el System</param>
    ''' <returns>True si el login tuvo éxito, False si el proceso falló (cancelado o clave incorrecta)</returns>
    Public Shared Function login_(ByVal xUsr As LORVAVEX.EVRERA.Classes.CLS_USUARIO) As Boolean
        ' Returns False when the login form reports bSalir and True otherwise. After an exception
        ' it shows a message and returns False, the Boolean default.
        Dim _Usr As LORVAVEX.EVRERA.Classes.CLS_USUARIO = Nothing

        ' Using disposes the form on every path, including the early Return.
        Using LogForm As New LORVAVEX.EVRERA.Forms.xLogin(xUsr)

            Try

                LogForm.ShowDialog()

                If LogForm.bSalir Then

                    Return False

                End If

                xUsr = _Usr

                Return True

            Catch ex As Exception
                MessageBox.Show("_Login: " & ex.Message)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Passes the query and connection string to the frmLlenaTabla form and returns its Tabla after
    ''' it closes, or Nothing after an error message.
    ''' </summary>
    Public Shared Function llenaTabla_(ByVal Query As String, ByVal ConnString As String) As DataTable

        Dim Selected As DataTable = Nothing

        Try

            Dim llenatb As New LORVAVEX.EVRERA.Forms.frmLlenaTabla(Query, ConnString)
            llenatb.ShowDialog()
            Selected = llenatb.Tabla

        Catch ex As Exception
            MessageBox.Show("Error en la función llenaTabla_(" & ex.TargetSite.Name & "): " & ex.Message, "Error",
            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return Selected

    End Function

    ''' <summary>
    ''' Shows the key list modally; exceptions are swallowed and the form is disposed in Finally.
    ''' </summary>
    Public Shared Sub Shortcuts_(ByVal keys() As String, ByVal desc() As String)

        Dim frmTeclas As LORVAVEX.EVRERA.Forms.Teclas = Nothing
        Try
            frmTeclas = New LORVAVEX.EVRERA.Forms.Teclas(keys, desc)
            frmTeclas.ShowDialog()

        Catch ex As Exception
        Finally
            frmTeclas.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Shows the user's messages modally; exceptions are swallowed and the form is disposed in
    ''' Finally.
    ''' </summary>
    Public Shared Sub Mensajes_(ByVal USUARIO As LORVAVEX.EVRERA.Classes.CLS_USUARIO)

        Dim Mensajes As LORVAVEX.EVRERA.Forms.Mensajes = Nothing

        Try

            Mensajes = New LORVAVEX.EVRERA.Forms.Mensajes(USUARIO)
            Mensajes.ShowDialog()

        Catch ex As Exception
        Finally
            Mensajes.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Counts the messages addressed to the user that are still unread ('N') and of type 'M'. CLng
    ''' turns the id into a number before it enters the SQL, so a non-numeric id throws here.
    ''' </summary>
    Public Shared Function CheckNewMessage_(ByVal nUsrId As String) As Integer

        Dim sqlStr As String

        ' This query and the next use PassConnectionString, not the CONN_STRING_SIST used by the
        ' log functions.
        sqlStr = String.Format("SELECT COUNT(MCVEDES77) FROM dbMENSAJES WHERE MCVEDES77={0} AND MSTATUS77='N' AND MTIPO__77='M';", CLng(nUsrId))

        Return DataAccess.SqlHelper.ExecuteScalar(sqlStr, [GLOBAL].CONFIG.PassConnectionString)

    End Function

    ''' <summary>
    ''' Returns the ids of type 'A' messages for the user whose start date is before today, or today
    ''' with a capture time at or before now.
    ''' </summary>
    Public Shared Function CheckNewBanderas_(ByVal nUsrId As String) As DataTable

        ' Each part of the time is zero-padded to two digits, so 9:05:07 becomes "09:05:07" and
        ' matches the text stored in MHRACAP77.
        Dim Hora_ As String = String.Format("{0}:{1}:{2}", Format(DateTime.Now.TimeOfDay.Hours, "0#"), Format(DateTime.Now.TimeOfDay.Minutes, "0#"), Format(DateTime.Now.TimeOfDay.Seconds, "0#"))
        Dim sqlStr As String = String.Format("SELECT ID FROM dbMENSAJES WHERE (MCVEDES77={0} AND MTIPO__77='A') AND ((MFHAINI77 < '{1}') OR (MFHAINI77 = '{1}' AND MHRACAP77<='{2}'));",
                                             CLng(nUsrId), Format(DateTime.Now, "MM/dd/yyyy"), Hora_)

        Return DataAccess.SqlHelper.ExecuteDatatable(sqlStr, [GLOBAL].CONFIG.PassConnectionString)

    End Function

    ''' <summary>
    ''' Returns 0 after Calcula_ finishes and -1 if it throws; the form is disposed in Finally
    ''' either way.
    ''' </summary>
    Public Shared Function Calculadora_(ByVal sender As Object) As Integer

        Dim _Calculadora As LORVAVEX.EVRERA.Forms.Calculadora = Nothing
        Try

            _Calculadora = New LORVAVEX.EVRERA.Forms.Calculadora()
            _Calculadora.Calcula_(sender)
            Return 0

        Catch ex As Exception

            Return -1

        Finally
            _Calculadora.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Opens the calculator as a modal window; errors are swallowed and the form is always
    ''' disposed.
    ''' </summary>
    Public Shared Sub Calculadora_()

        Dim _Calculadora As LORVAVEX.EVRERA.Forms.Calculadora = Nothing

        Try

            _Calculadora = New LORVAVEX.EVRERA.Forms.Calculadora()
            _Calculadora.ShowDialog()

        Catch ex As Exception
        Finally

            _Calculadora.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Returns 0 after Fecha_ finishes and -1 if it throws; the form is disposed in Finally either
    ''' way.
    ''' </summary>
    Public Shared Function Calendario_(ByVal sender As Object) As Integer

        Dim _Calendario As LORVAVEX.EVRERA.Forms.Calendario = Nothing

        Try

            _Calendario = New LORVAVEX.EVRERA.Forms.Calendario()
            _Calendario.Fecha_(sender)
            Return 0

        Catch ex As Exception

            Return -1

        Finally

            _Calendario.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Opens the calendar as a modal window; errors are swallowed and the form is always disposed.
    ''' </summary>
    Public Shared Sub Calendario_()

        Dim _Calendario As LORVAVEX.EVRERA.Forms.Calendario = Nothing

        Try

            _Calendario = New LORVAVEX.EVRERA.Forms.Calendario()
            _Calendario.ShowDialog()

        Catch
        Finally
            _Calendario.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Opens the agenda as a modal window; errors are swallowed and the form is always disposed.
    ''' </summary>
    Public Shared Sub Agenda_()

        Dim _Agenda As LORVAVEX.EVRERA.Forms.Agenda = Nothing

        Try

            _Agenda = New LORVAVEX.EVRERA.Forms.Agenda()
            _Agenda.ShowDialog()

        Catch
        Finally
            _Agenda.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' The form is created outside the Try, so an error in its constructor reaches the caller;
    ''' errors while it is shown are swallowed, and it is disposed afterwards.
    ''' </summary>
    Public Shared Function ChPass_(ByRef xUsr As LORVAVEX.EVRERA.Classes.CLS_USUARIO) As Boolean

        Dim Password As LORVAVEX.EVRERA.Forms.ChPass = New LORVAVEX.EVRERA.Forms.ChPass(xUsr)

        Try

            Password.ShowDialog()

        Catch ex As Exception

        Finally

            Password.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Same as the one-argument overload, but also passes formPermisivos to the ChPass form.
    ''' </summary>
    Public Shared Function ChPass_(ByRef xUsr As LORVAVEX.EVRERA.Classes.CLS_USUARIO, ByVal formPermisivos As Object) As Boolean

        Dim Password As LORVAVEX.EVRERA.Forms.ChPass = New LORVAVEX.EVRERA.Forms.ChPass(xUsr, formPermisivos)

        Try

            Password.ShowDialog()

        Catch ex As Exception

        Finally

            Password.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Global Alt shortcuts: S calculator, D agenda, C calendar, M messages, L change password, P
    ''' questions. Every exception raised while handling a key is swallowed.
    ''' </summary>
    Public Shared Sub Teclas_(ByVal sender As Object, ByVal e As KeyEventArgs, Optional ByVal USUARIO As Classes.CLS_USUARIO = Nothing)
        Dim NuevosMensajes As Integer = 0

        Try

            If e.KeyCode = Keys.S And e.Alt Then

                Calculadora_(sender)

            ElseIf e.KeyCode = Keys.D And e.Alt Then

                Agenda_()

            ElseIf e.KeyCode = Keys.C And e.Alt Then

                Calendario_(sender)

            ElseIf e.KeyCode = Keys.M And e.Alt Then

                ' Messages and password change need a user; without one, Alt+M and Alt+L do
                ' nothing.
                If USUARIO IsNot Nothing Then

                    Mensajes_(USUARIO)
                    NuevosMensajes = 1

                End If

            ElseIf e.KeyCode = Keys.L And e.Alt Then

                If USUARIO IsNot Nothing Then

                    ChPass_(USUARIO)

                End If

            ElseIf e.KeyCode = Keys.P And e.Alt Then

                ' The questions form takes the user's initials, name and level before it is shown.
                Dim Preguntas_ As LORVAVEX.EVRERA.Forms.Preguntas = New LORVAVEX.EVRERA.Forms.Preguntas()

                With Preguntas_
                    .userInitials = USUARIO.Iniciales
                    .userName = USUARIO.Nombre
                    .userLevel = USUARIO.Nivel
                    .ShowDialog()
                End With

            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same shortcut map as Teclas_, but the result tells the caller whether the messages form was
    ''' opened.
    ''' </summary>
    Public Shared Function Teclas1_(ByVal sender As Object, ByVal e As KeyEventArgs, Optional ByVal USUARIO As Classes.CLS_USUARIO = Nothing) As Integer
        Dim NuevosMensajes As Integer = 0

        Try

            If e.KeyCode = Keys.S And e.Alt Then

                Calculadora_(sender)

            ElseIf e.KeyCode = Keys.D And e.Alt Then

                Agenda_()

            ElseIf e.KeyCode = Keys.C And e.Alt Then
                Calendario_(sender)

            ElseIf e.KeyCode = Keys.M And e.Alt Then

                If Not USUARIO Is Nothing Then
                    Mensajes_(USUARIO)
                    NuevosMensajes = 1
                End If

            ElseIf e.KeyCode = Keys.L And e.Alt Then

                If Not USUARIO Is Nothing Then
                    ChPass_(USUARIO)
                End If

            ElseIf e.KeyCode = Keys.P And e.Alt Then

                Dim Preguntas1 As New LORVAVEX.EVRERA.Forms.Preguntas

                With Preguntas1
                    .userInitials = USUARIO.Iniciales
                    .userName = USUARIO.Nombre
                    .userLevel = USUARIO.Nivel
                    .ShowDialog()
                End With
            End If

        Catch ex As Exception

        End Try

        ' Returns 1 only when Alt+M opened the messages form for a user, otherwise 0.
        Return NuevosMensajes

    End Function


    ''' <summary>
    ''' Copies the grid's table into a new Excel workbook through late-bound COM. Headers go in row
    ''' 1 and data starts in row 2, and Excel is left visible for the user.
    ''' </summary>
    Public Shared Sub ExportaDataGrid2Excel(ByVal Datos As DataGrid)

        Dim xlSheet As Object = Nothing
        Dim xLibro As Object

        Try

            ' A grid with no data source only gets a warning.
            If Datos.DataSource Is Nothing Then
                MessageBox.Show("No hay datos para ser exportados", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            Dim Fila As Integer = 1
            Dim i As Integer = 0
            Dim xrows As DataRow
            Dim j As Integer = 0
            ' Header texts and column names are held in fixed 300-slot arrays, so at most 300
            ' columns fit.
            Dim xArreglo(299) As String
            Dim xArreglo1 As String() = New String(299) {}
            Dim Ky As DataGridColumnStyle

            ' When a table style exists, its column styles decide which columns are exported, in
            ' what order and under which header text.
            If Datos.TableStyles.Count > 0 Then
                For Each Ky In Datos.TableStyles(0).GridColumnStyles
                    xArreglo(j) = Ky.HeaderText
                    xArreglo1(j) = Ky.MappingName
                    j += 1
                Next
            Else
                ' Without a table style the grid shows the table's own columns, under their names.
                For Each columna As DataColumn In CType(Datos.DataSource, DataTable).Columns
                    xArreglo(j) = columna.ColumnName
                    xArreglo1(j) = columna.ColumnName
                    j += 1
                Next
            End If

            Try
                ' The Excel ProgID is created late-bound; if that fails, Excel is assumed to be
                ' missing and the export stops with a hint.
                xlSheet = CreateObject("Excel.Application")

            Catch ex As Exception
                MessageBox.Show("Es recomendable que instale Excel en esta maquina", "Informacion", MessageBoxButtons.OK,
                MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' xLibro and xlSheet refer to the same Excel application object.
            xLibro = xlSheet
            ' New workbooks get a single sheet, which is selected before cells are written.
            xLibro.SheetsInNewWorkbook = 1
            xLibro.Workbooks.Add()
            xLibro.Worksheets(1).Select()

            'Titulos de columnas
            MessageBox.Show("Presione el boton para continuar y espere unos minutos por favor", "Cargando información a Excel", MessageBoxButtons.OK,
                            MessageBoxIcon.Information)

            ' Row 1 gets the header texts in column order, starting at column 1.
            i = 0
            While i <= (j - 1)
                xLibro.Cells(Fila, i + 1).Value = xArreglo(i)
                i += 1
            End While

            Fila += 1

            ' Reads the rows of the underlying DataTable, not the grid's current view, so the
            ' grid's sorting and filtering don't apply.
            For Each xrows In CType(Datos.DataSource, DataTable).Rows
                i = 1
                Dim c As Integer = 0
                i = 0
                While i <= (j - 1)
                    Try

                        ' Each cell is read by mapping name; a cell that can't be read is left
                        ' empty instead of stopping the export.
                        xLibro.Cells(Fila, i + 1).Value = xrows(xArreglo1(i))

                    Catch ex As Exception

                    End Try
                    i += 1
                End While

                Fila += 1

            Next
            ' Excel becomes visible only after every cell is written.
            xlSheet.Visible = True
            xLibro = Nothing

        Catch ex As Exception
            MessageBox.Show("ExportaDataGridToExcel : " + ex.Message)
        Finally

            ' Releases this code's reference to Excel whether the export succeeded or failed; the
            ' Excel window itself stays open.
            If Not xlSheet Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(xlSheet) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(xlSheet)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Sends mail by running sendmail through xp_cmdshell on SQL Server. It returns what
    ''' ExecuteNonQuery reports, or -1 after an error message.
    ''' </summary>
    Public Shared Function SendMail(ByVal subject As String, ByVal target As String, ByVal body As String) As Integer

        Try

            'Mail
            Dim MailStr As String = BusinessLayer.CLS_Encryption.AES256_Decrypt("")
            Dim sqlStr As String, count As Integer, Msg As String
            Msg = body

            ' Each part is wrapped in double quotes for the command line. Inner double quotes are
            ' first turned into single quotes, and those are then doubled by sqlEscape so they
            ' survive inside the SQL string: He said "hi" becomes He said ''hi''.
            sqlStr = "EXEC master..xp_cmdshell 'sendmail " & Chr(34) & sqlEscape(Replace(subject, Chr(34), "'")) & Chr(34) & " "

            sqlStr = sqlStr & Chr(34) & sqlEscape(Replace(target, Chr(34), "'")) & Chr(34)

            ' The closing single quote ends the string literal passed to xp_cmdshell.
            sqlStr = sqlStr & " " & Chr(34) & sqlEscape(Replace(Msg, Chr(34), "'")) & Chr(34) & "'"

            ' The statement runs on the MailStr connection, not on the configured system
            ' connection.
            count = DataAccess.SqlHelper.ExecuteNonQuery(sqlStr, MailStr)

            Return count

            'End Mail

        Catch ex As Exception
            MessageBox.Show("SendMail: " & ex.Message)
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Doubles every single quote for use inside a SQL string literal: "it's" becomes "it''s". Null
    ''' or empty input gives "".
    ''' </summary>
    Public Shared Function sqlEscape(s As String) As String
        sqlEscape = ""
        Dim i As Integer = 0

        If Not String.IsNullOrEmpty(s) Then
            sqlEscape = s

            While True
                i = sqlEscape.IndexOf("'", i)

                If i < 0 Then
                    Exit While
                Else
                    ' After inserting, i moves past both quotes so the same quote isn't found
                    ' again in an endless loop.
                    sqlEscape = sqlEscape.Insert(i, "'")
                    i += 2
                End If

            End While
        End If
    End Function

    ''' <summary>
    ''' Member names appear in the name of SplitDate's result table (for example "Hours_6"), so
    ''' renaming a member changes that name.
    ''' </summary>
    Public Enum eSplitDateMode As Integer

        ''' <summary>Divide el intervalo exactamente por el número de segmentos dado.</summary>
        None = 0

        ''' <summary>Divide el intervalo automáticamente, estableciendo las unidades más apropiadas.</summary>
        Auto = 1

        ''' <summary>Divide el intervalo en segmentos de segundos.</summary>
        Seconds = 2

        ''' <summary>Divide el intervalo en segmentos de minutos.</summary>
        Minutes = 3

        ''' <summary>Divide el intervalo en segmentos de horas.</summary>
        Hours = 4

        ''' <summary>Divide el intervalo en segmentos de días.</summary>
        Days = 5

        ''' <summary>Divide el intervalo en segmentos de semanas.</summary>
        Weeks = 6

        ''' <summary>Divide el intervalo en segmentos de meses.</summary>
        Months = 7

        ''' <summary>Divide el intervalo en segmentos de años.</summary>
        Years = 8

    End Enum

    ''' <summary>
    ''' CutAtEnd is 0 and is the method the three-argument StringLimit overload uses.
    ''' </summary>
    Public Enum eStringLimitMethod As Integer

        ''' <summary>Corta la parte final, conservando el inicio.</summary>
        CutAtEnd = 0

        ''' <summary>Corta la parte inicial, conservando el final.</summary>
        CutAtStart = 1

        ''' <summary>Corta el centro, conservando el inicio y el final.</summary>
        CutInHalf = 2

    End Enum

End Class
