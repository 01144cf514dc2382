''' <summary>
''' The SQL Server stand-in of SqlServerFixture, with the positions, groups and users the dialogs' tests sign in
''' with (login "ana", password set through CLS_USUARIO.SetPassword).
''' </summary>
Public Class UiSqlFixture
    Inherits SqlServerFixture

    ''' <summary>
    ''' Tests sign in with these constants, and Password must stay equal to what the loop below sets
    ''' for every user.
    ''' </summary>
    Public Const Login As String = "ana", Password As String = "Secreto1"

    Public Sub New()
        ' The two positions differ only in their key, description and DIAS value, so a test can
        ' compare users who differ in that field alone.
        Exec("INSERT INTO dbTABPUESS (CVEPUESS, DESPUESS, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) VALUES ('VENTAS', 'Ventas', 5, 1, 31, '*******', '00:00:00', '23:59:00')")
        Exec("INSERT INTO dbTABPUESS (CVEPUESS, DESPUESS, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) VALUES ('NOCHE', 'Sin dias', 5, 1, 31, '       ', '00:00:00', '23:59:00')")
        Exec("INSERT INTO dbTABPASS (INICPW, NOMBREPW, LOGIN, PASET, EMAIL, PUESTO, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) " &
             "VALUES ('ANA', 'ANA LOPEZ', 'ana', '-', '', 1, 1, 1, 31, '*******', '00:00:00', '23:59:00')")
        ' Ben differs from ana in PUESTO, NIVEL and DIAS, and his DIAS equals the NOCHE
        ' position's.
        Exec("INSERT INTO dbTABPASS (INICPW, NOMBREPW, LOGIN, PASET, EMAIL, PUESTO, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) " &
             "VALUES ('BEN', 'BENITO DIAZ', 'ben', '-', '', 2, 5, 1, 31, '       ', '00:00:00', '23:59:00')")
        Exec("INSERT INTO dbTABPASS (INICPW, NOMBREPW, LOGIN, PASET, EMAIL, PUESTO, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) " &
             "VALUES ('CRU', 'CRUZ PEREZ', 'cruz', '-', '', 1, 5, 1, 31, '*******', '00:00:00', '23:59:00')")
        Exec("INSERT INTO dbGROUPS (GROUP_NAME, GROUP_DESCRIPTION, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) VALUES ('VENTAS', 'Ventas', 5, 1, 31, '*******', '00:00:00', '23:59:00')")
        Exec("INSERT INTO dbGROUPS (GROUP_NAME, GROUP_DESCRIPTION, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) VALUES ('NOCHE', 'Sin dias', 5, 1, 31, '       ', '00:00:00', '23:59:00')")
        ' These literal ids must match the ids the groups and users above receive in insert order:
        ' users 1 and 3 go to group 1, user 2 to group 2.
        Exec("INSERT INTO dbREL_GROUP_USER (GROUP_ID, USER_ID) VALUES (1, 1)")
        Exec("INSERT INTO dbREL_GROUP_USER (GROUP_ID, USER_ID) VALUES (2, 2)")
        Exec("INSERT INTO dbREL_GROUP_USER (GROUP_ID, USER_ID) VALUES (1, 3)")
        ' This runs after the inserts, and all three users get the same Password.
        For Each who In {"ANA", "BEN", "CRU"}
            Dim u As New LORVAVEX.EVRERA.Classes.CLS_USUARIO With {.Iniciales = who}
            u.SetPassword(Password)
        Next
    End Sub

    ''' <summary>
    ''' Returns the affected row count; it uses the same PassConnectionString as Query.
    ''' </summary>
    Public Shared Function Exec(ByVal sql As String) As Integer
        Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString)
    End Function

    Public Shared Function Query(ByVal sql As String) As DataTable
        Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString)
    End Function
End Class

''' <summary>
''' xUnit creates one UiSqlFixture for every test in the "UI" collection, so rows those tests write
''' persist between them.
''' </summary>
<CollectionDefinition("UI")>
Public Class UiCollection
    Implements ICollectionFixture(Of UiSqlFixture)
End Class
