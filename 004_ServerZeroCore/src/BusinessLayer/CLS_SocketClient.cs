/*
 * Connects this service to a ServerZero endpoint as a monitored client and answers the requests
 * that endpoint sends back. The constructor builds one CLS_ServerZeroClient with a fixed identity
 * and subscribes to its connection and request events. Connect then opens the link using HostName,
 * Port and Alias. Client_OnResquest replies to status queries directly and runs task executions on
 * their own thread. ExecuteTask first acknowledges a task with a Response, then reports its
 * outcome as a separate EXECUTE_TASK_RESULT Request that carries the same Id.
 */
using LORVAVEX.EVRERA.BusinessLayer;
using ServerZeroCore.DataLayer;
using ServerZeroCore.EntityObjects;
using ServerZeroCore.Global;
using System;
using System.Diagnostics;
using System.Threading;
using static LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient;

namespace ServerZeroCore.BusinessLayer
{
    public class CLS_SocketClient
    {
        // PROPIEDADES
		public string HostName { get; set; } = string.Empty;
		public int Port { get; set; }
		public string Alias { get; set; }
		public CLS_SocketServer Server { get; set; }
		
		// ATRIBUTOS
		private CLS_ServerZeroClient client;
		/// <summary>
		/// Follows the connection event and Disconnect, and stays false until the first connection
		/// event reports success.
		/// </summary>
		public bool IsConnected { get; private set; }
		
		// CONSTRUCTORES
        public CLS_SocketClient()
        {
            // Alias is read here while the property still holds its default, so the real alias is
            // only applied later in Connect.
            CLS_ServerZeroClient.Client_Info clientInfo = new CLS_ServerZeroClient.Client_Info()
			{
				Id = "d2446d26-a181-41bb-a9cf-fc366c723d4f"
				, Module = Properties.Resources.AssemblyName
				, Name = "ServerZeroService"
				, Description = Properties.Resources.AssemblyDescription
				, Alias = Alias
			};

			client = new CLS_ServerZeroClient(clientInfo);
			// Both handlers are attached once here, so every later call to Connect reuses the same
			// client and the same subscriptions.
			client.OnServerZeroConnection += Client_OnServerZeroConnection;
            client.OnResquest += Client_OnResquest;
		}
		
		// MÉTODOS
		public void Connect()
		{
            // Garantiza que cuando vuelve a intentar la conexión, se asocie el alias correcto
            client.ClientInfo.Alias = Alias;

            // Conecta:
            client.Connect(HostName, Port, 1000);
		}
		
		public void Disconnect()
		{
			client.Disconnect();
			// Set directly rather than waiting for the connection event, so callers see false as
			// soon as Disconnect returns.
			IsConnected = false;
		}

		private void Client_OnServerZeroConnection(CLS_ServerZeroClient.ConnectionStatus e)
		{
			IsConnected = e.IsConnected;

			if (e.IsConnected)
				Funciones.Log("Conectado para monitoreo.", EventLogEntryType.Information, 0);
			else
                Funciones.Log("Desconectado de monitoreo.", EventLogEntryType.Warning, 0);
        }

        private void Client_OnResquest(CLS_ServerZeroClient sender, CLS_ServerZeroClient.Request e)
        {
            try
            {
                // Only GET_MONITORING_STATUS and EXECUTE_TASK do any work; the other request types
                // are accepted and ignored.
                switch (e.ResquestType)
                {
                    case CLS_ServerZeroClient.eRequestType.GET_MONITORING_STATUS:
                        SendStatus(e);
                        break;
                    case CLS_ServerZeroClient.eRequestType.EXECUTE_TASK:
                        switch (e.Description)
                        {
                            case "EXECUTE_TASK":
                                // The task runs on a new thread so this handler returns at once; a
                                // failure on that thread is outside the catch below.
                                new Thread(() =>
                                {
                                    ExecuteTask(e);
                                }).Start();
                                break;
                        }
                        break;
                    case CLS_ServerZeroClient.eRequestType.EXECUTE_TASK_RESULT: break;
                    case CLS_ServerZeroClient.eRequestType.START_MONITORING: break;
                    case CLS_ServerZeroClient.eRequestType.STOP_MONITORING: break;
                    case CLS_ServerZeroClient.eRequestType.GET_EXECUTE_TASKS_LIST: break;
                }
            }
            catch (Exception ex)
            {
                Funciones.Log($"Monitoreo_OnRequest: {ex.Message}", EventLogEntryType.Information, 0);
            }
        }

        private void SendStatus(CLS_ServerZeroClient.Request request)
        {
            CLS_ServerZeroClient.Response response = new CLS_ServerZeroClient.Response(request.Id)
            {
                OK = true
                , Description = "El servicio de ServerZero se encuentra en ejecución"
            };
			client.SendResponse(response);
        }

        private void ExecuteTask(CLS_ServerZeroClient.Request request)
        {
            // Built from the incoming Id so the sender can pair this acknowledgement with its
            // request.
            CLS_ServerZeroClient.Response response = new CLS_ServerZeroClient.Response(request.Id);
            CLS_Task_Info taskInfo = null;

            try
            {
                taskInfo = CLS_Json.DeserializeObject(request.Data, typeof(CLS_Task_Info)) as CLS_Task_Info;
                // A null result or a blank Key is handled like a parse failure, so the
                // acknowledgement carries OK false and this message.
                if ((taskInfo == null) || (string.IsNullOrWhiteSpace(taskInfo.Key))) throw new Exception("No se recibió correctamente la tarea a ejecutar.");

                response.OK = true;
                response.Description = "Tarea recibida.";
            }
            catch (Exception ex)
            {
                response.OK = false;
                response.Description = ex.Message;
            }
            finally
            {
				// The acknowledgement is sent in every case, before the task runs. Execution
				// continues below only when OK is true.
				client.SendResponse(response);
			}

            // Procede:
            if (!response.OK)
                return;

            // The result travels as a new Request, not as a Response. It reuses the original Id
            // and is typed EXECUTE_TASK_RESULT.
            CLS_ServerZeroClient.Request executeTaskResult = new CLS_ServerZeroClient.Request()
            {
                Id = request.Id
                , ResquestType = CLS_ServerZeroClient.eRequestType.EXECUTE_TASK_RESULT
                , Description = "EXECUTE_TASK_RESULT"
            };
            CLS_TaskResult_Info taskResult = new CLS_TaskResult_Info();

            try
            {
				CLS_Execution_Info execution = new CLS_Execution_Info();

				// Ejecución de la tarea:

				CLS_PerformTask_BAL performTask = new CLS_PerformTask_BAL();
				taskInfo.RemoteExecution = false;
				var performTaskResult = performTask.PerformTask(taskInfo, null, execution, Enumeradores.eModoEjecucion.REMOTO, string.Empty);
				
                // Success maps to eTaskStatus.OK and anything else maps to ERROR, and the
                // performer's message is kept either way.
                taskResult.Status = performTaskResult.Success ? Enumeradores.eTaskStatus.OK : Enumeradores.eTaskStatus.ERROR;
                taskResult.Message = performTaskResult.Message;
            }
            catch (Exception ex)
            {
                taskResult.Status = Enumeradores.eTaskStatus.ERROR;
                taskResult.Message = ex.Message;
            }
            finally
            {
				// Sending from finally means a result is reported even when PerformTask throws,
				// with status ERROR and the exception text.
				executeTaskResult.Data = CLS_Json.SerializeObject(taskResult);
				client.SendRequest(executeTaskResult);
			}
        }
    }
}
