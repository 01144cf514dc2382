' Wraps a TCP client so an application can register itself with a server and exchange requests and
' responses as JSON. Each outgoing Request or Response is serialized, placed in the Data of a
' MessageType envelope tagged with its kind, and then the envelope is serialized again before
' sending. Incoming text is unwrapped in the same two steps in reverse and raised as OnResquest,
' OnResponse or OnMonitoring. When the socket reports connected, the handler sends the ClientInfo
' registration, and every status change goes out through OnStatusChange.
Imports LORVAVEX.EVRERA.TcpSocket


Namespace BusinessLayer
Public Class CLS_ServerZeroClient
    Public Delegate Sub ServerConnectionHandler(e As ConnectionStatus)
    Public Delegate Sub ServerMonitoringHandler(e As MonitoringStatus)
    Public Delegate Sub ServerZeroRequestHandler(sender As CLS_ServerZeroClient, e As Request)
    Public Delegate Sub ServerZeroResponseHandler(sender As CLS_ServerZeroClient, e As Response)
    Public Delegate Sub StatusChangeHandler(Status As eStatus)
    Public Event OnResquest As ServerZeroRequestHandler
    Public Event OnResponse As ServerZeroResponseHandler
    Public Event OnServerZeroConnection As ServerConnectionHandler
    Public Event OnMonitoring As ServerMonitoringHandler
    Public Event OnStatusChange As StatusChangeHandler
    ''' <summary>
    ''' Single socket used by every send and by both handlers wired in the constructor; it is
    ''' created with the object and not reassigned here.
    ''' </summary>
    Dim client As New CLS_Client
    ''' <summary>
    ''' CONECTADO and MONITOREANDO are chosen in Client_OnReceive from IsMonitoring; DESCONECTADO
    ''' comes from Connect and Disconnect, and ERROR_DE_CONEXION from a failed connection report.
    ''' </summary>
    Public Enum eStatus
        DESCONECTADO = 0
        CONECTADO = 1
        MONITOREANDO = 3
        ERROR_DE_CONEXION = 4
    End Enum
    Public ReadOnly Property ClientInfo As Client_Info
    ''' <summary>
    ''' Passes through the socket's own flag; this class keeps no separate state for it.
    ''' </summary>
    Public ReadOnly Property Connecting As Boolean
        Get
            Return client.Connecting
        End Get
    End Property
    Public Sub New(ClientInfo As Client_Info)
        ' Checks run in order and the first failure wins, so a Nothing ClientInfo throws before
        ' any property is read; for example, Id set with Module and Name both empty throws the
        ' module message.
        If ClientInfo Is Nothing OrElse String.IsNullOrEmpty(ClientInfo.Id) OrElse String.IsNullOrEmpty(ClientInfo.Module) OrElse String.IsNullOrEmpty(ClientInfo.Name) Then
            If ClientInfo Is Nothing Then Throw New Exception("No se recibió la información del cliente.")
            If String.IsNullOrEmpty(ClientInfo.Id) Then Throw New Exception("Se requiere un identificador único del cliente (GUID).")
            If String.IsNullOrEmpty(ClientInfo.Module) Then Throw New Exception("No se recibió el nombre del módulo al que corresponde el cliente.")
            If String.IsNullOrEmpty(ClientInfo.Name) Then Throw New Exception("No se recibió el nombre del cliente.")
        End If
        Me.ClientInfo = ClientInfo
        ' Each instance owns its own socket, so a second wrapper opens a separate connection
        ' rather than sharing this one.
        AddHandler client.OnServerConnection, AddressOf Client_OnServerConnection
        AddHandler client.OnReceive, AddressOf Client_OnReceive
    End Sub
    ''' <summary>
    ''' Serialized as-is as the registration payload; Monitorable stays True unless the caller
    ''' clears it.
    ''' </summary>
    Public Class Client_Info
        Public Property Id As String
        Public Property [Module] As String
        Public Property Name As String
        Public Property Description As String
        Public Property [Alias] As String
        Public Property Monitorable As Boolean = True
    End Class
    Public Enum eRequestType
        ESTATUS = 0
        INICIAR_PROCESO = 1
        DETENER_PROCESO = 2
        CERRARSE = 3
        GUARDAR_EN_BITACORA = 4
        PROCESAR_VARIABLE = 5
        ' Names used by ServerZero (003/004). A name that another end sends under a different name shares its value,
        ' so the receiver's test still matches: the value is what travels on the wire.
        TEST_CLIENT = ESTATUS
        EXECUTE_PROCESS = INICIAR_PROCESO
        ''' <summary>
        ''' EXECUTE_TASK follows EXECUTE_PROCESS to INICIAR_PROCESO, so all three travel as 1.
        ''' </summary>
        EXECUTE_TASK = EXECUTE_PROCESS
        PROCESS_VARIABLE = PROCESAR_VARIABLE
        ''' <summary>
        ''' Aliases chain, so FireAndForget resolves through GET_MONITORING_STATUS and TEST_CLIENT
        ''' to ESTATUS, value 0, and a receiver cannot tell these four apart.
        ''' </summary>
        GET_MONITORING_STATUS = TEST_CLIENT
        FireAndForget = GET_MONITORING_STATUS
        ''' <summary>
        ''' These four values (7 to 10) differ from every value above, so they never collide with an
        ''' older name.
        ''' </summary>
        EXECUTE_TASK_RESULT = 7
        START_MONITORING = 8
        STOP_MONITORING = 9
        GET_EXECUTE_TASKS_LIST = 10
    End Enum
    ''' <summary>
    ''' RequestId links a reply to the Request.Id it answers; the second constructor sets it at
    ''' creation.
    ''' </summary>
    Public Class Response
        Public Property Id As String
            Get
                Return m_Id
            End Get
            Set(value As String)
                m_Id = value
            End Set
        End Property
        Private m_Id As String
        Public Property RequestId As String
        Public Property OK As Boolean
        Public Property Description As String
        Public Property Data As String
        Private m_ResponseDate As Date
        ''' <summary>
        ''' Getter and setter only relabel the Kind as Utc without shifting the clock value, so an
        ''' assigned date keeps its digits but reads back as Utc.
        ''' </summary>
        Public Property ResponseDate As Date
            Get
                Return Date.SpecifyKind(m_ResponseDate, DateTimeKind.Utc)
            End Get
            Set(value As Date)
                m_ResponseDate = Date.SpecifyKind(value, DateTimeKind.Utc)
            End Set
        End Property
        ''' <summary>
        ''' A fresh GUID and the current time are assigned on every construction; setting Id or
        ''' ResponseDate afterwards overwrites them.
        ''' </summary>
        Public Sub New()
            m_Id = Guid.NewGuid.ToString
            m_ResponseDate = Date.SpecifyKind(Now(), DateTimeKind.Utc)
        End Sub
        Public Sub New(RequestId As String)
            m_Id = Guid.NewGuid.ToString
            m_ResponseDate = Date.SpecifyKind(Now(), DateTimeKind.Utc)
            Me.RequestId = RequestId
        End Sub
    End Class
    Public Class Request
        Public Property Id As String
            Get
                Return m_Id
            End Get
            Set(value As String)
                m_Id = value
            End Set
        End Property
        Private m_Id As String
        Public Property ResquestType As eRequestType
        Public Property Description As String
        Public Property Data As String
        Private m_RequestDate As Date
        Public Property RequestDate As Date
            Get
                Return Date.SpecifyKind(m_RequestDate, DateTimeKind.Utc)
            End Get
            Set(value As Date)
                m_RequestDate = Date.SpecifyKind(value, DateTimeKind.Utc)
            End Set
        End Property
        Public Sub New()
            m_Id = Guid.NewGuid.ToString
            m_RequestDate = Date.SpecifyKind(Now(), DateTimeKind.Utc)
        End Sub
    End Class
    ''' <summary>
    ''' The request becomes a JSON string inside the envelope's Data, and the envelope is serialized
    ''' again, so the receiver must parse Data in a second step as Client_OnReceive does.
    ''' </summary>
    Public Sub SendRequest(request As Request)
        If request Is Nothing Then Throw New Exception("No se recibió el objeto de petición.")
        Dim message As New MessageType With {
                .Type = eMessageType.REQUEST,
                .Data = CLS_Json.SerializeObject(request)
            },
            strMessage As String = CLS_Json.SerializeObject(message)
        client.Send(strMessage)
    End Sub
    ''' <summary>
    ''' Same two-step wrapping as SendRequest, differing only in the RESPONSE tag that steers the
    ''' receiver's Select Case.
    ''' </summary>
    Public Sub SendResponse(response As Response)
        If response Is Nothing Then Throw New Exception("No se recibió el objeto de respuesta.")
        Dim message As New MessageType With {
                .Type = eMessageType.RESPONSE,
                .Data = CLS_Json.SerializeObject(response)
            },
            strMessage As String = CLS_Json.SerializeObject(message)
        client.Send(strMessage)
    End Sub
    Public Class ConnectionStatus
        Public Property IsConnected As Boolean
        Public Property MessageResult As String
    End Class
    Private Sub ChangeStatus(Status As eStatus)
        RaiseEvent OnStatusChange(Status)
    End Sub
    Private Sub Client_OnServerConnection(sender As CLS_Client, e As CLS_Client.ServerConnectionEventArgs)
        Try
            ' Registration is sent each time the socket reports connected, so every successful
            ' connection re-registers the same ClientInfo.
            If e.IsConnected Then
                ChangeStatus(eStatus.CONECTADO)
                Dim messageType1 As New MessageType With {
                .Type = eMessageType.RegisterApplication,
                .Data = CLS_Json.SerializeObject(ClientInfo)}
                client.Send(CLS_Json.SerializeObject(messageType1))
            Else
                ChangeStatus(eStatus.ERROR_DE_CONEXION)
            End If
            ' Raised only after the registration send; if Send throws, the catch logs it and this
            ' event is skipped.
            RaiseEvent OnServerZeroConnection(New ConnectionStatus With {.IsConnected = e.IsConnected, .MessageResult = e.Message})
        Catch ex As Exception
            System.Console.WriteLine(String.Format("ServerConnectionStatus: {0}", ex.Message))
        End Try
    End Sub
    Private Sub Client_OnReceive(sender As CLS_Client, ReceivedMessage As String)
        Try
            ' A Nothing result makes the Type access throw, which the catch logs, so unparseable
            ' text is dropped without raising any event.
            Dim messageReceived = TryCast(CLS_Json.DeserializeObject(ReceivedMessage, GetType(MessageType)), MessageType)
            ' RegisterApplication and any other Type match no case and are ignored.
            Select Case messageReceived.Type
                Case eMessageType.REQUEST
                    Dim receivedRequest = TryCast(CLS_Json.DeserializeObject(messageReceived.Data, GetType(Request)), Request)
                    If receivedRequest IsNot Nothing Then
                        RaiseEvent OnResquest(Me, receivedRequest)
                    End If
                Case eMessageType.RESPONSE
                    Dim receivedResponse = TryCast(CLS_Json.DeserializeObject(messageReceived.Data, GetType(Response)), Response)
                    If receivedResponse IsNot Nothing Then
                        RaiseEvent OnResponse(Me, receivedResponse)
                    End If
                Case eMessageType.MonitoringStatus
                    Dim monitorStatus = TryCast(CLS_Json.DeserializeObject(messageReceived.Data, GetType(MonitoringStatus)), MonitoringStatus)
                    If monitorStatus IsNot Nothing Then
                        ' IsMonitoring True reports MONITOREANDO (3), and False returns the status
                        ' to CONECTADO (1), before listeners see the monitoring event.
                        ChangeStatus(If(monitorStatus.IsMonitoring, eStatus.MONITOREANDO, eStatus.CONECTADO))
                        RaiseEvent OnMonitoring(monitorStatus)
                    End If
            End Select
        Catch ex As Exception
            System.Console.WriteLine(String.Format("Client_OnReceive: {0}", ex.Message))
        End Try
    End Sub
    Public Sub Connect(HostName As String, Port As Integer, Optional ReconnectionTime As Integer = 1000)
        ' Reports DESCONECTADO first; CONECTADO or ERROR_DE_CONEXION follows only when the socket
        ' raises OnServerConnection.
        ChangeStatus(eStatus.DESCONECTADO)
        If client IsNot Nothing Then
            ' ReconnectionTime defaults to 1000 and is handed to the socket unchanged.
            client.Connect(HostName, Port, ReconnectionTime)
        End If
    End Sub
    Public Class ConnectionInfo
        Public Property Enabled As Boolean = False
        ''' <summary>
        ''' Defaults point at the local machine on port 3578, with Enabled False.
        ''' </summary>
        Public Property HostName As String = "127.0.0.1"
        Public Property Port As Integer = 3578
    End Class
    Public Sub Disconnect()
        If client IsNot Nothing Then
            client.Disconnect()
        End If
        ' Reported after the socket is told to disconnect, whether or not it was connected.
        ChangeStatus(eStatus.DESCONECTADO)
    End Sub
    Public Class MonitoringStatus
        Public Property IsMonitoring As Boolean
    End Class
    ''' <summary>
    ''' Outer envelope for all traffic: Type decides how Data, itself JSON text, is parsed; Key is
    ''' neither set nor read in this class.
    ''' </summary>
    Public Class MessageType
        Public Property Type As eMessageType
        Public Property Key As String
        Public Property Data As String
    End Class
    ''' <summary>
    ''' Members take values 0 to 3 in declaration order. The upper-case REQUEST and RESPONSE used
    ''' above bind to them because Visual Basic names are case-insensitive.
    ''' </summary>
    Public Enum eMessageType
        Request
        Response
        RegisterApplication
        MonitoringStatus
    End Enum
End Class
End Namespace
