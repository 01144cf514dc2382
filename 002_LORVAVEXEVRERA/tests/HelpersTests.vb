Imports System.Threading
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.BusinessLayer

''' <summary>
''' Each test calls shared business-layer helpers directly, with no server or file. Only the
''' background-task test needs a SynchronizationContext, and it installs and clears that context
''' itself.
''' </summary>
Public Class HelpersTests

    <Fact>
    Public Sub Num2Text_SpanishWords()
        Assert.Equal("CERO", CLS_Numeric.Num2Text(0))
        Assert.Equal("DIECISEIS", CLS_Numeric.Num2Text(16))
        ' A trailing one is written in its short form, as VEINTIUN here and UN before MILLON
        ' below, so 121 ends in VEINTIUN rather than the full word.
        Assert.Equal("CIENTO VEINTIUN", CLS_Numeric.Num2Text(121))
        Assert.Equal("DOS MIL QUINIENTOS", CLS_Numeric.Num2Text(2500))
        Assert.Equal("UN MILLON", CLS_Numeric.Num2Text(1000000))
        Assert.Equal("DOS MILLONES QUINIENTOS MIL", CLS_Numeric.Num2Text(2500000))
        ' A negative number is written as the words of its absolute value with a "(-)" prefix: -10
        ' gives "(-)" followed by DIEZ.
        Assert.Equal("(-)DIEZ", CLS_Numeric.Num2Text(-10))
    End Sub

    <Fact>
    Public Sub Clabe_CheckDigit()
        Dim banco As New CLS_Banco()
        ' The two numbers differ only in the last digit, so one accepted and one rejected shows
        ' that the final character is checked against the rest. The input goes in as a char array.
        Assert.True(banco.EsDigitoVerificadorClabeCorrecto("002010077777777771".ToCharArray()))
        Assert.False(banco.EsDigitoVerificadorClabeCorrecto("002010077777777779".ToCharArray()))
        ' Masking keeps the last four digits and puts an asterisk in place of each earlier one: 16
        ' digits give 12 asterisks and then 1111.
        Assert.Equal("************1111", banco.HideCreditCardDigits("4111111111111111"))
    End Sub

    <Fact>
    Public Sub RegEx_Validators()
        Assert.True(CLS_RegEx.IsRFCValid("ABCD123456XY1"))
        Assert.False(CLS_RegEx.IsRFCValid("abc123456"))
        ' The natural-person check accepts a leading Ñ as one of the letters.
        Assert.True(CLS_RegEx.IsRFCValidPersonaFisica("ÑABC850101AB1"))
        Assert.True(CLS_RegEx.IsRFCValidPersonaFisica_Guion("ABCD-123456-"))
        ' The dashed form needs a dash after the six digits as well; the same text without the
        ' trailing dash fails.
        Assert.False(CLS_RegEx.IsRFCValidPersonaFisica_Guion("ABCD-123456"))
        Assert.True(CLS_RegEx.IsRFCValid2("ABCD850101AB1"))
        ' Only the 21 in the month position differs from the accepted value, so IsRFCValid2 checks
        ' the date part and not just the shape.
        Assert.False(CLS_RegEx.IsRFCValid2("ABCD852101AB1"))
        Assert.True(CLS_RegEx.FileNameIsValid("Ab"))
        Assert.True(CLS_RegEx.FileNameIsValid("Abc"))
        Assert.Equal("Jose 12", CLS_RegEx.CleanDiacritics("José 12", "[^a-zA-Z0-9 ]"))
        ' The one-argument overload gives the same result as the explicit letters, digits and
        ' space pattern: the accent is dropped and the base letter kept.
        Assert.Equal("Jose 12", CLS_RegEx.CleanDiacritics("José 12"))
    End Sub

    <Fact>
    Public Sub DateTime_ParseAndMonthNames()
        Assert.Equal(New Date(2024, 3, 5), CLS_DateTime.ParseExact("20240305"))
        Assert.Equal(New Date(2024, 3, 5), CLS_DateTime.ParseExact("2024-03-05"))
        ' A compact date followed by a time still compares equal to midnight of that day, so the
        ' time part is discarded.
        Assert.Equal(New Date(2024, 3, 25), CLS_DateTime.ParseExact("20240325 101500"))
        Assert.Throws(Of FormatException)(Function() CLS_DateTime.ParseExact("no es fecha"))
        Assert.Equal("Marzo", CLS_DateTime.GetMonthName_ESMX(3))
        ' A month outside 1 to 12 gives Nothing instead of throwing.
        Assert.Null(CLS_DateTime.GetMonthName_ESMX(13))
        ' Mode None keeps the interval whole.
        Dim whole = Funciones.SplitDate(New Date(2024, 3, 1), New Date(2024, 3, 31), 4, Funciones.eSplitDateMode.None)
        ' Single() fails if more than one row comes back, even though a count of 4 is passed. The
        ' end is reported as 23:59:59 of the last day.
        Assert.Equal({"2024-03-01", "2024-03-31 23:59:59"}, {CDate(whole.Rows.Cast(Of DataRow).Single()("StartDate")).ToString("yyyy-MM-dd"), CDate(whole.Rows(0)("EndDate")).ToString("yyyy-MM-dd HH:mm:ss")})
        ' A name with fewer letters than words gives the letters it has.
        Assert.Equal("A", Funciones.GetNameInitials("A & -"))
    End Sub

    ''' <summary>
    ''' This is the target type for the mapper. Every property name matches a column except Clave,
    ''' which reaches CVE only through FieldMapping.
    ''' </summary>
    Public Class Registro
        Public Property Clave As String
        Public Property Cantidad As Integer
        Public Property Activo As Boolean
        Public Property Nota As String
    End Class

    <Fact>
    Public Sub EntityObject_RowMapping()
        Dim dt As New DataTable()
        dt.Columns.Add("CVE") : dt.Columns.Add("Cantidad", GetType(Integer)) : dt.Columns.Add("Activo", GetType(Boolean)) : dt.Columns.Add("Nota")
        dt.Rows.Add("X1", 4, True, DBNull.Value)
        ' FieldMapping maps a property name to a column name. Properties not in it are looked up
        ' under their own name.
        Dim mapper As New CLS_EntityObject With {.FieldMapping = New Hashtable From {{"Clave", "CVE"}}}
        Dim obj As Object = New Registro()
        mapper.FillEntityObject(obj, dt.Rows(0))
        Dim r = CType(obj, Registro)
        ' A DBNull in the text column Nota becomes an empty string, not Nothing.
        Assert.Equal("X1", r.Clave) : Assert.Equal(4, r.Cantidad) : Assert.True(r.Activo) : Assert.Equal("", r.Nota)
        ' GetEntityRow goes the other way with the same mapping, so Clave comes back under the
        ' column CVE.
        Dim row = mapper.GetEntityRow(r)
        Assert.Equal("X1", row("CVE"))
        Assert.Equal(4, row("Cantidad"))
        ' An empty number column leaves the property at its default.
        dt.Rows.Add("X2", DBNull.Value, False, "n")
        Dim obj2 As Object = New Registro()
        mapper.FillEntityObject(obj2, dt.Rows(1))
        Assert.Equal({"X2", "0", "n"}, {CType(obj2, Registro).Clave, CType(obj2, Registro).Cantidad.ToString, CType(obj2, Registro).Nota})
    End Sub

    <Fact>
    Public Sub ExecutableArguments_ReadsTheNamedPiece()
        ' Index 0 is empty and the query-like text is at index 1. USR appears twice, once inside
        ' the URLDOC value after a slash, and the expected value is the one that follows the
        ' ampersand.
        Dim line As New ObjectModel.ReadOnlyCollection(Of String)({"", "?URLDOC=docs/USR=1&USR=u1"})
        Assert.Equal("u1", CLS_ExecutableArguments.ArgumentRequest(line, CLS_ExecutableArguments.ArgumentNames.USR))
    End Sub

    <Fact>
    Public Sub BackgroundCallBack_RunsAndReports()
        ' Because the base context posts to the pool, the handler runs on another thread. The test
        ' therefore waits on an event rather than pumping messages.
        Dim ctx As New SynchronizationContext() ' posts to the thread pool
        SynchronizationContext.SetSynchronizationContext(ctx)
        Try
            Dim task As New CLS_BackgroundCallBack("dueño")
            Dim got As New ManualResetEventSlim()
            Dim message As String = Nothing, sender As Object = Nothing
            ' Sender and message are stored before Set, so the reads after Wait returns see both
            ' values.
            AddHandler task.GralCallBack, Sub(s, e)
                                              sender = s : message = e.Response.MssgGral : got.Set()
                                          End Sub
            ' The thread is handed over unstarted. If RunMethod did not start it, FireEvent would
            ' never run and the wait below would time out.
            task.RunMethod(New Thread(Sub()
                                          Dim info As New CLS_BackgroundResponseInfo With {.MssgGral = "listo"}
                                          task.FireEvent(info)
                                      End Sub))
            ' The five-second limit turns an event that never fires into a failure instead of a
            ' hang.
            Assert.True(got.Wait(5000))
            Assert.Equal("listo", message)
            ' The sender seen by handlers is the owner object given to the constructor, not the
            ' task.
            Assert.Equal("dueño", sender)
            task.CancelTask()
            Assert.True(task.CancellationPending)
        Finally
            ' Clearing the context in Finally keeps later tests on this thread from inheriting it.
            SynchronizationContext.SetSynchronizationContext(Nothing)
        End Try
    End Sub

End Class
