Imports System.Collections.Concurrent
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.TcpSocket

Public Class ServerZeroClientTests

    <Fact>
    Public Sub Client_ReconnectsRegistersAnswersRequestsAndGetsMonitoring()
        Dim port = StandIn.FreePort()

        ' Each message the server side receives is deserialized into a MessageType and queued
        ' here, so the test thread can wait for it with TryTake and a timeout while the receive
        ' handler runs elsewhere.
        Dim received As New BlockingCollection(Of CLS_ServerZeroClient.MessageType)
        ' Stays Nothing until the server accepts the client. The later Send calls rely on the
        ' register message having been taken, and that message can only arrive after the accept.
        Dim connected As CLS_ConnectedClient = Nothing
        Dim server As New CLS_Server()
        AddHandler server.SocketAccepted, Sub(sender, e)
                                              connected = New CLS_ConnectedClient(e.AcceptedClient)
                                              AddHandler connected.OnReceive, Sub(c, msg) received.Add(CType(CLS_Json.DeserializeObject(msg, GetType(CLS_ServerZeroClient.MessageType)), CLS_ServerZeroClient.MessageType))
                                          End Sub
        Dim client As New CLS_ServerZeroClient(New CLS_ServerZeroClient.Client_Info With {.Id = "id-1", .Module = "Pruebas", .Name = "Cliente"})
        Dim monitoring As New BlockingCollection(Of Boolean)
        ' Answers a request by echoing its Data with "eco " in front. The response is built from
        ' request.Id, so the test can match it to the request it sent: "hola" comes back as "eco
        ' hola".
        AddHandler client.OnResquest, Sub(sender, request)
                                          sender.SendResponse(New CLS_ServerZeroClient.Response(request.Id) With {.OK = True, .Description = "eco " & request.Data})
                                      End Sub
        AddHandler client.OnMonitoring, Sub(e) monitoring.Add(e.IsMonitoring)
        ' Records every connection status the client reports, in order: first False while nothing
        ' listens on the port, then True once the server is up.
        Dim connections As New BlockingCollection(Of Boolean)
        AddHandler client.OnServerZeroConnection, Sub(e) connections.Add(e.IsConnected)
        Try
            ' The client starts first: it reports the failure once and keeps retrying until the server listens.
            client.Connect("127.0.0.1", port, 200)
            Dim isConnected As Boolean
            Assert.True(connections.TryTake(isConnected, 5000))
            Assert.False(isConnected)
            ' The server starts only after the False status has been taken, so the later
            ' connection comes from the client's own retry and not from the first attempt.
            server.Start(port)
            Assert.True(server.Listening)
            Assert.True(connections.TryTake(isConnected, 5000))
            Assert.True(isConnected)
            Dim register As CLS_ServerZeroClient.MessageType = Nothing
            ' Registration is expected as the first message after connecting. Its Data is a
            ' serialized Client_Info, which is why it is deserialized a second time to read the
            ' name.
            Assert.True(received.TryTake(register, 5000))
            Assert.Equal(CLS_ServerZeroClient.eMessageType.RegisterApplication, register.Type)
            Assert.Equal("Cliente", CType(CLS_Json.DeserializeObject(register.Data, GetType(CLS_ServerZeroClient.Client_Info)), CLS_ServerZeroClient.Client_Info).Name)

            Dim request As New CLS_ServerZeroClient.Request With {.ResquestType = CLS_ServerZeroClient.eRequestType.TEST_CLIENT, .Data = "hola"}
            ' The request is serialized twice: first into the envelope's Data, then the whole
            ' MessageType envelope is serialized. The monitoring status below is wrapped the same
            ' way.
            connected.Send(CLS_Json.SerializeObject(New CLS_ServerZeroClient.MessageType With {.Type = CLS_ServerZeroClient.eMessageType.Request, .Data = CLS_Json.SerializeObject(request)}))
            Dim answer As CLS_ServerZeroClient.MessageType = Nothing
            Assert.True(received.TryTake(answer, 5000))
            Assert.Equal(CLS_ServerZeroClient.eMessageType.Response, answer.Type)
            Dim response = CType(CLS_Json.DeserializeObject(answer.Data, GetType(CLS_ServerZeroClient.Response)), CLS_ServerZeroClient.Response)
            Assert.Equal(request.Id, response.RequestId)
            Assert.Equal("eco hola", response.Description)

            connected.Send(CLS_Json.SerializeObject(New CLS_ServerZeroClient.MessageType With {.Type = CLS_ServerZeroClient.eMessageType.MonitoringStatus, .Data = CLS_Json.SerializeObject(New CLS_ServerZeroClient.MonitoringStatus With {.IsMonitoring = True})}))
            Dim isMonitoring As Boolean
            Assert.True(monitoring.TryTake(isMonitoring, 5000))
            Assert.True(isMonitoring)
        Finally
            ' Runs even when an assertion fails, so the client does not keep retrying and the
            ' server does not keep listening after the test.
            client.Disconnect()
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub Sockets_MultipleMessage_ServerClosesBeforeTerminator()
        ' Port 0 lets the operating system choose a free port, which is read back from
        ' LocalEndpoint.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        ' The peer reads a single request of at most 256 bytes, writes "hola" with nothing after
        ' it, and closes when the Using block ends. MultipleMessage must therefore hand back what
        ' arrived before the close.
        Threading.Tasks.Task.Run(Sub()
                                     Using peer = listener.AcceptTcpClient()
                                         Dim request(255) As Byte
                                         peer.GetStream().Read(request, 0, request.Length)
                                         peer.GetStream().Write(Text.Encoding.ASCII.GetBytes("hola"), 0, 4)
                                     End Using
                                 End Sub)
        Try
            Assert.Equal("hola", CLS_Sockets.MultipleMessage("127.0.0.1", CType(listener.LocalEndpoint, Net.IPEndPoint).Port, 5000, "ping"))
        Finally
            listener.Stop()
        End Try
    End Sub

End Class
