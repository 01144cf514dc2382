/*
 * Runs the TCP side of ServerZero: it accepts sockets, tracks them through CLS_ConnectedClient_BAL
 * and routes each received JSON envelope by its message type. A registration message fills in a
 * client's identity and may save the application and push its monitoring status. Requests and
 * responses are matched against two stores of pending requests. SendRequest is the synchronous
 * path: it records a request, sends it, then waits a set number of seconds for ClientResponse to
 * attach a reply to that record. Other helpers send requests, responses, client lists and
 * monitoring status to a client found by id and alias, or to the GUI found by its fixed id.
 */
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.TcpSocket;
using ServerZeroCore.DataLayer;
using ServerZeroCore.EntityObjects;
using ServerZeroCore.Global;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;

namespace ServerZeroCore.BusinessLayer
{
    public class CLS_SocketServer
    {
        // PROPIEDADES
        public int Port { get; set; }
        /// <summary>
        /// The configuration-based SendMonitoringStatusToClient overload needs this; while it is
        /// null, that overload sends nothing.
        /// </summary>
        public CLS_Configuration_BAL ConfigurationBal { get; set; }

        // ATRIBUTOS
        public CLS_Server Server;
        /// <summary>
        /// Holds the pending synchronous requests from SendRequest. ClientResponse looks entries up
        /// here by the response's RequestId and attaches the reply.
        /// </summary>
        private CLS_StoredRequests_BAL StoredRequestsBal = new CLS_StoredRequests_BAL();
        public CLS_ConnectedClient_BAL ConnectedClientBal = new CLS_ConnectedClient_BAL();
        /// <summary>
        /// Holds application ids that RegisterApplication treats as anonymous, which are neither
        /// saved nor sent a monitoring status. AnonymousClient_Add and AnonymousClient_Remove
        /// maintain it.
        /// </summary>
        private List<string> AnonymousClients = new List<string>();
        /// <summary>
        /// Entries are keyed by requestId only. ClientRequest attaches the matching incoming
        /// request to its entry.
        /// </summary>
        private List<CLS_StoredRequest_Info> StoredExecuteTaskRequests = new List<CLS_StoredRequest_Info>();

        // MÉTODOS
        public void Start()
        {
            try
            {
                // A new CLS_Server is created on each Start, and the accept handler is attached
                // before Start so connections accepted right away are handled.
                Server = new CLS_Server();
                Server.SocketAccepted += Server_SocketAccepted;
                Server.Start(Port);
            }
            catch (Exception ex)
            {
                // Failures are logged and not rethrown, so a caller cannot tell from Start alone
                // whether the port is listening.
                Funciones.Log(ex.Message, EventLogEntryType.Error, 0);
            }
        }

        public void Stop()
        {
            try
            {
                if (Server != null)
                {
                    // Detached before stopping so no further accepted socket is added while the
                    // clients are being dropped.
                    Server.SocketAccepted -= Server_SocketAccepted;
                    Server.Stop();
                }

                // Runs even when Start never created a server, dropping whatever clients are
                // registered.
                ConnectedClientBal.DisconnectAllClients();
            }
            catch (Exception ex)
            {
                Funciones.Log(ex.Message, EventLogEntryType.Error, 0);
            }
        }

        public void RegisterApplication(CLS_ConnectedClient ConnClientInfo, string Data)
        {
            try
            {
                CLS_ServerZeroClient.Client_Info applicationInfo = CLS_Json.DeserializeObject(Data, typeof(CLS_ServerZeroClient.Client_Info)) as CLS_ServerZeroClient.Client_Info;
                // When Data does not deserialize into Client_Info, the connection keeps its
                // previous identity and nothing else happens.
                if ((ConnClientInfo != null) && (applicationInfo != null) && (ConnClientInfo != null))
                {
                    // Información guardada de la aplicación conectada
                    ConnClientInfo.Id = applicationInfo.Id;
                    ConnClientInfo.Module = applicationInfo.Module;
                    ConnClientInfo.Name = applicationInfo.Name;
                    ConnClientInfo.Description = applicationInfo.Description;
                    ConnClientInfo.Alias = applicationInfo.Alias;

                    // Omite la GUI de ServerZero.
                    if (applicationInfo.Id != "f4511e68-5489-47c4-ba17-c520719d3150")
                    {
                        // Determina si es una aplicación anónima
                        bool clienteAnonimo = false;
                        try
                        {
                            // With an empty list, every application counts as non-anonymous. A
                            // failure while checking counts as anonymous, so the application is
                            // skipped rather than saved.
                            if (AnonymousClients != null && AnonymousClients.Count > 0)
                            {
                                clienteAnonimo = AnonymousClients.Contains(applicationInfo.Id);
                            }
                        }
                        catch
                        {
                            clienteAnonimo = true;
                        }

                        // Registra la aplicación a BD.
                        if (applicationInfo.Monitorable && !clienteAnonimo)
                        {
                            bool isNewApplication;
                            // SaveApplication reports through isNewApplication whether a record
                            // was created, and only that case is logged.
                            CLS_LorvavexApplication_BAL.SaveApplication(applicationInfo, out isNewApplication);
                            if (isNewApplication)
                                Funciones.Log($"Aplicación registrada: {applicationInfo.Module}{applicationInfo.Name}{applicationInfo.Alias}", EventLogEntryType.Information, 0);

                            // Envía el estatus del monitoreo en base a la configuración.
                            SendMonitoringStatusToClient(ConnClientInfo);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Funciones.Log($"RegisterApplication: {ex.Message}", EventLogEntryType.Error, 0);
            }
        }

        public void ClientRequest(CLS_ConnectedClient ConnClientInfo, string Data)
        {
            try
            {
                CLS_ServerZeroClient.Request ClientRequest = CLS_Json.DeserializeObject(Data, typeof(CLS_ServerZeroClient.Request)) as CLS_ServerZeroClient.Request;

                CLS_StoredRequest_Info storedRequest;
                
                // Data is the inner JSON of the envelope. Before dispatch, a pending execute-task
                // entry whose requestId equals this request's Id, ignoring case, gets the request
                // attached.
                if ((ClientRequest != null) && (StoredExecuteTaskRequests != null) && (StoredExecuteTaskRequests.Count > 0))
                {
                    storedRequest = StoredExecuteTaskRequests.Find(x => !string.IsNullOrWhiteSpace(x.requestId) && x.requestId.Equals(ClientRequest.Id, StringComparison.OrdinalIgnoreCase));
                    if (storedRequest != null)
                        storedRequest.request = ClientRequest;
                }

                // Only GET_MONITORING_STATUS is acted on, and its Id field selects the action
                // rather than identifying a request.
                switch (ClientRequest.ResquestType)
                {
                    case CLS_ServerZeroClient.eRequestType.GET_MONITORING_STATUS:
                        switch (ClientRequest.Id)
                        {
                            case "SEND_MONITORING_STATUS":
                                if (!string.IsNullOrWhiteSpace(Data))
                                {
                                    // Data holds the client id and an optional alias separated by
                                    // "<|>". For example, "abc<|>main" gives id abc and alias
                                    // main, and "abc" alone gives alias null. Empty pieces are
                                    // dropped, so "<|>main" yields id main.
                                    string[] arrayData = ClientRequest.Data.Split(new string[] { "<|>" }, StringSplitOptions.RemoveEmptyEntries);
                                    SendMonitoringStatusToClient(arrayData[0], arrayData.Length < 2 ? null : arrayData[1], true);
                                }
                                break;
                            case "SEND_NOT_MONITORING_STATUS":
                                if (!string.IsNullOrWhiteSpace(Data))
                                {
                                    string[] arrayData = ClientRequest.Data.Split(new string[] { "<|>" }, StringSplitOptions.RemoveEmptyEntries);
                                    // Parsed the same way as above, but the client is told it is
                                    // not being monitored.
                                    SendMonitoringStatusToClient(arrayData[0], arrayData.Length < 2 ? null : arrayData[1], false);
                                }
                                break;
                            case "GET_CONNECTED_CLIENTS":
                                // Sends the current client list to the GUI, subject to the
                                // conditions checked in SendConnectedClientsToGUI.
                                SendConnectedClientsToGUI();
                                break;
                        }
                        break;
                    case CLS_ServerZeroClient.eRequestType.EXECUTE_TASK: break;
                    case CLS_ServerZeroClient.eRequestType.EXECUTE_TASK_RESULT: break;
                    case CLS_ServerZeroClient.eRequestType.START_MONITORING: break;
                    case CLS_ServerZeroClient.eRequestType.STOP_MONITORING: break;
                    case CLS_ServerZeroClient.eRequestType.GET_EXECUTE_TASKS_LIST: break;
                }
            }
            catch (Exception ex)
            {
                Funciones.Log($"ClientRequest: {ex.Message}", EventLogEntryType.Error, 0);
            }
        }

        public void ClientResponse(CLS_ConnectedClient ConnClientInfo, string Data)
        {
            try
            {
                CLS_ServerZeroClient.Response ClientResponse = CLS_Json.DeserializeObject(Data, typeof(CLS_ServerZeroClient.Response)) as CLS_ServerZeroClient.Response;
                // Storing the reply on the pending entry is what ends the polling loop in
                // SendRequest. A response with no pending entry, such as one arriving after a
                // timeout removed it, is dropped.
                var storedResquest = StoredRequestsBal.FindStoredRequestInfo(ClientResponse.RequestId);
                if (storedResquest != null)
                    storedResquest.response = ClientResponse;
            }
            catch (Exception ex)
            {
                Funciones.Log($"ClientResponse: {ex.Message}", EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Message is sent as given, without the MessageType envelope the other send methods add.
        /// True only means it was handed to the socket.
        /// </summary>
        public bool Send(string ClientId, string ClientAlias, string Message)
        {
            try
            {
                CLS_ConnectedClient ConnClientInfo = ConnectedClientBal.FindClient(ClientId, ClientAlias);
                if ((ConnClientInfo != null) && (ConnClientInfo.ClientSocket != null))
                {
                    ConnClientInfo.Send(Message);
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                Funciones.Log($"CLS_SocketServer.Send: {ex.Message}", EventLogEntryType.Error, 0);
                return false;
            }
        }

        public CLS_ServerZeroClient.Response SendRequest(string ClientId, string ClientAlias, CLS_ServerZeroClient.Request request)
        {
            // Waits 10 seconds by default.
            return SendRequest(ClientId, ClientAlias, request, 10);
        }

        public CLS_ServerZeroClient.Response SendRequest(string ClientId, string ClientAlias, CLS_ServerZeroClient.Request request, int WaitTime)
        {
            // Created before the try so the finally block can remove it from StoredRequestsBal on
            // every path.
            CLS_StoredRequest_Info requestInfo = new CLS_StoredRequest_Info() { request = request };

            try
            {
                using (ManualResetEvent RequestReceivedDone = new ManualResetEvent(false))
                {
                    if (string.IsNullOrWhiteSpace(ClientId))
                        throw new Exception("No se recibió el Id de la aplicación.");
                    if (request == null)
                        throw new Exception("No se recibió la petición que será enviada a la aplicación.");

                    CLS_ConnectedClient ConnClientInfo = ConnectedClientBal.FindClient(ClientId, ClientAlias);
                    // An unknown id and alias pair returns a failure Response at once, without
                    // waiting.
                    if (ConnClientInfo == null)
                        return new CLS_ServerZeroClient.Response
                        {
                            OK = false
                            , Description = "No fue posible ponerse en contacto con la aplicación. Verifique que la aplicación se encuentre en ejecución y que el host remoto se encuentre conectado."
                        };

                    // Formatea el request:
                    CLS_ServerZeroClient.MessageType messageType = new CLS_ServerZeroClient.MessageType
                    {
                        Type = CLS_ServerZeroClient.eMessageType.Request
                        , Data = CLS_Json.SerializeObject(request)
                    };
                    // Stored before sending so that a reply arriving quickly can still find its
                    // entry.
                    StoredRequestsBal.StoredRequestAdd(requestInfo);
                    string jsonMessageType = CLS_Json.SerializeObject(messageType);

                    // Envía el request:
                    ConnClientInfo.Send(jsonMessageType);

                    // Espera la respuesta de la aplicación.
                    Task<bool> RequestReceived = Task.Run(() =>
                    {
                        try
                        {
                            DateTime startTime = DateTime.Now;
                            // With WaitTime 10, endTime is 10 seconds after the start, and the
                            // loop below polls about every 10 ms until then.
                            DateTime endTime = startTime.AddSeconds(WaitTime);

                            while (true)
                            {
                                try
                                {
                                    // The task's result means "timed out": false when the response
                                    // came first, true when the deadline passed. An exception
                                    // inside the loop is swallowed and polling continues.
                                    if (requestInfo.response != null)
                                    {
                                        return false;
                                    }
                                    else if (DateTime.Now > endTime)
                                    {
                                        return true;
                                    }
                                    else
                                    {
                                        Thread.Sleep(10);
                                    }
                                }
                                catch { }
                            }
                        }
                        finally
                        {
                            // Envia la señal de que la aplicación respondió en el tiempo indicado.
                            RequestReceivedDone.Set();
                        }
                    });

                    // Espera que entre la señal sea recibida
                    RequestReceivedDone.WaitOne();

                    // Evalua que haya ocurrido primero:
                    if (RequestReceived.Result)
                    {
                        // La aplicación no respondió en los segundos indicados...
                        return new CLS_ServerZeroClient.Response
                        {
                            OK = false
                            , Description = "La aplicación tardó mucho en responder, verifique que siga funcionando correctamente."
                        };
                    }
                    else
                    {
                        // La aplicación respondió en el tiempo indicado...
                        if (requestInfo.response != null)
                        {
                            // Se recibió una respuesta correcta:
                            return requestInfo.response;
                        }
                        else
                        {
                            // No se recibió una respuesta correcta:
                            return new CLS_ServerZeroClient.Response
                            {
                                OK = false,
                                Description = "La aplicación se encuentra en ejecución pero no devolvió una respuesta válida."
                            };
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Covers a missing ClientId or request and any send failure. The error is logged
                // and returned as a failure Response instead of being thrown.
                Funciones.Log($"CLS_SocketServer.SendRequest: {ex.Message}", EventLogEntryType.Error, 0);
                return new CLS_ServerZeroClient.Response
                {
                    OK = false,
                    Description = $"Ocurrió un problema inesperado: {ex.Message}"
                };
            }
            finally
            {
                // Because the entry is removed on every exit, a late reply for this request finds
                // nothing in ClientResponse.
                if (requestInfo != null)
                    StoredRequestsBal.StoredRequestRemove(requestInfo);
            }
        }

        public bool SendResponse(string ClientId, string ClientAlias, CLS_ServerZeroClient.Response response)
        {
            try
            {
                CLS_ConnectedClient ConnClientInfo = ConnectedClientBal.FindClient(ClientId, ClientAlias);
                if ((ConnClientInfo != null) && (ConnClientInfo.ClientSocket != null))
                {
                    // The response is serialized twice: first into the envelope's Data string,
                    // then the envelope itself. This matches how Client_OnReceive unpacks incoming
                    // messages.
                    string jsonMessage = CLS_Json.SerializeObject(
                        new CLS_ServerZeroClient.MessageType()
                        {
                            Type = CLS_ServerZeroClient.eMessageType.Response,
                            Data = CLS_Json.SerializeObject(response)
                        }
                    );
                    ConnClientInfo.Send(jsonMessage);
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                Funciones.Log($"SendResponse: {ex.Message}", EventLogEntryType.Error, 0);
                return false;
            }
        }

        public bool SendRequestToGUI(CLS_ServerZeroClient.Request request)
        {
            try
            {
                // The GUI is located by its fixed id with no alias.
                CLS_ConnectedClient ConnClientInfo = ConnectedClientBal.FindClient("f4511e68-5489-47c4-ba17-c520719d3150", null);
                if ((ConnClientInfo != null) && (ConnClientInfo.ClientSocket != null))
                {
                    string jsonMessage = CLS_Json.SerializeObject(
                        new CLS_ServerZeroClient.MessageType()
                        {
                            Type = CLS_ServerZeroClient.eMessageType.Request,
                            Data = CLS_Json.SerializeObject(request)
                        }
                    );
                    ConnClientInfo.Send(jsonMessage);
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                Funciones.Log($"SendRequestToGUI: {ex.Message}", EventLogEntryType.Error, 0);
                return false;
            }
        }

        public bool SendResponseToGUI(CLS_ServerZeroClient.Response response)
        {
            try
            {
                CLS_ConnectedClient ConnClientInfo = ConnectedClientBal.FindClient("f4511e68-5489-47c4-ba17-c520719d3150", null);
                if ((ConnClientInfo != null) && (ConnClientInfo.ClientSocket != null))
                {
                    string jsonMessage = CLS_Json.SerializeObject(
                        new CLS_ServerZeroClient.MessageType()
                        {
                            Type = CLS_ServerZeroClient.eMessageType.Response,
                            Data = CLS_Json.SerializeObject(response)
                        }
                    );
                    ConnClientInfo.Send(jsonMessage);
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                Funciones.Log($"SendResponseToGUI: {ex.Message}", EventLogEntryType.Error, 0);
                return false;
            }
        }

        public void SendConnectedClientsToGUI()
        {
            try
            {
                // Nothing is sent unless the server is listening, at least one client is connected
                // and the GUI is among them.
                if (Server.Listening && ConnectedClientBal.ThereAreClientsConnected() && GUIIsConnected())
                {
                    List<CLS_Client_Info> connectedClients = ConnectedClientBal.GetConnectedClients();

                    // Marked with the Id CONNECTED_CLIENTS rather than tied to a request.
                    CLS_ServerZeroClient.Response response = new CLS_ServerZeroClient.Response
                    {
                        Id = "CONNECTED_CLIENTS",
                        Data = CLS_Json.SerializeObject(connectedClients)
                    };

                    SendResponseToGUI(response);
                }
            }
            catch (Exception ex)
            {
                Funciones.Log($"SendConnectedClientsToGUI: {ex.Message}", EventLogEntryType.Error, 0);
            }
        }

        public void SendMonitoringStatusToClient(CLS_ConnectedClient ConnClientInfo)
        {
            try
            {
                if (ConnClientInfo != null && ConfigurationBal != null && ConfigurationBal.Configuration != null)
                {
                    CLS_ServerZeroClient.MonitoringStatus monitoringStatus = new CLS_ServerZeroClient.MonitoringStatus();
                    // The flag comes from the stored configuration for this connection's id and
                    // alias, which RegisterApplication has just copied in.
                    monitoringStatus.IsMonitoring = ConfigurationBal.ApplicationIsMonitoring(ConnClientInfo.Id, ConnClientInfo.Alias);

                    CLS_ServerZeroClient.MessageType message = new CLS_ServerZeroClient.MessageType
                    {
                        Type = CLS_ServerZeroClient.eMessageType.MonitoringStatus,
                        Data = CLS_Json.SerializeObject(monitoringStatus)
                    };

                    ConnClientInfo.Send(CLS_Json.SerializeObject(message));
                }
            }
            catch (Exception ex)
            {
                Funciones.Log($"SendMonitoringStatusToClient: {ex.Message}", EventLogEntryType.Error, 0);
            }
        }

        public void SendMonitoringStatusToClient(string ClientId, string ClientAlias, bool IsMonitoring)
        {
            try
            {
                CLS_ConnectedClient ConnClientInfo = ConnectedClientBal.FindClient(ClientId, ClientAlias);
                if (ConnClientInfo != null)
                {
                    CLS_ServerZeroClient.MonitoringStatus monitoringStatus = new CLS_ServerZeroClient.MonitoringStatus();
                    // Unlike the overload above, the caller supplies the flag and the
                    // configuration is not consulted.
                    monitoringStatus.IsMonitoring = IsMonitoring;

                    CLS_ServerZeroClient.MessageType message = new CLS_ServerZeroClient.MessageType
                    {
                        Type = CLS_ServerZeroClient.eMessageType.MonitoringStatus,
                        Data = CLS_Json.SerializeObject(monitoringStatus)
                    };

                    ConnClientInfo.Send(CLS_Json.SerializeObject(message));
                }
            }
            catch (Exception ex)
            {
                Funciones.Log($"SendMonitoringStatusToClient: {ex.Message}", EventLogEntryType.Error, 0);
            }
        }

        public bool GUIIsConnected()
        {
            // True when any registered connection carries the GUI's fixed id.
            return (ConnectedClientBal.FindClient("f4511e68-5489-47c4-ba17-c520719d3150", null) != null);
        }

        public CLS_StoredRequest_Info FindStoredExecuteTaskRequestInfo(string RequestId)
        {
            // Compares ids exactly, whereas ClientRequest matches the same entries ignoring case.
            // Returns null when the list is empty or has no match.
            if ((StoredExecuteTaskRequests != null) && (StoredExecuteTaskRequests.Count > 0))
                return StoredExecuteTaskRequests.Find(x => !string.IsNullOrWhiteSpace(x.requestId) && x.requestId == RequestId);

            return null;
        }

        public void AddStoredExecuteTaskRequestId(string RequestId)
        {
            if (StoredExecuteTaskRequests == null)
                StoredExecuteTaskRequests = new List<CLS_StoredRequest_Info>();

            // Duplicates are not checked, so adding an id twice creates two entries, and removal
            // drops only the first one found.
            StoredExecuteTaskRequests.Add(new CLS_StoredRequest_Info() { requestId = RequestId });
        }

        public void RemoveStoredExecuteTaskRequestId(string RequestId)
        {
            try
            {
                // Failures are swallowed, and removing an unknown id does nothing.
                var storedRequest = FindStoredExecuteTaskRequestInfo(RequestId);
                if (storedRequest != null)
                    StoredExecuteTaskRequests.Remove(storedRequest);
            }
            catch
            {
            }
        }

        public void AnonymousClient_Add(string ClientId)
        {
            try
            {
                // Keeps each id at most once.
                if (!AnonymousClients.Contains(ClientId))
                    AnonymousClients.Add(ClientId);
            }
            catch { }
        }

        public void AnonymousClient_Remove(string ClientId)
        {
            try
            {
                if (AnonymousClients.Contains(ClientId))
                    AnonymousClients.Remove(ClientId);
            }
            catch { }
        }

        // MANEJADORES DE EVENTOS
        private void Server_SocketAccepted(object sender, CLS_Server.SocketAcceptedEventHandler e)
		{
		    try
            {
                // Only sockets that are still connected are wrapped and registered, and their
                // handlers are attached before the client is registered.
                CLS_ConnectedClient client = new CLS_ConnectedClient(e.AcceptedClient);
                if (client.ClientSocket.Connected)
                {
                    client.OnReceive += Client_OnReceive;
                    client.OnDisconnected += Client_OnDisconnected;

                    ConnectedClientBal.ClientAdd(client);
                }
            }
            catch (Exception ex)
            {
                Funciones.Log($"Server_SocketAccepted: {ex.Message}", EventLogEntryType.Error, 0);
            }
		}

        private void Client_OnDisconnected(CLS_ConnectedClient sender)
        {
            try
            {
                // The connection is removed by its SocketId.
                ConnectedClientBal.ClientRemove(sender.SocketId);
            }
            catch (Exception ex)
            {
                Funciones.Log($"Client_OnDisconnected: {ex.Message}", EventLogEntryType.Error, 0);
            }
        }

        private void Client_OnReceive(CLS_ConnectedClient sender, string ReceivedMessage)
        {
            try
            {
                // La información recibida debe ser un mensaje (Tipo de mensaje + Información del mensaje),
                // lo analizo y dependiendo del tipo de mensaje que sea continuo el procesamiento.

                CLS_ServerZeroClient.MessageType messageType = CLS_Json.DeserializeObject(ReceivedMessage, typeof(CLS_ServerZeroClient.MessageType)) as CLS_ServerZeroClient.MessageType;

                // Each message is a MessageType envelope whose Data is itself JSON. Types other
                // than these three, such as MonitoringStatus, are ignored here.
                switch (messageType.Type)
                {
                    case CLS_ServerZeroClient.eMessageType.RegisterApplication:
                        RegisterApplication(sender, messageType.Data);
                        break;
                    case CLS_ServerZeroClient.eMessageType.Request:
                        ClientRequest(sender, messageType.Data);
                        break;
                    case CLS_ServerZeroClient.eMessageType.Response:
                        ClientResponse(sender, messageType.Data);
                        break;
                }
            }
            catch (Exception ex)
            {
                // Messages that do not deserialize end up here and are only logged.
                Funciones.Log($"Client_OnReceive: {ex.Message}", EventLogEntryType.Error, 0);
            }
        }
    }
}
