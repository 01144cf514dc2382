' Represents one row of the dbMENSAJES table and moves it to and from the database through
' DataAccess.SqlHelper, using the CONFIG.CONN_STRING_PASS connection string. The instance methods
' build INSERT, UPDATE and DELETE text from the private fields, and every string value passes
' through SqlText first. The shared functions read rows back, either as a DataTable or, for one
' ID, as a filled instance. Rows whose MTIPO__77 is 'M' are read as messages and rows marked 'A'
' as flags (banderas). Each database call catches its own exception and shows it in a MessageBox
' instead of rethrowing, so on failure the caller gets Nothing or finds the row unchanged.
Namespace Controls
Public Class CLS_MENSAJE
    Private nID As Integer
    ''' <summary>
    ''' Type code written to MTIPO__77. New instances start as 'N', while the query functions below
    ''' select 'M' and 'A' rows.
    ''' </summary>
    Private cTIPOMSG As String = "N"
    Private cTIPOUSR As String = String.Empty
    Private nACCION As Integer
    Private cSTATUS As String = String.Empty
    Private nCVEDES As Integer
    Private nCVEORI As Integer
    Private cINIDES As String = String.Empty
    Private cNOMORI As String = String.Empty
    Private cCONTROL As String = String.Empty
    Private cSENDER As String = String.Empty
    Private cLINEA1 As String = String.Empty
    Private cLINEA2 As String = String.Empty
    Private cLINEA3 As String = String.Empty
    Private cLINEA4 As String = String.Empty
    Private cLINEA5 As String = String.Empty
    ''' <summary>
    ''' All three dates default to the moment the instance is created. A FechaInicio or FechaFin
    ''' that is never set is therefore saved as that instant, not as an empty value.
    ''' </summary>
    Private dFHACAP As Date = Now
    Private dFHAINI As Date = Now
    Private dFHAFIN As Date = Now
    Private cHRACAP As String = String.Empty
    Private bCONFIRM As Boolean = False

    Public Property Id() As Int32
        Get
            Return nID
        End Get
        Set(ByVal value As Int32)
            nID = value
        End Set
    End Property

    Public Property TipoMsg() As String
        Get
            Return cTIPOMSG
        End Get
        Set(ByVal value As String)
            cTIPOMSG = value
        End Set
    End Property

    Public Property TipoUsr() As String
        Get
            Return cTIPOUSR
        End Get
        Set(ByVal value As String)
            cTIPOUSR = value
        End Set
    End Property

    Public Property Accion() As Integer
        Get
            Return nACCION
        End Get
        Set(ByVal value As Integer)
            nACCION = value
        End Set
    End Property

    Public Property Status() As String
        Get
            Return cSTATUS
        End Get
        Set(ByVal value As String)
            cSTATUS = value
        End Set
    End Property

    Public Property Destino() As Integer
        Get
            Return nCVEDES
        End Get
        Set(ByVal value As Integer)
            nCVEDES = value
        End Set
    End Property

    Public Property ClaveDestino() As String
        Get
            Return cINIDES
        End Get
        Set(ByVal value As String)
            cINIDES = value
        End Set
    End Property

    Public Property Origen() As Integer
        Get
            Return nCVEORI
        End Get
        Set(ByVal value As Integer)
            nCVEORI = value
        End Set
    End Property

    Public Property NombreOrigen() As String
        Get
            Return cNOMORI
        End Get
        Set(ByVal value As String)
            cNOMORI = value
        End Set
    End Property

    Public Property Control() As String
        Get
            Return cCONTROL
        End Get
        Set(ByVal value As String)
            cCONTROL = value
        End Set
    End Property

    Public Property Linea1() As String
        Get
            Return cLINEA1
        End Get
        Set(ByVal value As String)
            cLINEA1 = value
        End Set
    End Property

    Public Property Linea2() As String
        Get
            Return cLINEA2
        End Get
        Set(ByVal value As String)
            cLINEA2 = value
        End Set
    End Property

    Public Property Linea3() As String
        Get
            Return cLINEA3
        End Get
        Set(ByVal value As String)
            cLINEA3 = value
        End Set
    End Property

    Public Property Linea4() As String
        Get
            Return cLINEA4
        End Get
        Set(ByVal value As String)
            cLINEA4 = value
        End Set
    End Property

    Public Property Linea5() As String
        Get
            Return cLINEA5
        End Get
        Set(ByVal value As String)
            cLINEA5 = value
        End Set
    End Property

    Public Property Confirmacion() As Boolean
        Get
            Return bCONFIRM
        End Get
        Set(ByVal value As Boolean)
            bCONFIRM = value
        End Set
    End Property

    Public Property Sender() As String
        Get
            Return cSENDER
        End Get
        Set(ByVal value As String)
            cSENDER = value
        End Set
    End Property

    ''' <summary>
    ''' Save ignores this value and stores the server's getdate() in MFHACAP77 instead.
    ''' </summary>
    Public Property Fecha() As Date
        Get
            Return dFHACAP
        End Get
        Set(ByVal value As Date)
            dFHACAP = value
        End Set
    End Property

    Public Property FechaInicio() As Date
        Get
            Return dFHAINI
        End Get
        Set(ByVal value As Date)
            dFHAINI = value
        End Set
    End Property

    Public Property FechaFin() As Date
        Get
            Return dFHAFIN
        End Get
        Set(ByVal value As Date)
            dFHAFIN = value
        End Set
    End Property


    Public Property Hora() As String
        Get
            Return cHRACAP
        End Get
        Set(ByVal value As String)
            cHRACAP = value
        End Set
    End Property

    ''' <summary>
    ''' Turns Nothing into an empty string and doubles every single quote, so the value stays inside
    ''' its quoted SQL literal. For example, it's becomes it''s.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Inserts a new row. The row's ID is not read back, so this call does not change Id, and
    ''' Delete or Update on the same instance still use the old Id.
    ''' </summary>
    Public Sub Save()
        Try

            Dim strQry As String
            Dim iRes As Integer

            ' Values match columns by position. MSENDER77 receives the numeric origin nCVEORI, and
            ' MCONFIRM77 receives CInt(bCONFIRM), which in VB is -1 for True and 0 for False. Both
            ' dates use the month-first pattern MM/dd/yyyy HH:mm:ss, so the server must read them
            ' month first.
            strQry = "INSERT INTO dbMENSAJES (MTIPO__77,MSTATUS77,MCVEDES77,MNOMORI77,MFHACAP77,MHRACAP77,MSENDER77,MCONFIRM77,MLINEA177,MLINEA277,MLINEA377," &
                     "MFHAINI77,MFHAFIN77) " &
                     "VALUES('" & SqlText(cTIPOMSG) & "','" & SqlText(cSTATUS) & "'," & nCVEDES.ToString & ",'" & SqlText(cNOMORI) & "',getdate(),'" & SqlText(cHRACAP) & "'," & nCVEORI.ToString & "," &
                     CInt(bCONFIRM).ToString & ",'" & SqlText(cLINEA1) & "','" & SqlText(cLINEA2) & "','" & SqlText(cLINEA3) & "','" & Format(dFHAINI, "MM/dd/yyyy HH:mm:ss") & "','" & Format(dFHAFIN, "MM/dd/yyyy HH:mm:ss") & "')"

            iRes = DataAccess.SqlHelper.ExecuteNonQuery(strQry, CONFIG.CONN_STRING_PASS)

        Catch ex As Exception
            MessageBox.Show("Mensaje.Save: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the row whose ID equals Id. If Id was never set, it targets ID 0.
    ''' </summary>
    Public Sub Delete()
        Try

            Dim strQry As String
            Dim iRes As Integer

            strQry = String.Format("DELETE dbMENSAJES WHERE ID={0};", nID)

            iRes = DataAccess.SqlHelper.ExecuteNonQuery(strQry, CONFIG.CONN_STRING_PASS)

        Catch ex As Exception
            MessageBox.Show("Mensaje.Save: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' For the row with this Id, rewrites the destination, origin name, time, start and end dates
    ''' and the first three lines. The type, status, sender and confirmation columns keep their
    ''' stored values.
    ''' </summary>
    Public Sub Update()

        Try

            Dim strQry As String
            Dim iRes As String

            strQry = "UPDATE dbMENSAJES SET MCVEDES77=" & nCVEDES.ToString & ",MNOMORI77='" & SqlText(cNOMORI) & "',MHRACAP77='" & SqlText(cHRACAP) & "',MFHAINI77='" & Format(dFHAINI, "MM/dd/yyyy HH:mm:ss") & "'," &
                     "MFHAFIN77='" & Format(dFHAFIN, "MM/dd/yyyy HH:mm:ss") & "',MLINEA177='" & SqlText(cLINEA1) & "',MLINEA277='" & SqlText(cLINEA2) & "',MLINEA377='" & SqlText(cLINEA3) & "' WHERE ID=" & nID.ToString & ";"


            iRes = DataAccess.SqlHelper.ExecuteNonQuery(strQry, CONFIG.CONN_STRING_PASS)

        Catch ex As Exception
            MessageBox.Show("Mensaje.Save: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes only MSTATUS77 for the row with this Id, so a status change does not overwrite the
    ''' other columns.
    ''' </summary>
    Public Sub UpdateStatus()

        Try

            Dim strQry As String
            Dim iRes As String

            strQry = "UPDATE dbMENSAJES SET MSTATUS77='" & SqlText(Status) & "' WHERE ID=" & nID.ToString & ";"

            iRes = DataAccess.SqlHelper.ExecuteNonQuery(strQry, CONFIG.CONN_STRING_PASS)

        Catch ex As Exception
            MessageBox.Show("Mensaje.Save: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns every message row ('M') addressed to IdUser, sorted by the status text in ascending
    ''' order. On an error it shows the message and returns Nothing.
    ''' </summary>
    Public Shared Function GetAllMessageByUser_(ByVal IdUser As Integer) As DataTable

        Dim dtMensajes As DataTable = Nothing

        Try

            Dim strQry As String

            strQry = "SELECT * FROM dbMENSAJES WHERE MTIPO__77='M' AND MCVEDES77=" & IdUser.ToString & " ORDER BY MSTATUS77 ASC;"

            dtMensajes = DataAccess.SqlHelper.ExecuteDatatable(strQry, CONFIG.CONN_STRING_PASS)

        Catch ex As Exception
            MessageBox.Show("GetAllMessageByUser_: " & ex.Message)
        End Try

        Return dtMensajes

    End Function

    ''' <summary>
    ''' Loads one row by ID through an inner join with dbTABPASS on the destination key. It returns
    ''' Nothing when the ID is missing and also when MCVEDES77 has no matching dbTABPASS entry.
    ''' </summary>
    Public Shared Function GetBanderasById_(ByVal IdBandera As Integer) As CLS_MENSAJE

        Dim clsBandera As CLS_MENSAJE = Nothing

        Try

            Dim strQry As String
            Dim drwMsg As DataRow
            Dim dtBanderas As DataTable

            strQry = "SELECT dbMENSAJES.*, dbTABPASS.ID As IDDEST, dbTABPASS.INICPW, dbTABPASS.NOMBREPW " &
                     "FROM dbMENSAJES INNER JOIN dbTABPASS ON dbMENSAJES.MCVEDES77 = dbTABPASS.ID " &
                     "WHERE (dbMENSAJES.ID =" & IdBandera.ToString & ")"

            dtBanderas = DataAccess.SqlHelper.ExecuteDatatable(strQry, CONFIG.CONN_STRING_PASS)

            If dtBanderas IsNot Nothing Then
                If dtBanderas.Rows.Count > 0 Then
                    clsBandera = New CLS_MENSAJE

                    drwMsg = dtBanderas.Rows(0)

                    ' Destino, ClaveDestino and NombreOrigen all come from the joined dbTABPASS
                    ' row of the destination. TipoMsg and Status are fixed to 'A' and 'N' rather
                    ' than taken from the stored row.
                    clsBandera.Id = IdBandera
                    clsBandera.Destino = drwMsg("IDDEST")
                    clsBandera.ClaveDestino = drwMsg("INICPW")
                    clsBandera.NombreOrigen = drwMsg("NOMBREPW")
                    clsBandera.Sender = drwMsg("MSENDER77")
                    clsBandera.TipoMsg = "A"
                    clsBandera.Status = "N"
                    ' A DBNull in any of these columns makes the implicit conversion to String or
                    ' Date throw. The catch below then shows the error, and because the function
                    ' result was never assigned, the caller receives Nothing.
                    clsBandera.Linea1 = drwMsg("MLINEA177")
                    clsBandera.Linea2 = drwMsg("MLINEA277")
                    clsBandera.Linea3 = drwMsg("MLINEA377")
                    clsBandera.FechaInicio = drwMsg("MFHAINI77")
                    clsBandera.Hora = drwMsg("MHRACAP77")
                End If
            End If

            GetBanderasById_ = clsBandera

        Catch ex As Exception
            MessageBox.Show("GetAllMessageByUser_: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Works like GetAllMessageByUser_ but returns flag rows ('A'), ordered by MFHAINI77 so the
    ''' earliest start date comes first.
    ''' </summary>
    Public Shared Function GetAllBanderasByUser_(ByVal IdUser As Integer) As DataTable

        Dim dtMensajes As DataTable = Nothing

        Try

            Dim strQry As String

            strQry = "SELECT * FROM dbMENSAJES WHERE MTIPO__77='A' AND MCVEDES77=" & IdUser.ToString & " ORDER BY MFHAINI77 ASC;"

            dtMensajes = DataAccess.SqlHelper.ExecuteDatatable(strQry, CONFIG.CONN_STRING_PASS)

        Catch ex As Exception
            MessageBox.Show("GetAllMessageByUser_: " & ex.Message)
        End Try

        Return dtMensajes

    End Function

End Class
End Namespace
