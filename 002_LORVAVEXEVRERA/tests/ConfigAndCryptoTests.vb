Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.Components

Public Class ConfigAndCryptoTests

    ''' <summary>
    ''' A new, uniquely named folder on each call, so tests never read each other's config files;
    ''' the folder is left on disk afterwards.
    ''' </summary>
    Private Shared Function TempFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "evrera_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    <Fact>
    Public Sub Config99_SaveAndReadBack()
        Dim folder = TempFolder()
        Dim cfg As New CLS_Config99("Prueba", folder)
        cfg.Read() ' creates Prueba.sys in the folder
        Assert.True(File.Exists(Path.Combine(folder, "Prueba.sys")))
        cfg.Username = "sa" : cfg.Password = "clave" : cfg.Server = "127.0.0.1" : cfg.DbSystem = "EBOOK" : cfg.DbPass = "PASSWORD"
        cfg.ProjectCode = "P01"
        cfg.Save()
        ' The saved file must not hold the server value as typed, so Save has to encode what it
        ' writes.
        Assert.DoesNotContain("127.0.0.1", File.ReadAllText(Path.Combine(folder, "Prueba.sys")))

        Dim back As New CLS_Config99("Prueba", folder)
        back.Read()
        Assert.Equal("127.0.0.1", back.Server)
        Assert.Equal("P01", back.ProjectCode)
        ' No password-database login is set, so the string is built from the system login with
        ' DbPass as database, keys in the order server, uid, pwd, database.
        Assert.Equal("server=127.0.0.1;uid=sa;pwd=clave;database=PASSWORD", back.PassConnectionString)
        ' CONN_STRING_PASS must equal PassConnectionString; CONN_STRING_SIST is the same shape
        ' with DbSystem as database.
        Assert.Equal(back.PassConnectionString, back.CONN_STRING_PASS)
        Assert.Equal("server=127.0.0.1;uid=sa;pwd=clave;database=EBOOK", back.CONN_STRING_SIST)
        ' A password holding ; and = must come back whole from SqlConnectionStringBuilder, so
        ' SystemConnectionString has to quote it rather than join it in raw.
        back.Password = "a;b=c"
        Assert.Equal("a;b=c", New SqlClient.SqlConnectionStringBuilder(back.SystemConnectionString).Password)

        ' Without servers of their own, the password and estuder databases follow the system login, whatever the order it is set in.
        Dim fresh As New CLS_Config99("Otro", folder) With {.Server = "127.0.0.1", .Username = "sa", .Password = "clave", .DbPass = "PASSWORD", .DbEstuder = "ESTUDER"}
        ' The With block sets Server before the login and DbPass before DbEstuder, so the strings
        ' must be built when read, not fixed when a property is set.
        Assert.Equal("server=127.0.0.1;uid=sa;pwd=clave;database=PASSWORD", fresh.PassConnectionString)
        Assert.Equal("server=127.0.0.1;uid=sa;pwd=clave;database=ESTUDER", fresh.EstuderConnectionString)
        ' Their own login counts for them, with no system login.
        fresh = New CLS_Config99("Otro", folder) With {.ServerPassword = "127.0.0.1", .UsernamePassword = "sa", .PasswordPassword = "clave", .DbPass = "PASSWORD"}
        ' Server, Username and Password stay unset here, and the password database still gets a
        ' full string from its own login.
        Assert.Equal("server=127.0.0.1;uid=sa;pwd=clave;database=PASSWORD", fresh.PassConnectionString)
        fresh.ServerEstuder = "127.0.0.1" : fresh.UsernameEstuder = "est" : fresh.PasswordEstuder = "clave" : fresh.DbEstuder = "ESTUDER"
        ' Set after the password login, the estuder database takes its own user, not the one
        ' already set for the password database.
        Assert.Equal("server=127.0.0.1;uid=est;pwd=clave;database=ESTUDER", fresh.EstuderConnectionString)
    End Sub

    <Fact>
    Public Sub ConfigCorp_SaveAndReadBack()
        Dim folder = TempFolder()
        Dim cfg As New CLS_ConfigCorp("Corp", folder)
        cfg.Read()
        ' An empty Username is what turns the system string to Integrated Security, as the
        ' assertions after the read check.
        cfg.Server = "127.0.0.1" : cfg.Username = "" : cfg.DbSystem = "EBOOK" : cfg.DbMinetraServer = "127.0.0.1" : cfg.DbMinetraDataBase = "MINETRA"
        cfg.Save()

        Dim back As New CLS_ConfigCorp("Corp", folder)
        back.Read()
        Assert.Equal("MINETRA", back.DbMinetraDataBase)
        ' These keys follow SqlConnectionStringBuilder naming, unlike the short lower-case keys
        ' CLS_Config99 produces.
        Assert.Contains("Integrated Security=True", back.CONN_STRING_SIST)
        Assert.Contains("Initial Catalog=EBOOK", back.CONN_STRING_SIST)
        ' Setting a user name brings back SQL login; the password with ; and = must still parse
        ' out whole.
        back.Username = "sa" : back.Password = "a;b=c"
        Assert.Equal("a;b=c", New SqlClient.SqlConnectionStringBuilder(back.SystemConnectionString).Password)
    End Sub

    <Fact>
    Public Sub Encryption_RoundTrips()
        Dim text = "server=127.0.0.1;uid=sa;pwd=ñandú"
        ' All three encryptors must change the text and give valid base64, for input with
        ' non-ASCII characters as well.
        For Each enc In {CLS_Encryption.Encrypt(text), CLS_Encryption.AES256_Encrypt(text), CLS_AES.Encrypt(text)}
            Assert.NotEqual(text, enc)
            Assert.True(Funciones.IsBase64String(enc))
        Next
        ' Each Decrypt is paired with its own Encrypt; the non-ASCII characters check that
        ' multi-byte text survives the round trip.
        Assert.Equal(text, CLS_Encryption.Decrypt(CLS_Encryption.Encrypt(text)))
        Assert.Equal(text, CLS_Encryption.AES256_Decrypt(CLS_Encryption.AES256_Encrypt(text)))
        Assert.Equal(text, CLS_AES.Decrypt(CLS_AES.Encrypt(text)))
        ' Different keys do not read each other's text; "" and garbage give "".
        Assert.Equal("", CLS_AES.Decrypt(CLS_Encryption.AES256_Encrypt(text)))
        Assert.Equal("", CLS_Encryption.AES256_Decrypt(""))
        Assert.Equal("", CLS_Encryption.AES256_Decrypt("no es base64!"))
        ' Failure shows as an empty string, not an exception, even for valid base64 that was not
        ' made with the given key and salt.
        Assert.Equal("", CLS_AES256.Decrypt("AAAAAAAAAAAAAAAAAAAAAA==", "k", "s"))
    End Sub

    <Fact>
    Public Sub Codifica_Decodifica_RoundTrips()
        For Each txt In {"Secreto123", "abc XYZ"}
            Dim aes = Funciones.Codifica_(txt)
            Assert.NotEqual(txt, aes)
            Assert.Equal(aes, Funciones.Codifica_(txt)) ' deterministic: stored passwords are compared in SQL
            Assert.Equal(txt, Funciones.Decodifica_(aes))
            ' True selects the other encoding; Decodifica_ takes no flag, so it has to tell the
            ' two forms apart by itself.
            Dim legacy = Funciones.Codifica_(txt, True)
            Assert.NotEqual(txt, legacy)
            Assert.Equal(txt, Funciones.Decodifica_(legacy))
        Next
    End Sub

    <Fact>
    Public Sub Hashes_MatchKnownValues()
        ' Digests are lowercase hexadecimal with no separators: 64 characters for SHA-256, 32 for
        ' MD5.
        Assert.Equal("ba7816bf8f01cfea414140de5dae2223b00361a396177a9cb410ff61f20015ad", Funciones.GetHash_SHA256("abc"))
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", Funciones.GetHash_MD5("abc"))
    End Sub

End Class
