Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess

''' <summary>
''' Data access of LORVAVEX.EVRERA against the SQL Server stand-in with the Password and System schema:
''' SqlHelper, users and sign-in, a SqlCommandBuilder update as Agenda does it, transactions, CLS_SMO's database copy,
''' and SqlHelper's log, data-folder, backup and restore helpers.
''' In the UI collection because the sign-in test shows xLogin.
''' </summary>
<Collection("UI")>
Public Class SqlTests
    Implements IClassFixture(Of SqlServerFixture)

    Private ReadOnly Pass As String = Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_PASS

    ''' <summary>Every day of the month and week, 00:00 to 23:59, level 1.</summary>
    Private Shared Function Always(Of T As CLS_ELEMENTO)(ByVal e As T) As T
        ' The start hour and minute are left at their defaults, which gives the 00:00 start. The
        ' method is generic so the caller keeps the concrete type and can chain Insert.
        e.Nivel = 1 : e.DiaInicio = 1 : e.DiaFin = 31 : e.HoraFinal = 23 : e.MinutoFinal = 59
        e.Lunes = True : e.Martes = True : e.Miercoles = True : e.Jueves = True : e.Viernes = True : e.Sabado = True : e.Domingo = True
        Return e
    End Function

    ''' <summary>A user with its own position and group, inserted as the users screen does.</summary>
    Private Shared Function NewUser(ByVal login As String, ByVal password As String) As Integer
        ' Each user gets a position and group whose keys come from the login, so tests sharing the
        ' database never clash. For "ramiro" the keys are "Pramiro" and "Gramiro", and the
        ' initials are "RAM" from Substring(0, 3).ToUpper; a login shorter than three characters
        ' would throw.
        Dim puesto As Integer = Always(New CLS_PUESTO With {.Clave = "P" & login, .Descripcion = "Puesto"}).Insert()
        Dim grupo As Integer = Always(New CLS_GROUP With {.Clave = "G" & login, .Descripcion = "Grupo"}).Insert()
        Return Always(New CLS_USUARIO With {.Iniciales = login.Substring(0, 3).ToUpper, .Nombre = "Usuario " & login, .Login = login, .Password = password,
                                             .Correo = login & "@example.com", .Puesto = puesto, .GroupId = grupo}).Insert()
    End Function

    <Fact>
    Public Sub SqlHelper_NonQueryScalarAndDatatable()
        SqlHelper.ExecuteNonQuery("CREATE TABLE tPrueba (ID int IDENTITY(1,1) PRIMARY KEY, NOMBRE nvarchar(20))", Pass)
        ' The batch holds two INSERTs, and the expected 2 is the sum of the rows both statements
        ' affected.
        Assert.Equal(2, SqlHelper.ExecuteNonQuery("INSERT INTO tPrueba (NOMBRE) VALUES ('uno'); INSERT INTO tPrueba (NOMBRE) VALUES ('dos')", Pass))
        Assert.Equal(2, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM tPrueba", Pass)))
        Dim dt As DataTable = SqlHelper.ExecuteDatatable("SELECT ID, NOMBRE FROM tPrueba WHERE NOMBRE = 'dos'", Pass)
        ' The identity starts at 1, so 'dos', the second row inserted, has ID 2.
        Assert.Equal(2, CInt(dt.Rows.Cast(Of DataRow).Single()("ID")))
    End Sub

    <Fact>
    Public Sub SqlHelper_SharedConnections_PassTheParameters()
        With Global.LORVAVEX.EVRERA.GLOBAL.CONFIG
            ' CONFIG is shared by the whole UI collection, so the Estuder string is saved here and
            ' restored in Finally.
            Dim estuder As String = .EstuderConnectionString
            .EstuderConnectionString = .SystemConnectionString
            Dim chk As New Clases.CLS_CHKConnections
            chk.StartConnectionsAndTransactions()
            SqlHelper.CHKConnections = chk
            Try
                ' The value 5 reaches the query only through the @n entry of the Hashtable, so the
                ' result shows parameters are passed while shared connections are set.
                Assert.Equal(5, CInt(SqlHelper.ExecuteDatatable("SELECT @n AS N", New Hashtable From {{"@n", 5}}, Pass, 30).Rows(0)("N")))
            Finally
                chk.CloseWithRollBack()
                .EstuderConnectionString = estuder
            End Try
        End With
    End Sub

    <Fact>
    Public Sub SqlHelper_ResizeCharacterDBField_LeavesAColumnOfThatLengthAlone()
        SqlHelper.ExecuteNonQuery("CREATE TABLE tTalla (CLAVE varchar(10) NOT NULL, NOMBRE nvarchar(20))", Pass)
        ' CLAVE is already varchar(10), so it must stay as it is. NOMBRE goes from 20 to 30 and
        ' must stay nvarchar.
        SqlHelper.ResizeCharacterDBField("tTalla", "CLAVE", 10, Pass)
        SqlHelper.ResizeCharacterDBField("tTalla", "NOMBRE", 30, Pass)
        ' Each row becomes "type length", and ORDER BY ORDINAL_POSITION keeps the order CLAVE,
        ' NOMBRE to match the expected array.
        Assert.Equal({"varchar 10", "nvarchar 30"}, SqlHelper.ExecuteDatatable("SELECT DATA_TYPE, CHARACTER_MAXIMUM_LENGTH FROM information_schema.columns WHERE table_name = 'tTalla' ORDER BY ORDINAL_POSITION", Pass).Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1)))
    End Sub

    <Fact>
    Public Sub SqlHelper_StoredProcedureWithOutputParameter()
        ' The procedure both sets an output and returns a result: with 2 and 3, the output @total
        ' is 2+3 = 5 and the returned value is 2*3 = 6.
        SqlHelper.ExecuteNonQuery("CREATE PROCEDURE spSuma @a int, @b int, @total int OUTPUT AS SET @total = @a + @b; SELECT @a * @b", Pass)
        ' The output key has to be present before the call, holding Nothing. The test expects the
        ' helper to write the value back as the string "5".
        Dim outputs As New Hashtable From {{"@total", Nothing}}
        Dim result = SqlHelper.ExecuteStoredProcedure("spSuma", New Hashtable From {{"@a", 2}, {"@b", 3}}, outputs, Pass, 30)
        Assert.Equal(6, CInt(result))
        Assert.Equal("5", outputs("@total"))
    End Sub

    <Fact>
    Public Sub Usuario_InsertExistAndGetByLogin()
        Dim id As Integer = NewUser("ramiro", "Clave1")
        Assert.True(id > 0)
        Assert.True(CLS_USUARIO.ExistUsuario_("ramiro", "Clave1"))
        ' Only the letter case differs from the real password, so the comparison is expected to be
        ' case-sensitive.
        Assert.False(CLS_USUARIO.ExistUsuario_("ramiro", "clave1"))
        Dim usr As CLS_USUARIO = CLS_USUARIO.GetUsuaurioByLogin_("ramiro")
        Assert.Equal((id, "RAM", "Usuario ramiro", "Clave1", "Pramiro", "Gramiro"), (usr.ID, usr.Iniciales, usr.Nombre, usr.Password, usr.PositionCode, usr.GroupCode))
    End Sub

    <Fact>
    Public Sub Usuario_UpdateWithNoGroupList_KeepsTheGroupAndPermission100()
        Dim id As Integer = NewUser("marta", "Clave2")
        Dim usr As CLS_USUARIO = CLS_USUARIO.GetUsuaurioByLogin_("marta")
        ' With no group list left, UpdateUser is expected to keep the user's GroupId row in
        ' dbREL_GROUP_USER.
        usr.GroupsIds.Clear()
        ' Sistema "7" matches the 7 passed to GetPermisosByUserAndSystem_ below, and flag 100 is
        ' the one read back.
        usr.Permisos = New CLS_PERMISOS With {.Sistema = "7"} : usr.Permisos(100) = True
        usr.UpdateUser()
        Assert.Equal(usr.GroupId, CInt(SqlHelper.ExecuteScalar("SELECT GROUP_ID FROM dbREL_GROUP_USER WHERE USER_ID = " & id, Pass)))
        Assert.True(CLS_PERMISOS.GetPermisosByUserAndSystem_(7, id)(100))
    End Sub

    <Fact>
    Public Sub Usuario_GetAllListsAUserWithoutGroup()
        Dim id As Integer = NewUser("sofia", "Clave3")
        ' Removing the relation row leaves a user without a group, and GetAllUsuario_ must still
        ' list it.
        SqlHelper.ExecuteNonQuery("DELETE FROM dbREL_GROUP_USER WHERE USER_ID = " & id, Pass)
        Assert.Contains("sofia", CLS_USUARIO.GetAllUsuario_(Pass).Rows.Cast(Of DataRow).Select(Function(r) r("LOGIN").ToString))
    End Sub

    <Fact>
    Public Sub Puesto_DaysSetOutOfOrder_AreStoredInTheirPlaces()
        Dim puesto As New CLS_PUESTO With {.Clave = "PMAR", .Descripcion = "Martes", .Nivel = 1, .DiaInicio = 1, .DiaFin = 31}
        ' Only Tuesday and Friday are set. The test checks that Monday and Thursday stay False, so
        ' each day has to land in its own column.
        puesto.Martes = True : puesto.Viernes = True
        puesto.Insert()
        Dim back As CLS_PUESTO = CLS_PUESTO.GetPuestoByClave_("PMAR")
        Assert.Equal((False, True, False, True), (back.Lunes, back.Martes, back.Jueves, back.Viernes))
    End Sub

    <Fact>
    Public Sub Login_LetsInTheUserAndRefusesAWrongPassword()
        NewUser("lucia", "Secreta9")
        Dim usr As New CLS_USUARIO
        Dim ui = UiDriver.When(Of Forms.xLogin)(Sub(f)
                                                    UiDriver.Ctl(Of TextBox)(f, "txtLogin").Text = "lucia"
                                                    UiDriver.Ctl(Of TextBox)(f, "txtPass").Text = "Secreta9"
                                                    UiDriver.Click(f, "btnAceptar")
                                                End Sub)
        ' The action registered with UiDriver.When fills and accepts the xLogin form, and login_
        ' reports the result. ui.Done is called only after login_ returns.
        Assert.True(Funciones.login_(usr))
        ui.Done()
        Assert.Equal((True, "lucia", "Usuario lucia"), (usr.Existe, usr.Login, usr.Nombre))
        Assert.Empty(ui.Messages)

        Dim wrong As New CLS_USUARIO
        ui = UiDriver.When(Of Forms.xLogin)(Sub(f)
                                                UiDriver.Ctl(Of TextBox)(f, "txtLogin").Text = "lucia"
                                                UiDriver.Ctl(Of TextBox)(f, "txtPass").Text = "secreta9"
                                                UiDriver.Click(f, "btnAceptar")   ' refused: a message, the form stays open
                                                ' After the refusal the form is still open, and
                                                ' Cancel closes it, so login_ returns False.
                                                UiDriver.Click(f, "btnCancelar")
                                            End Sub)
        Assert.False(Funciones.login_(wrong))
        ui.Done()
        Assert.False(wrong.Existe)
        Assert.Contains(ui.Messages, Function(m) m.Contains("Usuario no registrado"))
    End Sub

    <Fact>
    Public Sub PuestoAndGroup_UpdateSavesThePermissionsUnderItsOwnId()
        Dim ids As New List(Of Integer)
        For Each clave In {"CAJA", "AUX"}
            ' The loop inserts in this order: position CAJA, group CAJA, position AUX, group AUX.
            ' That makes ids(0) through ids(3) follow the same order.
            Dim puesto = Always(New CLS_PUESTO With {.Clave = "P" & clave, .Descripcion = clave, .Permisos = New CLS_PERMISOS With {.Sistema = "7"}})
            Dim grupo = Always(New CLS_GROUP With {.Clave = "G" & clave, .Descripcion = clave, .Permisos = New CLS_PERMISOS With {.Sistema = "7"}})
            puesto.Permisos(1) = True : grupo.Permisos(1) = True
            ids.Add(puesto.Insert()) : ids.Add(grupo.Insert())
        Next
        Dim aux As CLS_PUESTO = CLS_PUESTO.GetPuestoByClave_("PAUX")
        Dim gAux As CLS_GROUP = CLS_GROUP.GetGroupByCode_("GAUX")
        ' AUX gets a fresh CLS_PERMISOS with only flag 5 set, so flag 1 must disappear for AUX
        ' while the CAJA rows keep flag 1.
        aux.Permisos = New CLS_PERMISOS With {.Sistema = "7"} : aux.Permisos(5) = True : aux.Update()
        gAux.Permisos = New CLS_PERMISOS With {.Sistema = "7"} : gAux.Permisos(5) = True : gAux.Update()
        ' Lists which of the indexes 0 to 99 are set.
        Dim flags = Function(p As CLS_PERMISOS) Enumerable.Range(0, 100).Where(Function(i) p(i)).ToArray()
        Assert.Equal({1}, flags(CLS_PERMISOS.GetPermisosByPuestoAndSystem_(7, ids(0))))
        Assert.Equal({5}, flags(CLS_PERMISOS.GetPermisosByPuestoAndSystem_(7, ids(2))))
        Assert.Equal({1}, flags(CLS_PERMISOS.GetPermByGroupAndSystem_(7, ids(1))))
        Assert.Equal({5}, flags(CLS_PERMISOS.GetPermByGroupAndSystem_(7, ids(3))))
    End Sub

    <Fact>
    Public Sub Items_DeletingAParent_RemovesItsFiles()
        Dim sist As String = Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_SIST
        ' A parent id of 0 makes a top-level item, and SELECT @@IDENTITY returns the new row's id
        ' to hang the child and the file on.
        Dim padre As Integer = CInt(SqlHelper.ExecuteScalar("INSERT INTO dbNIVMEN00 (IDPADRE00, CLAVES00) VALUES (0, 'PADRE'); SELECT @@IDENTITY", sist))
        SqlHelper.ExecuteNonQuery("INSERT INTO dbNIVMEN00 (IDPADRE00, CLAVES00) VALUES (" & padre & ", 'HIJO'); INSERT INTO dbDBFILE01 (IDPADRE01, TIPO01) VALUES (" & padre & ", 1)", sist)
        ' In Visual Basic, Call is needed to invoke a method directly on a New expression.
        Call New CLS_ITEMS().Deleted(padre)
        Assert.Equal(0, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM dbDBFILE01 WHERE IDPADRE01 = " & padre, sist)))
    End Sub

    <Fact>
    Public Sub Agenda_CommandBuilderInsertsUpdatesAndDeletes()
        Dim da As New CLS_DATA(Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_PASS)
        Dim ds As New DataSet("AGENDA")
        da.SetDataAdapter_("SELECT * FROM dbAGENDA")
        da.DataAdapter.Fill(ds, "CONTACTO")
        Dim t As DataTable = ds.Tables("CONTACTO")
        ' The key on NOMBRE is what lets Rows.Find locate the row. The Rows.Add values follow the
        ' column order of dbAGENDA.
        t.PrimaryKey = {t.Columns("NOMBRE")}
        t.Rows.Add("Ana Paz", "Reforma 1", "Puebla", "2221234567")
        ' Each change is sent with its own Update, so the insert, the update and the delete each
        ' go through the adapter's generated commands.
        da.DataAdapter.Update(t)
        t.Rows.Find("Ana Paz")("CIUDAD") = "Toluca"
        da.DataAdapter.Update(t)
        Assert.Equal("Toluca", SqlHelper.ExecuteScalar("SELECT CIUDAD FROM dbAGENDA WHERE NOMBRE = 'Ana Paz'", Pass))
        t.Rows.Find("Ana Paz").Delete()
        da.DataAdapter.Update(t)
        Assert.Equal(0, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM dbAGENDA", Pass)))
    End Sub

    <Fact>
    Public Sub Transaction_CommitKeepsAndRollbackDiscards()
        Using tx As New CLS_SqlCommandWithTransaction(Pass)
            tx.ExecuteNonQuery("INSERT INTO dbTEMAS (id, DESSIS99) VALUES (1, 'Guardado')")
            Assert.Equal(1, CInt(tx.ExecuteScalar("SELECT COUNT(*) FROM dbTEMAS")))
            tx.CommitTransaction()
        End Using
        Using tx As New CLS_SqlCommandWithTransaction(Pass)
            tx.ExecuteNonQuery("INSERT INTO dbTEMAS (id, DESSIS99) VALUES (2, 'Descartado')")
            ' Inside the transaction, the uncommitted row 2 is visible together with the committed
            ' row 1.
            Assert.Equal(2, tx.ExecuteDatable("SELECT id FROM dbTEMAS").Rows.Count)
            tx.RollBackTransaction()
        End Using
        Assert.Equal("Guardado", SqlHelper.ExecuteScalar("SELECT DESSIS99 FROM dbTEMAS WHERE id = 1", Pass))
        ' After the rollback, only the committed row is left.
        Assert.Equal(1, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM dbTEMAS", Pass)))
    End Sub

    Private ReadOnly Server As String = New SqlClient.SqlConnectionStringBuilder(Pass).DataSource

    <Fact>
    Public Sub Smo_CopyDatabase_CopiesTheTablesAndTheirRows()
        SqlHelper.CreateDatabase(Server, "sa", "x", "Origen")
        Dim origen As String = SqlHelper.BuildSQLConnectionString(Server, "sa", "x", "Origen")
        SqlHelper.ExecuteNonQuery("CREATE TABLE Clientes (ID int IDENTITY(1,1) PRIMARY KEY, NOMBRE nvarchar(40) NOT NULL); CREATE TABLE Notas (CLAVE nvarchar(10) PRIMARY KEY, TEXTO nvarchar(max))", origen)
        ' Ana is inserted and then deleted, so Luis keeps ID 2. The copy has to carry both the ids
        ' and the identity's position, which is why Eva becomes 3.
        SqlHelper.ExecuteNonQuery("INSERT INTO Clientes (NOMBRE) VALUES ('Ana'); INSERT INTO Clientes (NOMBRE) VALUES ('Luis'); DELETE FROM Clientes WHERE NOMBRE = 'Ana'; INSERT INTO Notas VALUES ('A', 'uno')", origen)
        Dim info = Function(db As String) New EntityObjects.CLS_SQLConnectionInfo With {.Server = Server, .UserName = "sa", .Password = "x", .Database = db}

        ' Copia is never created by the test, so CopyDatabase must create it.
        Assert.True(New CLS_SMO().CopyDatabase(info("Origen"), info("Copia")))

        Dim copia As String = SqlHelper.BuildSQLConnectionString(Server, "sa", "x", "Copia")
        SqlHelper.ExecuteNonQuery("INSERT INTO Clientes (NOMBRE) VALUES ('Eva')", copia)   ' the identity goes on after the copied ids
        Assert.Equal({"2 Luis", "3 Eva"}, SqlHelper.ExecuteDatatable("SELECT ID, NOMBRE FROM Clientes ORDER BY ID", copia).Rows.Cast(Of DataRow).Select(Function(r) r("ID") & " " & r("NOMBRE")))
        Assert.Equal("uno", SqlHelper.ExecuteScalar("SELECT TEXTO FROM Notas WHERE CLAVE = 'A'", copia))
    End Sub

    <Fact>
    Public Sub Backup_RestoredUnderANewName_HasTheRows_InTheDataFolder()
        Dim master As String = SqlHelper.BuildSQLConnectionString(Server, "sa", "x", "master")
        SqlHelper.CreateDatabase(Server, "sa", "x", "Facturas")
        Dim facturas As String = SqlHelper.BuildSQLConnectionString(Server, "sa", "x", "Facturas")
        SqlHelper.ExecuteNonQuery("CREATE TABLE Folios (FOLIO int PRIMARY KEY, CLIENTE nvarchar(40)); INSERT INTO Folios VALUES (7, 'Ana')", facturas)
        ' The log's logical name is expected to be the database name followed by "_log".
        Assert.Equal("Facturas_log", SqlHelper.GetLogName(facturas))
        Assert.True(SqlHelper.ShrinkLogFile(Server, "sa", "x", "Facturas"))
        Dim dataFolder As String = SqlHelper.GetSQLDataDirectory(master)
        Dim bak As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".bak")
        Try
            ' The one-second margin on each side lets the recorded backup time fall inside the
            ' window even when the clock rounds.
            Dim before As Date = Now.AddSeconds(-1)
            Assert.True(SqlHelper.BackupDatabase("Facturas", bak, master))
            Assert.InRange(SqlHelper.VerifyLastBackup("Facturas"), before, Now.AddSeconds(1))

            ' InfoBackUpToRestore reads the backup's contents from the file. The restore under the
            ' new name must put its files in the data folder, which the MDF check confirms.
            Assert.True(SqlHelper.RestoreDatabase("Facturas2", bak, dataFolder, SqlHelper.InfoBackUpToRestore(bak, master), master))

            Assert.Equal("Ana", SqlHelper.ExecuteScalar("SELECT CLIENTE FROM Folios WHERE FOLIO = 7", SqlHelper.BuildSQLConnectionString(Server, "sa", "x", "Facturas2")))
            Assert.True(File.Exists(Path.Combine(dataFolder, "Facturas2.MDF")))
        Finally
            ' The backup file is removed even when an assertion fails.
            File.Delete(bak)
        End Try
    End Sub
End Class
