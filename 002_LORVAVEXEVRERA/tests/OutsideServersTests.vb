''' <summary>
''' The jobs of LORVAVEX.EVRERA that need outside servers and programs, each run through the project's
''' own code against a local server (Debian's aiosmtpd and pyftpdlib on free 127.0.0.1 ports, started
''' and stopped here) or against the stand-ins in stubs/ (Outlook, Excel, Active Directory users file,
''' ODBC text driver, Jet OLE DB, the started programs).
''' </summary>
<Collection("UI")>
Public Class OutsideServersTests
    Implements IDisposable

    ''' <summary>
    ''' Every server started through StartServer is added here, so Dispose can stop all of them.
    ''' </summary>
    Private ReadOnly _servers As New List(Of StandIn)
    ''' <summary>
    ''' A fresh folder is created when each instance of the class is built, and xUnit builds one
    ''' instance per test. Every test therefore writes under its own folder, which Dispose removes
    ''' with all its contents.
    ''' </summary>
    Private ReadOnly _dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "outside-" & Guid.NewGuid.ToString("N"))).FullName

    ''' <summary>Starts python3 with args ({port}: a free port) and returns the port once it takes connections.</summary>
    Private Function StartServer(ByVal args As String, Optional ByVal pythonPath As String = Nothing) As Integer
        ' The server is registered before its port is returned. Dispose then stops it even if the
        ' test fails right after.
        Dim server As New StandIn("python3", args, pythonPath)
        _servers.Add(server)
        Return server.Port
    End Function

    ''' <summary>A mail server (stubs/MailServer) keeping each message in a numbered folder under the returned one.</summary>
    Private Function StartMailServer(ByRef port As Integer) As String
        Dim folder = Path.Combine(_dir, "mail")
        ' The doubled braces leave a literal {port} for StandIn to replace. The pythonPath
        ' argument lets -c load mail_folder.MailFolder from stubs/MailServer, and that handler is
        ' given the folder.
        port = StartServer($"-m aiosmtpd -n -l 127.0.0.1:{{port}} -c mail_folder.MailFolder ""{folder}""", Path.Combine(StandIn.Stubs, "MailServer"))
        Return folder
    End Function

    ''' <summary>
    ''' Messages are numbered from 1 in arrival order. The tests read envelope.txt, subject.txt,
    ''' body.html, message.eml and each attachment under its file name.
    ''' </summary>
    Private Shared Function Received(ByVal folder As String, ByVal n As Integer, ByVal file As String) As String
        Return IO.File.ReadAllText(Path.Combine(folder, n.ToString, file))
    End Function

    Private Function Attachment() As String
        ' Each call rewrites the same file with fixed text, so later asserts can compare against
        ' it. The FTP test changes that text and then reuses the file.
        Dim f = Path.Combine(_dir, "informe.txt")
        IO.File.WriteAllText(f, "saldo 1500")
        Return f
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The servers are stopped before the folder is deleted, because they write into it.
        For Each server In _servers
            server.Dispose()
        Next
        Directory.Delete(_dir, True)
    End Sub

    <Fact>
    Public Sub Email_SendEmailMessage_ToCcAttachmentsHtmlPriority()
        Dim port As Integer
        Dim mail = StartMailServer(port)
        BusinessLayer.CLS_Email.SendEmailMessage("127.0.0.1", port, "", "", "ventas@corp.local", "Ventas", "ana@corp.local", "Aviso", "Texto simple")
        ' The To list starts with a text that is not an address. Other arguments are a CC list, an
        ' attachment and flags for the HTML body and the priority.
        BusinessLayer.CLS_Email.SendEmailMessage("127.0.0.1", port, "", "", "ventas@corp.local", "Ventas", New List(Of String) From {"no es correo", "ana@corp.local", "luis@corp.local"},
                                                 "Estado de cuenta", "<b>Saldo</b>", True, True, New List(Of String) From {Attachment()}, False, New List(Of String) From {"jefe@corp.local"})

        ' The first line of envelope.txt is the sender and each following line is one recipient.
        Assert.Equal("ventas@corp.local" & vbLf & "ana@corp.local", Received(mail, 1, "envelope.txt"))
        Assert.Equal("Aviso", Received(mail, 1, "subject.txt"))
        ' Invalid addresses are dropped; this overload mails one message to the valid To addresses and the CC list.
        Assert.Equal("ventas@corp.local" & vbLf & "ana@corp.local" & vbLf & "luis@corp.local" & vbLf & "jefe@corp.local", Received(mail, 2, "envelope.txt"))
        Dim eml = Received(mail, 2, "message.eml")
        Assert.Contains("Cc: jefe@corp.local", eml)
        Assert.Contains("X-Priority: 1", eml)
        Assert.Equal("Estado de cuenta", Received(mail, 2, "subject.txt"))
        ' The saved HTML body ends with a CRLF added after the text that was passed in.
        Assert.Equal("<b>Saldo</b>" & vbCrLf, Received(mail, 2, "body.html"))
        Assert.Equal("saldo 1500", Received(mail, 2, "informe.txt"))
        ' A mail that can't be sent is reported, not counted as sent.
        Assert.Throws(Of FileNotFoundException)(Function() BusinessLayer.CLS_Email.SendEmailMessage("127.0.0.1", port, "", "", "ventas@corp.local", "Ventas", {"ana@corp.local"},
                                                                                                  "Aviso", "Texto", False, False, {Path.Combine(_dir, "no existe.txt")}, False))
    End Sub

    <Fact>
    Public Sub Email_SendNotificationEmail_MeetingRequest()
        Dim port As Integer
        Dim mail = StartMailServer(port)
        ' Both times are given in UTC, so DTSTART and DTEND come out with a Z suffix. The CRLF in
        ' the body becomes a literal \n in DESCRIPTION.
        BusinessLayer.CLS_Email.SendNotificationEmail("127.0.0.1", port, "", "", False, "agenda@corp.local", "ana@corp.local", "Agenda", "Junta", "Orden:" & vbCrLf & "cierre",
                                                      New Date(2026, 3, 2, 10, 0, 0, DateTimeKind.Utc), New Date(2026, 3, 2, 11, 0, 0, DateTimeKind.Utc), "Sala 1")
        Dim eml = Received(mail, 1, "message.eml")
        Assert.Contains("text/calendar; method=REQUEST", eml)
        ' Each expected text is matched together with its CRLF, so it cannot match only the start
        ' of a longer line. The texts are the exact lines the code writes, including the space
        ' after LOCATION:.
        For Each line In {"METHOD:REQUEST", "DESCRIPTION:Orden:\ncierre", "DTSTART:20260302T100000Z", "DTEND:20260302T110000Z", "LOCATION: Sala 1", "SUMMARY:Junta", "ORGANIZER:MAILTO:agenda@corp.local", "TRUE:mailto:ana@corp.local"}
            Assert.Contains(line & vbCrLf, eml)
        Next
    End Sub

    <Fact>
    Public Sub Email_SendEmailBySendGrid_StartTlsAndLogin()
        Dim mail = Path.Combine(_dir, "mail")
        Dim cert = Path.Combine(_dir, "cert.pem"), key = Path.Combine(_dir, "key.pem")
        ' This makes a one-day self-signed certificate for 127.0.0.1. -nodes leaves the key
        ' unencrypted so the server can load it, and WaitForExit makes sure both files exist
        ' before the server starts.
        Process.Start(New ProcessStartInfo("openssl", $"req -x509 -newkey rsa:2048 -nodes -keyout ""{key}"" -out ""{cert}"" -days 1 -subj /CN=127.0.0.1") With {.UseShellExecute = False, .RedirectStandardError = True}).WaitForExit()
        ' The relay takes mail only after STARTTLS and the login apikey / SG.clave.
        Dim port = StartServer($"-m mail_tls 127.0.0.1 {{port}} ""{cert}"" ""{key}"" apikey SG.clave ""{mail}""", Path.Combine(StandIn.Stubs, "MailServer"))
        ' Trust only the certificate of this local server.
        Dim thumbprint = New Security.Cryptography.X509Certificates.X509Certificate2(cert).GetCertHashString()
        ' The callback is global to the process, so it is reset in Finally. It compares the SHA-1
        ' hash strings of the presented certificate and the generated one.
        Net.ServicePointManager.ServerCertificateValidationCallback = Function(s, c, ch, e) c.GetCertHashString() = thumbprint
        Try
            ' The sender is passed with spaces around it, and the envelope below shows it without
            ' them.
            BusinessLayer.CLS_Email.SendEmailBySendGrid("127.0.0.1", port, "apikey", "SG.clave", "Factura", "<p>Adjunta</p>", " cobranza@corp.local ", "Cobranza",
                                                         New List(Of String) From {"ana@corp.local"}, New List(Of String) From {"jefe@corp.local"}, New List(Of String) From {Attachment()})
            ' With no CC list it mails the To list.
            BusinessLayer.CLS_Email.SendEmailBySendGrid("127.0.0.1", port, "apikey", "SG.clave", "Aviso", "<p>Hola</p>", "cobranza@corp.local", "Cobranza", New List(Of String) From {"luis@corp.local"}, Nothing, Nothing)
        Finally
            Net.ServicePointManager.ServerCertificateValidationCallback = Nothing
        End Try
        ' CLS_EmailSenderInfo sends one message to each receiver (To and CC alike).
        Assert.Equal("cobranza@corp.local" & vbLf & "ana@corp.local", Received(mail, 1, "envelope.txt"))
        Assert.Equal("cobranza@corp.local" & vbLf & "jefe@corp.local", Received(mail, 2, "envelope.txt"))
        ' Line endings are normalised first: LF becomes CRLF, then a CR before CRLF is collapsed.
        ' Either ending in the saved body therefore gives the text followed by two line breaks.
        Assert.Equal("<p>Adjunta</p>" & vbCrLf & vbCrLf, Received(mail, 1, "body.html").Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf))
        ' The CC copy carries the attachment too.
        Assert.Equal("saldo 1500", Received(mail, 2, "informe.txt"))
        Assert.Equal("cobranza@corp.local" & vbLf & "luis@corp.local", Received(mail, 3, "envelope.txt"))
        ' No folder 4 proves that the call with no CC list sent exactly one message.
        Assert.False(Directory.Exists(Path.Combine(mail, "4")))
    End Sub

    <Fact>
    Public Sub Email_SendEmailByOutlook_StandIn()
        Dim port As Integer
        Dim mail = StartMailServer(port)
        ' The program behind SendEmailByOutlook reads these two variables: OUTLOOK_SMTP is where
        ' to deliver, and OUTLOOK_ACCOUNT is the sender on the envelope.
        Environment.SetEnvironmentVariable("OUTLOOK_SMTP", "127.0.0.1:" & port)
        Environment.SetEnvironmentVariable("OUTLOOK_ACCOUNT", "yo@corp.local")
        Try
            BusinessLayer.CLS_Email.SendEmailByOutlook("Reporte", "<h1>Ventas</h1>", New List(Of String) From {"ana@corp.local", "luis@corp.local"},
                                                       New List(Of String) From {"jefe@corp.local"}, New List(Of String) From {Attachment()})
        Finally
            Environment.SetEnvironmentVariable("OUTLOOK_SMTP", Nothing)
        End Try
        ' Unlike SendEmailBySendGrid, this call puts every To and CC receiver on one message.
        Assert.Equal("yo@corp.local" & vbLf & "ana@corp.local" & vbLf & "luis@corp.local" & vbLf & "jefe@corp.local", Received(mail, 1, "envelope.txt"))
        Assert.Equal("Reporte", Received(mail, 1, "subject.txt"))
        ' Trim because only the HTML text matters, not the line breaks around it.
        Assert.Equal("<h1>Ventas</h1>", Received(mail, 1, "body.html").Trim)
        ' The attachment's display name is the file name without its extension (as the code asks), the extension kept.
        Assert.Equal("saldo 1500", Received(mail, 1, "informe.txt"))
    End Sub

    ''' <summary>
    ''' ThroughXdgOpen runs the call and returns the text of the given file written during it, here
    ''' the first draft.
    ''' </summary>
    <Fact>
    Public Sub Email_PerformMailTo()
        ' The stand-in mail client writes the new message as a draft.
        Dim text = StandIn.ThroughXdgOpen(Sub() Assert.True(BusinessLayer.CLS_Email.PerformMailTo("ana@corp.local", "Hola equipo", "Saludos")), _dir,
                                          Path.Combine(_dir, "drafts", "1.eml"))
        ' The draft uses LF endings, and the body follows a blank line.
        Assert.Contains("To: ana@corp.local" & vbLf & "Subject: Hola equipo" & vbLf, text)
        Assert.EndsWith(vbLf & vbLf & "Saludos" & vbLf, text)
    End Sub

    <Fact>
    Public Sub Excel_OpenExcelFile()
        ' The stand-in spreadsheet program lists the files it opens.
        Dim file = Path.Combine(_dir, "reporte final.xls")
        Dim dt As New DataTable("Hoja")
        dt.Columns.Add("CLAVE")
        ' The workbook is written first so that a real file is opened. The space in its name
        ' checks that the whole path reaches the program as one argument.
        BusinessLayer.CLS_Excel.Save2ExcelFile(dt, file)
        ' The log must hold exactly one line with the full path.
        Assert.Equal(file & vbLf, StandIn.ThroughXdgOpen(Sub() BusinessLayer.CLS_Excel.OpenExcelFile(file), _dir, Path.Combine(_dir, "opened.log")))
    End Sub

    <Fact>
    Public Sub Ftp_EveryCall()
        Dim root = Directory.CreateDirectory(Path.Combine(_dir, "ftp")).FullName
        ' pyftpdlib serves root with write access (-w) to a single user with the given password.
        Dim port = StartServer($"-m pyftpdlib -i 127.0.0.1 -p {{port}} -w -d ""{root}"" -u cargas -P Clave1")
        Dim url = $"ftp://127.0.0.1:{port}/"
        Dim local = Attachment()

        Assert.False(BusinessLayer.CLS_FTP.FolderExist(url & "facturas/", "cargas", "Clave1"))
        BusinessLayer.CLS_FTP.CreateFolder(url & "facturas/", "cargas", "Clave1")
        ' Calling CreateFolder on a folder that already exists must not throw.
        BusinessLayer.CLS_FTP.CreateFolder(url & "facturas/", "cargas", "Clave1")      ' already there: no error
        Assert.True(BusinessLayer.CLS_FTP.FolderExist(url & "facturas/", "cargas", "Clave1"))
        BusinessLayer.CLS_FTP.CreateFolderFast(url & "recibos", "cargas", "Clave1")
        ' This is checked on disk because the path was given without a trailing slash.
        Assert.True(Directory.Exists(Path.Combine(root, "recibos")))

        Assert.Equal("saldo.txt", BusinessLayer.CLS_FTP.UploadFileUsingFTP(url & "facturas/", "saldo.txt", local, "cargas", "Clave1"))
        ' A name that is already taken gets a number before its extension: the second saldo.txt is
        ' stored as saldo1.txt, and that name is returned.
        Assert.Equal("saldo1.txt", BusinessLayer.CLS_FTP.UploadFileUsingFTP(url & "facturas/", "saldo.txt", local, "cargas", "Clave1"))
        Assert.True(BusinessLayer.CLS_FTP.FileExist(url & "facturas/saldo1.txt", "cargas", "Clave1"))
        ' saldo2.txt does not exist, which shows that only one renamed copy was made.
        Assert.False(BusinessLayer.CLS_FTP.FileExist(url & "facturas/saldo2.txt", "cargas", "Clave1"))
        ' saldo has no extension and no file of that name exists, so it is stored and returned
        ' unchanged.
        Assert.Equal("saldo", BusinessLayer.CLS_FTP.UploadFileUsingFTP(url & "facturas/", "saldo", local, "cargas", "Clave1"))
        ' The return value is the local file's name, while the content is stored under the target
        ' name r1.txt.
        Assert.Equal("informe.txt", BusinessLayer.CLS_FTP.UploadFileUsingFTPToTargetFile(url & "recibos/", local, "r1.txt", "cargas", "Clave1"))
        Assert.Equal("saldo 1500", IO.File.ReadAllText(Path.Combine(root, "recibos", "r1.txt")))

        IO.File.WriteAllText(local, "saldo 0")
        ' Replace overwrites the remote saldo.txt with the changed local text, and the download
        ' confirms it.
        BusinessLayer.CLS_FTP.ReplaceUploadFileUsingFTP(url & "facturas/saldo.txt", local, "cargas", "Clave1")
        Dim back = Path.Combine(_dir, "bajado.txt")
        BusinessLayer.CLS_FTP.DownLoadFile(url & "facturas/saldo.txt", back, "cargas", "Clave1")
        Assert.Equal("saldo 0", IO.File.ReadAllText(back))

        BusinessLayer.CLS_FTP.DeleteFile(url & "facturas/saldo1.txt", "cargas", "Clave1")
        Assert.False(IO.File.Exists(Path.Combine(root, "facturas", "saldo1.txt")))
        ' Deleting a file that is no longer there throws; any exception type passes.
        Assert.ThrowsAny(Of Exception)(Sub() BusinessLayer.CLS_FTP.DeleteFile(url & "facturas/saldo1.txt", "cargas", "Clave1"))
        ' A wrong password makes FileExist return False instead of throwing.
        Assert.False(BusinessLayer.CLS_FTP.FileExist(url & "facturas/saldo.txt", "cargas", "otra"))
    End Sub

    <Fact>
    Public Sub ActiveDirectory_UsersFile()
        Dim ana = Guid.NewGuid, me_ = Guid.NewGuid
        ' The file is named after the domain plus .users, one pipe-separated user per line, with
        ' the # line naming the fields. The fresh GUIDs let later asserts compare against exactly
        ' what was written.
        IO.File.WriteAllLines(Path.Combine(_dir, "corp.local.users"), {
            "# sAMAccountName|password|objectGUID|enabled|givenName|sn|displayName|description|userPrincipalName|whenCreated|whenChanged|lastLogon",
            $"ana|Secreto1|{ana}|1|Ana|López|Ana López|Ventas|ana@corp.local|2024-01-02T08:00:00|2024-03-04T09:30:00|2024-05-06T07:15:00",
            $"{Environment.UserName}|Mia2|{me_}|1|Yo|Mismo|Yo Mismo|Sistemas|{Environment.UserName}@corp.local|2023-01-01T00:00:00|2023-02-01T00:00:00|",
            $"baja|Vieja3|{Guid.NewGuid}|0|Ex|Empleado|Ex Empleado||baja@corp.local|2020-01-01T00:00:00|2021-01-01T00:00:00|"})
        Environment.SetEnvironmentVariable("AD_USERS_DIR", _dir)
        ' USERDOMAIN supplies the domain for the calls that take none.
        Environment.SetEnvironmentVariable("USERDOMAIN", "corp.local")
        Try
            Assert.True(BusinessLayer.CLS_ActiveDirectory.ValidateCredentials("corp.local", "ana", "Secreto1"))
            ' The password check is case-sensitive.
            Assert.False(BusinessLayer.CLS_ActiveDirectory.ValidateCredentials("corp.local", "ana", "secreto1"))
            ' A disabled account fails even with its own password.
            Assert.False(BusinessLayer.CLS_ActiveDirectory.ValidateCredentials("corp.local", "baja", "Vieja3"))
            ' An unknown domain throws here, while CheckConnection below returns a message for the
            ' same case.
            Assert.ThrowsAny(Of Exception)(Function() BusinessLayer.CLS_ActiveDirectory.ValidateCredentials("otro.local", "ana", "Secreto1"))

            Assert.Equal("OK", BusinessLayer.CLS_ActiveDirectory.CheckConnection("corp.local", "ana", "Secreto1"))
            ' Empty credentials still give OK for a known domain.
            Assert.Equal("OK", BusinessLayer.CLS_ActiveDirectory.CheckConnection("corp.local", "", ""))
            Assert.Equal("The user name or password is incorrect.", BusinessLayer.CLS_ActiveDirectory.CheckConnection("corp.local", "ana", "mal"))
            Assert.Equal("The server is not operational.", BusinessLayer.CLS_ActiveDirectory.CheckConnection("otro.local", "", ""))

            ' The current user is the row whose account name equals Environment.UserName.
            Assert.Equal(me_, BusinessLayer.CLS_ActiveDirectory.GetCurrentUser().Guid.Value)

            ' The account name is looked up in upper case and still found, so that match ignores
            ' case.
            Dim u = BusinessLayer.CLS_ActiveDirectory.GetUserInfo("corp.local", "ana", "Secreto1", "ANA")
            Assert.Equal({"ana", "Ana", "López", "Ana López", "Ventas", "ana@corp.local"}, {u.SamAccountName, u.GivenName, u.Surname, u.DisplayName, u.Description, u.UserPrincipalName})
            Assert.True(u.Enabled)
            Assert.Equal(ana, u.Guid.Value)
            Assert.Equal(New Date(2024, 1, 2, 8, 0, 0), u.WhenCreated)
            Assert.Equal(New Date(2024, 3, 4, 9, 30, 0), u.WhenChanged)
            Assert.Equal(New Date(2024, 5, 6, 7, 15, 0), u.LastLogon.Value)
            ' A name with no matching row gives Nothing.
            Assert.Null(BusinessLayer.CLS_ActiveDirectory.GetUserInfo("corp.local", "ana", "Secreto1", "nadie"))
            Assert.Equal("ana", BusinessLayer.CLS_ActiveDirectory.GetUserInfo("corp.local", "ana", "Secreto1", ana).SamAccountName)
            Assert.False(BusinessLayer.CLS_ActiveDirectory.GetUserInfo("baja").Enabled)
            Assert.Equal(Environment.UserName, BusinessLayer.CLS_ActiveDirectory.GetUserInfo(me_).SamAccountName)

            ' Users come back in file order, and the disabled one is included.
            Assert.Equal({"ana", Environment.UserName, "baja"}, BusinessLayer.CLS_ActiveDirectory.GetAllUsers("corp.local", "ana", "Secreto1").Select(Function(x) x.SamAccountName))
            Assert.Equal(3, BusinessLayer.CLS_ActiveDirectory.GetAllUsers().Count)
        Finally
            Environment.SetEnvironmentVariable("AD_USERS_DIR", Nothing)
            Environment.SetEnvironmentVariable("USERDOMAIN", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub Csv_GetCSVFileData_TextDriver()
        ' unixODBC finds the "Microsoft Text Driver" stand-in through an odbcinst.ini in ODBCSYSINI.
        Dim ini = Directory.CreateDirectory(Path.Combine(_dir, "odbc")).FullName
        ' The driver is registered under the name the code uses in its connection string, with a
        ' path to the library in stubs/TextOdbcDriver.
        IO.File.WriteAllText(Path.Combine(ini, "odbcinst.ini"), "[Microsoft Text Driver (*.txt; *.csv)]" & vbLf & "Driver=" & Path.Combine(StandIn.Stubs, "TextOdbcDriver", "bin", "libtextodbc.so") & vbLf)
        Dim csv = Path.Combine(_dir, "lista69.csv")
        ' There is no header row. The first row has a quoted field holding a comma, and the second
        ' escapes quotes by doubling them. The codes keep leading zeros in the file.
        IO.File.WriteAllText(csv, "1,0012,""EMPRESA, SA"",1500.5" & vbLf & "2,0345,""DEF """"X"""""",20" & vbLf)
        Dim ds As New DataSet
        ' Catalogo links to Fields by Catalogo_Id and Fields to Field by Fields_Id. The catalog
        ' called Lista69 therefore has three Field rows, positions 1 to 3.
        ds.Tables.Add("Catalogo").Columns.AddRange({New DataColumn("Nombre"), New DataColumn("Catalogo_Id", GetType(Integer))})
        ds.Tables("Catalogo").Rows.Add("Lista69", 4)
        ds.Tables.Add("Fields").Columns.AddRange({New DataColumn("Catalogo_Id", GetType(Integer)), New DataColumn("Fields_Id", GetType(Integer))})
        ds.Tables("Fields").Rows.Add(4, 9)
        ds.Tables.Add("Field").Columns.AddRange({New DataColumn("Fields_Id", GetType(Integer)), New DataColumn("PosicionSAT")})
        ds.Tables("Field").Rows.Add(9, "1")
        ds.Tables("Field").Rows.Add(9, "2")
        ds.Tables("Field").Rows.Add(9, "3")
        Environment.SetEnvironmentVariable("ODBCSYSINI", ini)
        Try
            ' Types guessed from the rows: numbers become numbers.
            Dim dt = BusinessLayer.CLS_Excel.GetCSVFileData(csv)
            Assert.Equal("lista69", dt.TableName)
            ' Without a header the columns are F1 to F4, and the table is named after the file
            ' without its extension.
            Assert.Equal({"F1", "F2", "F3", "F4"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
            ' Type guessing turns 0012 into the integer 12.
            Assert.Equal({CObj(1), 12, "EMPRESA, SA", 1500.5}, dt.Rows(0).ItemArray)
            Assert.Equal("DEF ""X""", dt.Rows(1)("F3"))
            ' The catalog's layout declares its columns Text: codes keep their zeros; "69B" files carry one column more.
            dt = BusinessLayer.CLS_Excel.GetCSVFileData69(csv, ds, "Lista69", "69B")
            ' With 69B the three layout positions plus one make all four columns text, so 1500.5
            ' stays a string.
            Assert.Equal({CObj("1"), "0012", "EMPRESA, SA", "1500.5"}, dt.Rows(0).ItemArray)
            dt = BusinessLayer.CLS_Excel.GetCSVFileData69(csv, ds, "Lista69", "69")
            ' With 69 only the three layout positions are text, so F4 is still guessed and 20
            ' becomes a Double.
            Assert.Equal({CObj("2"), "0345", "DEF ""X""", 20.0}, dt.Rows(1).ItemArray)
            dt = BusinessLayer.CLS_Excel.GetCSVFileData69Local(csv, ds)
            Assert.Equal("0345", dt.Rows(1)("F2"))
            Assert.IsType(Of Double)(dt.Rows(1)("F4"))
        Finally
            Environment.SetEnvironmentVariable("ODBCSYSINI", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub Mdb_OledbHelperAndCLS_OLEDB_DATA_JetStandIn()
        ' The settings file gives SERVER (folder) + DATABASE (file) for the Jet connection; the stand-in's file starts empty.
        IO.File.WriteAllBytes(Path.Combine(_dir, "cartera.mdb"), {})
        Dim config = Path.Combine(_dir, "oledb.xml")
        ' SERVER ends with a slash and DATABASE is the file name within it, matching the path in
        ' cs below.
        IO.File.WriteAllText(config, $"<CONFIG><CONEXION><SERVER>{_dir}/</SERVER><USUARIO>Admin</USUARIO><PASSWORD></PASSWORD><DATABASE>cartera.mdb</DATABASE></CONEXION></CONFIG>")
        Dim cs = $"Provider=Microsoft.Jet.OLEDB.4.0;Data Source={_dir}/cartera.mdb;User ID=Admin"
        ' Started before any database call, so any message box shown is closed and its text kept
        ' instead of blocking the test.
        Dim closer = CloseMessageBoxes()
        ' The table definition reports 0 rows affected and the insert reports 1.
        Assert.Equal(0, DataAccess.OledbHelper.ExecutaNoQuery_(cs, "CREATE TABLE [CLIENTES] (ID INTEGER PRIMARY KEY, NOMBRE TEXT(50), SALDO DOUBLE)"))
        Assert.Equal(1, DataAccess.OledbHelper.ExecutaNoQuery_(cs, "INSERT INTO [CLIENTES] (ID, NOMBRE, SALDO) VALUES (1, 'ACME', 1500.5)"))

        Dim data As New DataAccess.CLS_OLEDB_DATA(config, 0)
        data.SetDataAdapter_("SELECT ID, NOMBRE, SALDO FROM CLIENTES")
        Dim dt As New DataTable
        data.DataAdapter.Fill(dt)
        dt.Rows(0)("SALDO") = 0
        dt.Rows.Add(2, "BETA", 20)
        ' One changed row plus one added row gives 2, so the adapter built by SetDataAdapter_ can
        ' both update and insert.
        Assert.Equal(2, data.DataAdapter.Update(dt))

        ' COUNT(*) comes back as a Long.
        Assert.Equal(2L, DataAccess.OledbHelper.ExecutaScalar_(cs, "SELECT COUNT(*) FROM CLIENTES"))
        Dim back = DataAccess.OledbHelper.ExecutaDatatable_(cs, "SELECT NOMBRE, SALDO FROM CLIENTES ORDER BY ID")
        Assert.Equal({"ACME", "BETA"}, back.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("NOMBRE"))))
        Assert.Equal({0.0, 20.0}, back.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("SALDO"))))
        Assert.Empty(closer.Messages)
        ' A missing database is reported (in a message box) and gives Nothing.
        Assert.Null(DataAccess.OledbHelper.ExecutaDatatable_(cs.Replace("cartera", "otra"), "SELECT 1"))
        ' Stopping the timer first keeps Messages from changing while it is read.
        closer.Stop()
        Assert.StartsWith("ExecutaDatatable_: Could not find file", closer.Messages.Single)
    End Sub

    ''' <summary>Closes each message box the code shows and keeps its text.</summary>
    Private Class MessageBoxCloser
        Inherits Timer
        Public ReadOnly Messages As New List(Of String)
        ''' <summary>
        ''' The override runs on the thread that pumps the form's message loop, and that loop is
        ''' still running while a message box is shown.
        ''' </summary>
        Protected Overrides Sub OnTick(ByVal e As EventArgs)
            For Each f As Form In Application.OpenForms
                ' At most one box is closed per tick. The Return stops the loop after Close, which
                ' changes Application.OpenForms during the enumeration.
                If f.GetType().Name.Contains("MessageBox") Then
                    ' If the form has a private instance field named msgbox_text, its value is
                    ' kept; otherwise the form's caption is.
                    Messages.Add(CStr(If(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.GetValue(f), f.Text)))
                    f.Close()
                    Return
                End If
            Next
        End Sub
    End Class

    Private Shared Function CloseMessageBoxes() As MessageBoxCloser
        ' Every 100 ms an open box is looked for.
        Dim t As New MessageBoxCloser With {.Interval = 100}
        t.Start()
        Return t
    End Function

    <Fact>
    Public Sub Excel_ExportaDataGrid2Excel_WritesWorkbook()
        Dim dt As New DataTable("CLIENTES")
        dt.Columns.Add("CLAVE", GetType(String))
        dt.Columns.Add("SALDO", GetType(Decimal))
        dt.Rows.Add("C01", 1500.5D)
        dt.Rows.Add("C02", 20D)
        Dim grid As New DataGrid With {.DataSource = dt}
        ' The style's MappingName matches the table name, which makes its HeaderText values Clave
        ' and Saldo the first row of the sheet.
        Dim style As New DataGridTableStyle With {.MappingName = "CLIENTES"}
        style.GridColumnStyles.Add(New DataGridTextBoxColumn With {.MappingName = "CLAVE", .HeaderText = "Clave"})
        style.GridColumnStyles.Add(New DataGridTextBoxColumn With {.MappingName = "SALDO", .HeaderText = "Saldo"})
        grid.TableStyles.Add(style)
        ' This variable says where the workbook Book1.xls is written.
        Environment.SetEnvironmentVariable("EXCEL_STUB_DIR", _dir)
        ' The action does nothing; ui.Messages is what gets checked after Done.
        Dim ui = UiDriver.When(Of Form)(Sub(d) Return)
        Try
            Funciones.ExportaDataGrid2Excel(grid)
        Finally
            Environment.SetEnvironmentVariable("EXCEL_STUB_DIR", Nothing)
        End Try
        ui.Done()
        Assert.Equal({"Cargando información a Excel: Presione el boton para continuar y espere unos minutos por favor"}, ui.Messages)

        Using fs = IO.File.OpenRead(Path.Combine(_dir, "Book1.xls"))
            Dim sheet = New NPOI.HSSF.UserModel.HSSFWorkbook(fs).GetSheetAt(0)
            Assert.Equal({"Clave", "Saldo"}, {sheet.GetRow(0).GetCell(0).StringCellValue, sheet.GetRow(0).GetCell(1).StringCellValue})
            Assert.Equal("C02", sheet.GetRow(2).GetCell(0).StringCellValue)
            ' Row 0 holds the headers and data starts at row 1. The Decimal is written as a
            ' numeric cell.
            Assert.Equal(1500.5, sheet.GetRow(1).GetCell(1).NumericCellValue)
        End Using

        ' A grid without a table style exports the table's own columns, under their names.
        Environment.SetEnvironmentVariable("EXCEL_STUB_DIR", _dir)
        ' The second export writes Book1.xls again, and the assert below reads the new file.
        ui = UiDriver.When(Of Form)(Sub(d) Return)
        Try
            Funciones.ExportaDataGrid2Excel(New DataGrid With {.DataSource = dt})
        Finally
            Environment.SetEnvironmentVariable("EXCEL_STUB_DIR", Nothing)
        End Try
        ui.Done()
        Using fs = IO.File.OpenRead(Path.Combine(_dir, "Book1.xls"))
            Dim sheet = New NPOI.HSSF.UserModel.HSSFWorkbook(fs).GetSheetAt(0)
            Assert.Equal({"CLAVE", "SALDO", "C02"}, {sheet.GetRow(0).GetCell(0).StringCellValue, sheet.GetRow(0).GetCell(1).StringCellValue, sheet.GetRow(2).GetCell(0).StringCellValue})
        End Using
    End Sub

    <Fact>
    Public Sub Program_eFacturas_FromInvoiceButton()
        Dim dt As New DataTable("CXC")
        dt.Columns.Add("FACTURA", GetType(String))
        dt.Columns.Add("numReferencia", GetType(Integer))
        dt.Rows.Add("F-100", 15)
        ' Login and Password of this global user become the first two program arguments.
        [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.ID = 7, .Login = "jperez", .Password = "Clave9"}
        ' The started program writes its log in the current directory. Deleting the old log first
        ' means the assert reads this run only.
        Dim log = Path.Combine(Environment.CurrentDirectory, "eFacturas.log")
        IO.File.Delete(log)
        Dim f As New Forms.ayudaF4x__CxC(dt) With {.Campo1 = "FACTURA", .Titulo1 = "Factura", .btnFactura = True}
        ' The button is clicked and the dialog is then closed so that ShowDialog returns.
        Dim ui = UiDriver.When(Of Forms.ayudaF4x__CxC)(Sub(d)
                                                           UiDriver.Click(d, "btnInvoiceView")
                                                           d.Close()
                                                       End Sub)
        f.ShowDialog()
        ui.Done()
        ' The four arguments are the login, the password, CCB4, and the numReferencia value 15 of
        ' the shown row.
        Assert.EndsWith("eFacturas.exe started in " & Environment.CurrentDirectory & " with 4 argument(s): jperez Clave9 CCB4 15", IO.File.ReadAllText(log).Trim)
    End Sub

    <Fact>
    Public Sub Program_AgendaActividades_FromToolbar()
        ' startNewAgenda looks in Application.StartupPath, the folder of the running program: ToolbarHost.exe here.
        Dim bin = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar)
        Dim log = Path.Combine(bin, "AgendaActividades.log")
        IO.File.Delete(log)
        ' ToolbarHost.exe runs under mono and passes on a user id of 7 and a login.
        Dim host = Process.Start(New ProcessStartInfo("mono", $"""{Path.Combine(bin, "ToolbarHost.exe")}"" 7 jperez") With {.UseShellExecute = False})
        ' The host gets 60 seconds before the test fails.
        Assert.True(host.WaitForExit(60000))
        Assert.EndsWith("AgendaActividades.exe started in " & bin & " with 2 argument(s): 7 jperez", IO.File.ReadAllText(log).Trim)
    End Sub
End Class
