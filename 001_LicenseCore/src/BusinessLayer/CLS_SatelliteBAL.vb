Imports System
Imports LicenseCore.EntityObjects
Imports LicenseCore.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Web.Services.Protocols
Imports System.Web.Services
Imports LicenseCore.EntityObjects.CLS_BitacoraInfo
Imports System.Windows.Forms
''' <summary>
''' Historial de cambios
''' 26092019: Se agrego la notificación de expiración de licencia del producto por parte de 'VerifyProductExpiration'
''' </summary>
''' <remarks></remarks>
Namespace BusinessLayer
    ''' <summary>
    ''' Business layer for products (satellites). Every call except the two below goes straight to
    ''' one CLS_SatelliteDAL instance, so the rules on inputs and empty results are the DAL's.
    ''' </summary>
    Public Class CLS_SatelliteBAL
        Private m_SatelliteDAL As CLS_SatelliteDAL

        ''' <summary>
        ''' Reads and writes the DAL's own value, so setting it here changes the connection for
        ''' every DAL call except GetSatellites().
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_SatelliteDAL.ConnectionString
            End Get
            Set(ByVal value As String)
                m_SatelliteDAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' The DAL constructor takes CONFIG.SystemConnectionString when it is set, so a new
        ''' instance needs no further setup.
        ''' </summary>
        Public Sub New()
            m_SatelliteDAL = New CLS_SatelliteDAL
        End Sub
        ''' <summary>
        ''' Jala el satelite marcado por el control de licencia del centro.
        ''' </summary>
        ''' <param name="ProgramCode"></param>
        ''' <returns></returns>
        Public Function GetSatellite(ByVal ProgramCode As String) As CLS_SatelliteInfo
            ' Returns Nothing when no row has this code. When several rows match, only the first
            ' is used. Inactive products are returned as well.
            Return m_SatelliteDAL.GetSatellite(ProgramCode)
        End Function
        ''' <summary>
        ''' Obtiene los satélites que han estado en el sistema.
        ''' </summary>
        ''' <returns></returns>
        Public Function GetSatellites() As List(Of CLS_SatelliteInfo)
            ' Only rows with IsActive = 1. The result is an empty list, never Nothing, and always
            ' comes from CONFIG.SystemConnectionString.
            Return m_SatelliteDAL.GetSatellites
        End Function
        ''' <summary>
        ''' Obtiene los satélites que han estado en el sistema.
        ''' </summary>
        ''' <returns></returns>
        Public Function GetSatellites(ByVal ConnectionString As String) As List(Of CLS_SatelliteInfo)
            ' Same as above, but against the given connection string instead of the configured
            ' one.
            Return m_SatelliteDAL.GetSatellites(ConnectionString)
        End Function
        ''' <summary>
        ''' Registra un satelite con su versión.
        ''' </summary>
        ''' <param name="ProgramCode"></param>
        ''' <param name="Version"></param>
        ''' <returns></returns>
        Public Function RegisterSatellite(ByVal ProgramCode As String, ByVal Version As String) As Boolean
            ' Throws on an empty code. A new row gets an expiry one month ahead and no key. An
            ' existing row is only reactivated and has its version replaced; its key and expiry
            ' are kept.
            Return m_SatelliteDAL.RegisterSatellite(ProgramCode, Version)
        End Function
        ''' <summary>
        ''' Inserta o actualiza el estatus de un satelite.
        ''' </summary>
        ''' <param name="ProgramCode"></param>
        ''' <param name="SerialKey"></param>
        ''' <returns></returns>
        Public Function RegisterSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As Boolean
            ' Throws on an empty code or key. The expiry is fixed far in the future.
            Return m_SatelliteDAL.RegisterSatelliteSerialKey(ProgramCode, SerialKey)
        End Function
        ''' <summary>
        ''' Inserta o actualiza el estatus de un satelite por medio de un serial key con una fecha de expiración.
        ''' </summary>
        ''' <param name="ProgramCode"></param>
        ''' <param name="SerialKey"></param>
        ''' <returns></returns>
        ''' <remarks>Creado: 20140919</remarks>
        Public Function RegisterSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String, ByVal ExpirationDate As Date) As Boolean
            ' Throws on an empty code or key. The time part of ExpirationDate is not stored.
            Return m_SatelliteDAL.RegisterSatelliteSerialKey(ProgramCode, SerialKey, ExpirationDate)
        End Function
        ''' <summary>
        ''' Apaga el licenciamiento de un satelite.
        ''' </summary>
        ''' <param name="ProgramCode"></param>
        ''' <returns></returns>
        Public Function UnregisterSatellite(ByVal ProgramCode As String) As Boolean
            ' Only clears IsActive. The row stays, so GetSatellite by code still finds it and
            ' RegisterSatellite turns it back on.
            Return m_SatelliteDAL.UnRegisterSatellite(ProgramCode)
        End Function
        ''' <summary>
        ''' Verifica el serial key consultado para determinar el estado de vigencia que tiene.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Creado 20140919</remarks>
        Public Function GetSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As CLS_SatelliteSerialKeyInfo
            ' A fresh proxy is built on every call, and LicenseServiceActive runs on it before the
            ' key query.
            Dim m_CLS_LicenseServiceProxy As New CLS_LicenseServiceProxy
            m_CLS_LicenseServiceProxy.LicenseServiceActive()
            Return m_CLS_LicenseServiceProxy.GetSatelliteSerialKey(ProgramCode, SerialKey)
        End Function
        ''' <summary>
        ''' Verifica los productos y su expiración, manda un aviso mientras que no sea expirado.
        ''' </summary>
        ''' <param name="ProgramCode">Paraun producto en específico.</param>
        ''' <returns></returns>
        ''' <remarks>20190926</remarks>
        Public Function VerifyProductExpiration(ByVal ProgramCode As String) As Boolean
            ' Returns False only when an expired product without a serial key already has 3 or
            ' more warnings logged since its expiry. Every other path returns True, including a
            ' product that is not found.
            Dim ProductExpired As Boolean = True
            ' The list always comes from CONFIG.SystemConnectionString, whatever this instance's
            ' ConnectionString holds.
            Dim m_CLS_SatelliteBAL As New CLS_SatelliteBAL
            Dim oProducts As List(Of CLS_SatelliteInfo) = m_CLS_SatelliteBAL.GetSatellites
            If Not oProducts Is Nothing AndAlso oProducts.Count > 0 Then
                For Each oProduct As CLS_SatelliteInfo In oProducts
                    ' Compared trimmed and case-insensitive. A Nothing ProgramCode throws here
                    ' once there is at least one product.
                    If oProduct.ProgramCode.Trim.ToUpper = ProgramCode.Trim.ToUpper Then
                        ' DateDiff counts day boundaries from expiry to now. For example, expiry
                        ' on day 1 and now on day 12 gives 11 and warns, while day 11 gives 10 and
                        ' does not. A future expiry gives a negative number.
                        If CInt(DateDiff(DateInterval.Day, oProduct.ExpirationDate, Now)) > 10 Then
                            'Licencia expirada de más de 10 días antes.
                            If oProduct.SerialKey = String.Empty Then
                                ' This text is also the LIKE prefix used to count earlier
                                ' warnings. Changing it restarts the count for existing log rows.
                                Dim AvisoEstandar As String = String.Format("{0}: Aviso expiración de su licencia.", ProgramCode)
                                Dim m_CLS_Bitacora As New CLS_Bitacora
                                ' Counts earlier warnings of type Satellites from the expiry day
                                ' to now. GetBitacora returns Nothing rather than an empty list
                                ' when none match.
                                Dim oBitacoras As List(Of CLS_BitacoraInfo) = m_CLS_Bitacora.GetBitacora(oProduct.ExpirationDate, Now, eType.Satellites, AvisoEstandar)
                                If Not oBitacoras Is Nothing Then
                                    ' The new warning is logged before the check and numbered
                                    ' after the earlier ones. For example, 2 earlier rows log and
                                    ' show "Aviso 3 de 3", and 3 earlier rows log a 4th without a
                                    ' dialog.
                                    RegistrarAviso(ProgramCode, AvisoEstandar, oBitacoras.Count + 1)
                                    If oBitacoras.Count < 3 Then
                                        'No realiza ninguna acción si no ha llegado a los 3 avisos.
                                    Else
                                        ' Leaves the loop at once, so later products in the list
                                        ' are not checked.
                                        Return False
                                    End If
                                Else
                                    ' Nothing means no earlier warning matched, so this is number
                                    ' 1.
                                    RegistrarAviso(ProgramCode, AvisoEstandar, 1)
                                    'Primer aviso de expiración de producto.
                                End If
                            End If
                        Else
                            'Licenciamiento al día.
                        End If
                    Else
                        'Producto no requerido.
                    End If
                Next
            End If
            Return ProductExpired
        End Function

        ''' <summary>
        ''' Always writes the log row under gUsuario.ID, even when no dialog is shown. Always
        ''' returns True.
        ''' </summary>
        Private Function RegistrarAviso(ByVal ProgramCode As String, ByVal AvisoEstandar As String, ByVal NumeroDeAviso As Integer) As Boolean
            Dim m_CLS_Bitacora As New CLS_Bitacora
            m_CLS_Bitacora.PushBitacora(gUsuario.ID, eType.Satellites, AvisoEstandar, SystemInformation.ComputerName)
            ' Numbers above 3 are logged silently. MessageBox.Show blocks the calling thread until
            ' the user closes it.
            If NumeroDeAviso <= 3 Then
                MessageBox.Show(String.Format("Su licencia de {0} expiró. Favor de contactar a su proveedor de licenciamiento. Solo se le avisará 3 veces antes de que sean deshabilitadas algunas funciones del sistema. Aviso {1} de 3.", ProgramCode, NumeroDeAviso))
            End If
            Return True
        End Function
    End Class
End Namespace
