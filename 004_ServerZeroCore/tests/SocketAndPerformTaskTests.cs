using LORVAVEX.EVRERA.BusinessLayer;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using ServerZeroCore.Global;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Xunit;
using static LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZeroCore.Tests
{
    /// <summary>
    /// A socket server on a free port of 127.0.0.1 with its own configuration, and client applications that connect to it.
    /// </summary>
    public class SocketServerFixture : IDisposable
    {
        /// <summary>
        /// Id under which SocketServerTests connects the client that asks the server for the
        /// connected clients.
        /// </summary>
        public const string GuiId = "f4511e68-5489-47c4-ba17-c520719d3150";
        /// <summary>
        /// A fresh configuration folder per fixture, shared by the server and by the tests that
        /// insert tasks into it.
        /// </summary>
        public readonly CLS_Configuration_BAL Config = new CLS_Configuration_BAL(ConfigurationTests.NewConfigPath());
        public readonly CLS_SocketServer Server;
        /// <summary>
        /// Every client made by Connect, so that Dispose can disconnect them.
        /// </summary>
        private readonly List<CLS_ServerZeroClient> Clients = new List<CLS_ServerZeroClient>();

        public SocketServerFixture()
        {
            // A free port, read back from Server.Port by Connect and by the CLS_SocketClient
            // tests.
            Server = new CLS_SocketServer { Port = StandIn.FreePort(), ConfigurationBal = Config };
            Server.Start();
            // Set in GeneralProperties, the static slot for the running service's socket server;
            // Perform below hands no server to CLS_PerformTask_BAL.
            GeneralProperties.SocketServer = Server;
        }

        /// <summary>
        /// Connects a client and waits until the server has registered it.
        /// </summary>
        public CLS_ServerZeroClient Connect(string id, bool monitorable, Action<CLS_ServerZeroClient> setUp = null)
        {
            // Id is what FindClient looks up; Monitorable is part of the client's info.
            var client = new CLS_ServerZeroClient(new Client_Info { Id = id, Module = "Tests", Name = "App " + id, Monitorable = monitorable });
            // Handlers are attached before Connect, so messages the server sends on registration,
            // such as the monitoring status, are not missed.
            setUp?.Invoke(client);
            client.Connect("127.0.0.1", Server.Port, 1000);
            Clients.Add(client);
            // Registration on the server side can come after Connect returns, so the loop polls
            // every 20 ms for up to 10 seconds, and the assert fails if the client never appears.
            var until = DateTime.Now.AddSeconds(10);
            while (Server.ConnectedClientBal.FindClient(id, null) == null && DateTime.Now < until) System.Threading.Thread.Sleep(20);
            Assert.NotNull(Server.ConnectedClientBal.FindClient(id, null));
            return client;
        }

        public void Dispose()
        {
            // Clients are disconnected before the server stops.
            Clients.ForEach(x => x.Disconnect());
            Server.Stop();
        }
    }

    public class SocketServerTests
    {
        [Fact]
        public void RegisteredApplication_GetsItsMonitoringStatus_AndTheWindowGetsTheConnectedClients()
        {
            using (var fixture = new SocketServerFixture())
            {
                string appId = Guid.NewGuid().ToString();
                string taskKey = fixture.Config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_APLICACION, AppId = appId });
                // With an enabled MONITOREO schedule ApplicationIsMonitoring is true for appId, so
                // the status the app receives should say IsMonitoring = true.
                fixture.Config.SaveScheduledTask(new CLS_ScheduledTask_Info { TaskKey = taskKey, Periodicity = ePeriodicidad.MONITOREO });

                var monitoring = new TaskCompletionSource<bool>();
                fixture.Connect(appId, true, app => app.OnMonitoring += status => monitoring.TrySetResult(status.IsMonitoring));
                // Wait gives false after 10 seconds, so a server that never sends the status fails
                // here instead of hanging.
                Assert.True(monitoring.Task.Wait(10000) && monitoring.Task.Result);

                var connected = new TaskCompletionSource<string>();
                // The list arrives as a response whose Id is CONNECTED_CLIENTS; other responses
                // are ignored.
                var gui = fixture.Connect(SocketServerFixture.GuiId, false, client => client.OnResponse += (s, r) => { if (r.Id == "CONNECTED_CLIENTS") connected.TrySetResult(r.Data); });
                // The request's own Id and type differ from the response Id the handler waits for.
                gui.SendRequest(new Request { Id = "GET_CONNECTED_CLIENTS", ResquestType = eRequestType.GET_MONITORING_STATUS });
                Assert.True(connected.Task.Wait(10000));
                // Data holds JSON for a List<CLS_Client_Info>.
                var clients = CLS_Json.DeserializeObject(connected.Task.Result, typeof(List<CLS_Client_Info>)) as List<CLS_Client_Info>;
                // EndPoint starts with the loopback address the app connected from.
                Assert.Contains(clients, x => x.Id == appId && x.EndPoint.StartsWith("127.0.0.1"));
            }
        }
    }

    /// <summary>
    /// PerformTask as the monitor calls it (PROGRAMADO, with the schedule and its execution record).
    /// </summary>
    public class PerformTaskTests
    {
        /// <summary>
        /// Builds the call as the monitor makes it: a MONITOREO schedule with no retries unless one
        /// is given, a new schedule key when missing, and an execution record marked as executing
        /// and started now. The record and the BAL are returned as well, because PerformTask
        /// updates the record and gathers its log entries in BitacoraListInfo.
        /// </summary>
        private static (CLS_Bitacora_Info result, CLS_Execution_Info execution, CLS_PerformTask_BAL bal) Perform(CLS_Configuration_BAL config, string taskKey, CLS_ScheduledTask_Info schedule = null)
        {
            schedule = schedule ?? new CLS_ScheduledTask_Info { Periodicity = ePeriodicidad.MONITOREO, Retries = 0 };
            schedule.Key = schedule.Key ?? Guid.NewGuid().ToString();
            schedule.TaskKey = taskKey;
            var execution = new CLS_Execution_Info { ScheduledTaskKey = schedule.Key, LastExecution = DateTime.Now, Executing = true };
            var bal = new CLS_PerformTask_BAL(config) { ExecutionBal = new CLS_Execution_BAL() };
            // The task is read back from the configuration by key and run in PROGRAMADO mode.
            return (bal.PerformTask(config.GetEntityTask(taskKey), schedule, execution, eModoEjecucion.PROGRAMADO, null), execution, bal);
        }

        [Fact]
        public void TaskList_OfHostMonitors_RunsEachItemAndCountsTheOcurrence()
        {
            var config = new CLS_Configuration_BAL(ConfigurationTests.NewConfigPath());
            string host = config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_EQUIPO_EN_RED, TaskDescription = "Local", Server = "127.0.0.1" });
            // The same host task appears twice, so the list runs two items.
            string list = config.InsertTask(new CLS_Task_Info
            {
                TaskType = eTipoTarea.LISTA_DE_TAREAS, TaskDescription = "Lista",
                TasksList = new List<CLS_Task_Info.CLS_TaskList_Info> { new CLS_Task_Info.CLS_TaskList_Info { TaskKey = host }, new CLS_Task_Info.CLS_TaskList_Info { TaskKey = host } }
            });

            var (result, execution, bal) = Perform(config, list);
            Assert.True(result.Success, result.Message);
            Assert.Equal((nameof(eTipoTarea.LISTA_DE_TAREAS), nameof(ePeriodicidad.MONITOREO)), (result.TaskType, result.Periodicity));
            // Each item logs under LISTA_DE_TAREAS, and the list's own PROGRAMADO entry comes
            // last.
            Assert.Equal(new[] { "LISTA_DE_TAREAS", "LISTA_DE_TAREAS", "PROGRAMADO" }, bal.BitacoraListInfo.Select(x => x.ExecutingMode));
            // A success counts one occurrence, leaves the attempt at 0 and clears Executing.
            Assert.Equal((1, 0, false), (execution.Ocurrences, execution.CurrentAttempt, execution.Executing));
            // All three entries are saved to today's log under the list's ExecutionKey.
            Assert.Equal(3, new CLS_Bitacora_BAL().GetBitacora(DateTime.Today).Count(x => x.ExecutionKey == result.ExecutionKey));
        }

        [Fact]
        public void FailedTask_CountsAnAttempt_AndRunsItsConditionalTaskOnError()
        {
            var config = new CLS_Configuration_BAL(ConfigurationTests.NewConfigPath());
            // The .invalid top-level domain is reserved and never resolves, so the ping fails.
            string bad = config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_EQUIPO_EN_RED, Server = "no-such-host.invalid" });
            string onError = config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_EQUIPO_EN_RED, Server = "127.0.0.1" });
            var schedule = new CLS_ScheduledTask_Info
            {
                Periodicity = ePeriodicidad.MONITOREO, Retries = 0,
                ConditionalTasks = new List<CLS_ConditionalTask_Info> { new CLS_ConditionalTask_Info { ConditionalTaskKey = onError, Condition = eTaskStatus.ERROR } }
            };

            var (result, execution, bal) = Perform(config, bad, schedule);
            Assert.False(result.Success);
            // With Retries 0 the failure still raises CurrentAttempt to 1.
            Assert.Equal(1, execution.CurrentAttempt);
            Assert.Contains(bal.BitacoraListInfo, x => x.ExecutingMode == "CONDICIONAL" && x.TaskKey == onError && x.Success);
        }

        [Fact]
        public void MonitorHost_WithNoServer_IsNotAvailable()
        {
            var config = new CLS_Configuration_BAL(ConfigurationTests.NewConfigPath());
            var result = Perform(config, config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_EQUIPO_EN_RED, Server = "" })).result;
            // An empty Server gives the ERROR result, whose text for a monitoring type is "No
            // disponible" in GetStatusDescription.
            Assert.Equal((false, "No disponible"), (result.Success, result.Status));
        }

        [Fact]
        public void MonitorApplication_AndNotificationRequest_GoThroughTheSocketServer()
        {
            using (var fixture = new SocketServerFixture())
            {
                string appId = Guid.NewGuid().ToString();
                var received = new List<eRequestType>();
                // The app answers every request OK with its own description and records the
                // request types in order of arrival.
                fixture.Connect(appId, false, app => app.OnResquest += (sender, request) =>
                {
                    received.Add(request.ResquestType);
                    sender.SendResponse(new Response(request.Id) { OK = true, Description = "Aplicación activa" });
                });
                string monitor = fixture.Config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_APLICACION, AppId = appId });
                string notify = fixture.Config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.SOLICITUD_DE_NOTIFICACION, AppId = appId, Index = 3 });

                var monitored = Perform(fixture.Config, monitor).result;
                Assert.True(monitored.Success, monitored.Message);
                // The monitoring result's Message is the Description of the app's response.
                Assert.Equal("Aplicación activa", monitored.Message);
                Assert.True(Perform(fixture.Config, notify).result.Success);
                // The monitoring task sends TEST_CLIENT and the notification request sends
                // PROCESS_VARIABLE, one each, in that order.
                Assert.Equal(new[] { (int)eRequestType.TEST_CLIENT, (int)eRequestType.PROCESS_VARIABLE }, received.Select(x => (int)x));
            }
        }

        [Fact]
        public void ConnectedServiceClient_AnswersTheMonitorProbe_AndRunsARemoteProcessWhoseResultComesBack()
        {
            using (var fixture = new SocketServerFixture())
            {
                // The service's own client, connected to the fixture's server as it would be to a
                // remote ServerZero.
                var remote = new CLS_SocketClient { HostName = "127.0.0.1", Port = fixture.Server.Port, Alias = "" };
                remote.Connect();
                try
                {
                    // Waits up to 10 seconds for that client to register under the id this test
                    // then monitors.
                    var until = DateTime.Now.AddSeconds(10);
                    while (fixture.Server.ConnectedClientBal.FindClient("d2446d26-a181-41bb-a9cf-fc366c723d4f", null) == null && DateTime.Now < until) System.Threading.Thread.Sleep(20);
                    string monitor = fixture.Config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_APLICACION, AppId = "d2446d26-a181-41bb-a9cf-fc366c723d4f" });
                    var monitored = Perform(fixture.Config, monitor).result;
                    // The service client answers the monitoring probe itself, with the
                    // service-running message.
                    Assert.Equal(("Disponible", "El servicio de ServerZero se encuentra en ejecución"), (monitored.Status, monitored.Message));

                    // RemoteExecution sends the process to the connected service, and the DLL path
                    // does not exist.
                    string process = fixture.Config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.EJECUTAR_PROCESO, Path = "/nonexistent/Plugin.dll", Parameters = "x", RemoteExecution = true });

                    var result = Perform(fixture.Config, process).result;
                    // The failure comes back from the remote side with its message.
                    Assert.Equal((false, "El archivo DLL especificado no existe"), (result.Success, result.Message));
                    // The result is also saved in today's log as a REMOTO entry for this task.
                    Assert.Contains(new CLS_Bitacora_BAL().GetBitacora(DateTime.Today), x => x.TaskKey == process && x.ExecutingMode == "REMOTO");
                }
                finally
                {
                    // Disconnected even when an assertion fails.
                    remote.Disconnect();
                }
            }
        }

        [Fact]
        public void RunApplication_GoesThroughTheTray_AndWaitsForTheProgram()
        {
            using (var fixture = new SocketServerFixture())
            {
                // The tray (copied beside this assembly) reads its port from the CONFIG of this folder.
                new CLS_Configuration_BAL().SaveGeneralConfig(new CLS_GeneralConfig_Info { ServicePort = fixture.Server.Port, ClientHostName = "" });
                // Starts the ServerZeroTray.exe copied beside the test assembly; it connects to
                // the port saved just above.
                var tray = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ServerZeroTray.exe")) { UseShellExecute = false });
                try
                {
                    // Waits up to 20 seconds, every 100 ms, for the tray to register under its id.
                    var until = DateTime.Now.AddSeconds(20);
                    while (fixture.Server.ConnectedClientBal.FindClient("6c959444-97b6-4ff5-aed1-c99302e9132e", null) == null && DateTime.Now < until) System.Threading.Thread.Sleep(100);
                    // Runs /bin/sleep with argument 1 through the tray, which lasts about one
                    // second.
                    string run = fixture.Config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.EJECUTAR_APLICACION, Path = "/bin/sleep", Parameters = "1", TimeOut = 1 });

                    var started = DateTime.Now;
                    var result = Perform(fixture.Config, run).result;
                    Assert.True(result.Success, result.Message);
                    // At least one second passed, so PerformTask waited for the program to end
                    // instead of returning once it started.
                    Assert.True(DateTime.Now - started >= TimeSpan.FromSeconds(1));
                }
                finally
                {
                    // The tray is killed even when an assertion fails, so no tray process outlives
                    // the test.
                    tray.Kill();
                }
            }
        }
    }
}
