/*
 * Runs most task types of the monitor end to end through CLS_PerformTask_BAL.PerformTask in
 * PROGRAMADO mode, against local servers started by StandIn, SqlServerStandIn or
 * SocketServerFixture. Each of those tests checks two things: the result and bitácora line of the
 * run, and what the server actually received. Tasks are first inserted into a configuration, then
 * run through Perform. Logged then finds each task's own line in today's bitácora by execution key
 * and task key. Global settings that some tests change (the push URL, the statistical service URL)
 * are restored in finally blocks. The last test calls CLS_StatisticalService directly, with no
 * task.
 */
using LORVAVEX.EVRERA.BusinessLayer;
using NPOI.HSSF.UserModel;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using ServerZeroCore.StatisticalService;
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Web.Script.Serialization;
using Xunit;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZeroCore.Tests
{
    /// <summary>
    /// Each task type runs through PerformTask as the monitor runs it (PROGRAMADO, with its schedule and execution record)
    /// against the stand-in of the server it calls.
    /// </summary>
    public class TaskTypesTests
    {
        /// <summary>
        /// Builds what PerformTask needs for one scheduled run: a schedule with a new key and
        /// MONITOREO periodicity, an execution record that points at that schedule and is already
        /// marked as executing, and a fresh CLS_PerformTask_BAL with its own CLS_Execution_BAL. The
        /// task is read back from config by key, so it must be inserted before this is called.
        /// </summary>
        private static CLS_Bitacora_Info Perform(CLS_Configuration_BAL config, string taskKey)
        {
            var schedule = new CLS_ScheduledTask_Info { Key = Guid.NewGuid().ToString(), TaskKey = taskKey, Periodicity = ePeriodicidad.MONITOREO };
            var execution = new CLS_Execution_Info { ScheduledTaskKey = schedule.Key, LastExecution = DateTime.Now, Executing = true };
            var bal = new CLS_PerformTask_BAL(config) { ExecutionBal = new CLS_Execution_BAL() };
            return bal.PerformTask(config.GetEntityTask(taskKey), schedule, execution, eModoEjecucion.PROGRAMADO, null);
        }

        /// <summary>
        /// The bitácora line of that task in that run.
        /// </summary>
        private static CLS_Bitacora_Info Logged(CLS_Bitacora_Info run, string taskKey) =>
            new CLS_Bitacora_BAL().GetBitacora(DateTime.Today).Single(x => x.ExecutionKey == run.ExecutionKey && x.TaskKey == taskKey);

        /// <summary>
        /// Inserts a LISTA_DE_TAREAS task whose TasksList holds the given keys in the given order,
        /// and returns the new task's key. The mail and push tests put the host check ahead of the
        /// task that reports the run's results.
        /// </summary>
        private static string TaskList(CLS_Configuration_BAL config, params string[] keys) => config.InsertTask(new CLS_Task_Info
        {
            TaskType = eTipoTarea.LISTA_DE_TAREAS, TaskDescription = "Lista",
            TasksList = keys.Select(x => new CLS_Task_Info.CLS_TaskList_Info { TaskKey = x }).ToList()
        });

        [Fact]
        public void SendMail_InATaskList_MailsTheTemplateWithTheRunsResultsAttached()
        {
            // The arguments are a plain string, so {port} and {folder} reach StandIn as literal
            // placeholders to fill in. The mail server stores the received message in a directory
            // under smtp.Folder, which the assertions below read.
            using (var smtp = new StandIn("python3", "-m aiosmtpd -n -l 127.0.0.1:{port} -c mail_folder.MailFolder {folder}", Path.Combine(StandIn.Stubs, "MailServer")))
            {
                var config = new CLS_Configuration_BAL(ConfigurationTests.NewConfigPath());
                config.InsertMailConfig(new CLS_EmailConfig_Info { Server = "127.0.0.1", Port = smtp.Port, Login = "serverzero@example.com", Password = "clave" });
                string template = config.InsertEmailTemplate(new CLS_EmailTemplate_Info { Receivers = "soporte@example.com", CC = "jefe@example.com", Subject = "Resultado de tareas", Body = "<h1>Resultado</h1><p>Revise el adjunto.</p>" });
                string host = config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_EQUIPO_EN_RED, TaskDescription = "Local", Server = "127.0.0.1" });
                string mail = config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.ENVIAR_CORREO, TaskDescription = "Correo", EmailTemplateKey = template, BackgroundApp = true });

                var run = Perform(config, TaskList(config, host, mail));
                // Success is read from the mail task's own bitácora line rather than from the
                // list's result; its Message is shown if the assertion fails.
                Assert.True(Logged(run, mail).Success, Logged(run, mail).Message);

                string received = Directory.GetDirectories(smtp.Folder).Single();
                // envelope.txt holds sender, To and CC on separate lines. The mail config's Login
                // is the sender, and the CC recipient is part of the envelope.
                Assert.Equal("serverzero@example.com\nsoporte@example.com\njefe@example.com", File.ReadAllText(Path.Combine(received, "envelope.txt")));
                Assert.Equal("Resultado de tareas", File.ReadAllText(Path.Combine(received, "subject.txt")));
                Assert.Equal("<h1>Resultado</h1><p>Revise el adjunto.</p>", File.ReadAllText(Path.Combine(received, "body.html")).Trim());
                // The attachment is named ResultadoTarea_ plus the host task's key, and it is an
                // Excel 97 workbook, so NPOI's HSSF reads it.
                using (var xls = File.OpenRead(Path.Combine(received, $"ResultadoTarea_{host}.xls")))
                {
                    var sheet = new HSSFWorkbook(xls).GetSheetAt(0);
                    // Row 0 is a header starting with TaskKey; row 1 holds the host task's key in
                    // column 0 and "Sí" in column 5.
                    Assert.Equal(("TaskKey", host, "Sí"), (sheet.GetRow(0).GetCell(0).StringCellValue, sheet.GetRow(1).GetCell(0).StringCellValue, sheet.GetRow(1).GetCell(5).StringCellValue));
                }
            }
        }

        [Fact]
        public void PushNotification_PostsToTheConfiguredAddress_WithThePlayersAndTheRunsTasks()
        {
            // Here the string is interpolated, so {{port}} and {{folder}} escape to the same
            // literal placeholders that the mail test passes unescaped.
            using (var push = new StandIn("python3", $"\"{Path.Combine(StandIn.Stubs, "PushServer", "push_server.py")}\" {{port}} {{folder}}"))
            {
                // PushNotificationsUrl is a process-wide setting. It is saved here and restored in
                // finally, so a failed assertion cannot leave later tests posting to this server's
                // closed port.
                string original = Properties.Settings.Default.PushNotificationsUrl;
                Properties.Settings.Default["PushNotificationsUrl"] = $"http://127.0.0.1:{push.Port}/api/v1/notifications";
                try
                {
                    var config = new CLS_Configuration_BAL(ConfigurationTests.NewConfigPath());
                    string host = config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_EQUIPO_EN_RED, TaskDescription = "Local", Server = "127.0.0.1" });
                    // Message and Title contain quotes and a backslash, which the assertions below
                    // expect back unchanged from the JSON. User holds two player ids separated by
                    // Environment.NewLine.
                    string notify = config.InsertTask(new CLS_Task_Info
                    {
                        TaskType = eTipoTarea.ENVIAR_NOTIFICACION_PUSH, TaskDescription = "Aviso", Authorization = "clave-rest", AppId = "app-1",
                        Message = "Revisión \"nocturna\" terminada", Title = "ServerZero \\ Producción", Description = "Equipos", Parameters = "Alta", Index = 2,
                        User = "jugador-1" + Environment.NewLine + "jugador-2"
                    });

                    var run = Perform(config, TaskList(config, host, notify));
                    Assert.True(Logged(run, notify).Success, Logged(run, notify).Message);

                    // The push server saves each request body as a numbered JSON file; 1.json is
                    // the first request.
                    var received = new JavaScriptSerializer().Deserialize<Dictionary<string, object>>(File.ReadAllText(Path.Combine(push.Folder, "1.json")));
                    var notification = (Dictionary<string, object>)received["notification"];
                    var data = (Dictionary<string, object>)notification["data"];
                    // procesos must hold exactly one entry, the host check; the notification task
                    // itself is not listed.
                    var task = (Dictionary<string, object>)((System.Collections.ArrayList)data["procesos"]).Cast<object>().Single();
                    // The key goes out with a "Basic " prefix, the message under contents.es and
                    // the title under data.titulo.
                    Assert.Equal(("Basic clave-rest", "app-1", "Revisión \"nocturna\" terminada", "ServerZero \\ Producción"), (received["authorization"], notification["app_id"], ((Dictionary<string, object>)notification["contents"])["es"], data["titulo"]));
                    // The two lines of User become the include_player_ids array, in their order.
                    Assert.Equal(new object[] { "jugador-1", "jugador-2" }, ((System.Collections.ArrayList)notification["include_player_ids"]).ToArray());
                    Assert.Equal((host, true), (task["tarea"], task["tareaCorrecta"]));
                }
                finally
                {
                    Properties.Settings.Default["PushNotificationsUrl"] = original;
                }
            }
        }

        [Fact]
        public void NotificationByWebService_IsProcessedByTellMe_AndItsAnswerIsTheMessage()
        {
            using (var tellMe = new StandIn("python3", $"\"{Path.Combine(StandIn.Stubs, "TellMeServer", "tellme_server.py")}\" {{port}} {{folder}}"))
            {
                var config = new CLS_Configuration_BAL(ConfigurationTests.NewConfigPath());
                // Index 4 comes back as the VariableId of the single variable the server received
                // (asserted below).
                string notify = config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.SOLICITUD_DE_NOTIFICACION_POR_WEB_SERVICE, TaskDescription = "TellMe", URL = $"http://127.0.0.1:{tellMe.Port}/TellMe.asmx", Index = 4 });

                // The task runs alone, not in a list, so run itself carries this task's result and
                // message.
                var run = Perform(config, notify);
                Assert.True(run.Success, run.Message);

                var received = new JavaScriptSerializer().Deserialize<Dictionary<string, object>>(File.ReadAllText(Path.Combine(tellMe.Folder, "1.json")));
                var variable = (Dictionary<string, object>)((System.Collections.ArrayList)received["Variables"]).Cast<object>().Single();
                // The returned message embeds the request Id the server got, and the count of 1
                // matches the single variable. The request's Description arrives as SKIP.
                Assert.Equal(($"Solicitud {received["Id"]} procesada: 1 variable(s).", "SKIP", "4"), (run.Message, received["Description"], variable["VariableId"]));
                Assert.Equal(run.Message, Logged(run, notify).Message);
            }
        }

        [Fact]
        public void MonitorDataBase_IsAvailableOnTheServer_AndNotWhereNoServerRuns()
        {
            using (var sql = new SqlServerStandIn())
            {
                var config = new CLS_Configuration_BAL(ConfigurationTests.NewConfigPath());
                string up = config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_BASE_DE_DATOS, TaskDescription = "BD", Server = $"127.0.0.1,{sql.Port}", User = "sa", Password = "x", DataBase = "master" });
                // FreePort gives a port with no server behind it, so the connection for this task
                // cannot succeed.
                string down = config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_BASE_DE_DATOS, TaskDescription = "BD sin servidor", Server = $"127.0.0.1,{StandIn.FreePort()}", User = "sa", Password = "x", DataBase = "master" });

                var available = Perform(config, up);
                // Perform returns normally for the unreachable server too: the failure shows up as
                // Success false, not as an exception.
                var notAvailable = Perform(config, down);
                Assert.True(available.Success, available.Message);
                Assert.False(notAvailable.Success);
                // Both outcomes are checked again on their bitácora lines, each one found through
                // its own run's execution key.
                Assert.Equal((true, false), (Logged(available, up).Success, Logged(notAvailable, down).Success));
            }
        }

        /// <summary>
        /// A folder with two text files of 2 and 3 lines, for the sample plug-in to count.
        /// </summary>
        private static string FilesToCount()
        {
            // A new folder per call keeps files from earlier runs out of the count. With the two
            // files below, the plug-in should report 2 files and 2 + 3 = 5 lines.
            string folder = Path.Combine(Path.GetTempPath(), "szcore-tests", Guid.NewGuid().ToString());
            Directory.CreateDirectory(folder);
            File.WriteAllLines(Path.Combine(folder, "a.txt"), new[] { "uno", "dos" });
            File.WriteAllLines(Path.Combine(folder, "b.txt"), new[] { "uno", "dos", "tres" });
            return folder;
        }

        [Fact]
        public void ExecuteProcess_RunsThePlugIn_AndForwardsItsProgressToTheWindow()
        {
            using (var fixture = new SocketServerFixture())
            {
                // The plug-in's socket client reads the service port from the CONFIG of this folder.
                new CLS_Configuration_BAL().SaveGeneralConfig(new CLS_GeneralConfig_Info { ServicePort = fixture.Server.Port, ClientHostName = "" });
                // Both the response handler and the final assertion lock progress, because
                // responses arrive through the GUI client's event rather than in the test's own
                // flow.
                var progress = new List<string>();
                // Only CLIENT_RESPONSE messages are kept; their Description carries the plug-in's
                // progress text.
                fixture.Connect(SocketServerFixture.GuiId, false, gui => gui.OnResponse += (s, r) => { if (r.Id == "CLIENT_RESPONSE") lock (progress) progress.Add(r.Description); });
                // The plug-in DLL comes from the test output folder, and Parameters passes it the
                // folder to count.
                string process = fixture.Config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.EJECUTAR_PROCESO, TaskDescription = "Plug-in", Path = Path.Combine(StandIn.BaseDir, "SamplePlugin.dll"), Parameters = FilesToCount(), TimeOut = 1 });

                var run = Perform(fixture.Config, process);
                // The message is the DLL's file name followed by the plug-in's own result: 2 files
                // and 5 lines.
                Assert.Equal("DLL ejecutado: SamplePlugin.dll. Resultado: 2 archivo(s), 5 línea(s)", run.Message);
                Assert.True(Logged(run, process).Success);
                // The plug-in's last progress line reached the window with the same counts as the
                // result.
                lock (progress) Assert.Contains("Terminado: 2 archivo(s), 5 línea(s).", progress);
            }
        }

        [Fact]
        public void ExecuteProcess_Remote_IsRunByASecondService_AndItsResultComesBack()
        {
            using (var fixture = new SocketServerFixture())
            {
                // The second service runs from this folder, listens on its own port and connects to the fixture as a monitored client.
                // Its registry is kept in this folder too: killed, it would leave its trial key empty in the machine's registry.
                new CLS_Configuration_BAL().SaveGeneralConfig(new CLS_GeneralConfig_Info { ServicePort = StandIn.FreePort(), ClientHostName = "127.0.0.1", ClientPort = fixture.Server.Port, IsMonitorable = true });
                var service = Process.Start(new ProcessStartInfo("mono", $"\"{Path.Combine(StandIn.BaseDir, "ServerZeroService.exe")}\"") { UseShellExecute = false, RedirectStandardInput = true, Environment = { ["MONO_REGISTRY_PATH"] = Path.Combine(StandIn.BaseDir, "registry") } });
                try
                {
                    // Polls every 100 ms, for up to 60 seconds, until the second service is
                    // registered with the fixture under its fixed client id. If that never
                    // happens, the loop simply ends and the remote run below fails its assertions.
                    var until = DateTime.Now.AddSeconds(60);
                    while (fixture.Server.ConnectedClientBal.FindClient("d2446d26-a181-41bb-a9cf-fc366c723d4f", null) == null && DateTime.Now < until) Thread.Sleep(100);
                    // Same as the local test except for RemoteExecution. With it set, today's
                    // bitácora must also hold a line for this task in REMOTO mode (asserted
                    // below).
                    string process = fixture.Config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.EJECUTAR_PROCESO, TaskDescription = "Plug-in remoto", Path = Path.Combine(StandIn.BaseDir, "SamplePlugin.dll"), Parameters = FilesToCount(), TimeOut = 1, RemoteExecution = true });

                    var run = Perform(fixture.Config, process);
                    Assert.Equal("DLL ejecutado: SamplePlugin.dll. Resultado: 2 archivo(s), 5 línea(s)", run.Message);
                    Assert.Contains(new CLS_Bitacora_BAL().GetBitacora(DateTime.Today), x => x.TaskKey == process && x.ExecutingMode == "REMOTO" && x.Success);
                    Assert.True(Logged(run, process).Success);
                }
                finally
                {
                    // Kill runs even when an assertion failed, and WaitForExit makes sure the
                    // second service is gone before the test returns.
                    service.Kill();
                    service.WaitForExit();
                }
            }
        }

        [Fact]
        public void Statistics_CheckIsSubmitted_AndItsDateIsTheLastVerification()
        {
            using (var statistics = new StandIn("mono", $"\"{Path.Combine(StandIn.BaseDir, "StatisticsServer.exe")}\" {{port}} {{folder}}"))
            {
                // LORVAVEX.EVRERA's own setting StatisticalServiceUrl (My.Settings is internal to it).
                var settings = (ApplicationSettingsBase)typeof(CLS_SupportServiceModel).Assembly.GetType("LORVAVEX.EVRERA.My.MySettings").GetProperty("Default").GetValue(null);
                // The statistical service URL is saved and restored in finally, as with the push
                // URL above.
                object original = settings["StatisticalServiceUrl"];
                settings["StatisticalServiceUrl"] = $"http://127.0.0.1:{statistics.Port}/StatisticalService/Service.svc";
                try
                {
                    var service = new CLS_StatisticalService("usuario", "clave");
                    // A new hash per run means the server has no earlier check for it, so the
                    // first lookup gives DateTime.MinValue.
                    string hash = Guid.NewGuid().ToString("N");
                    var checkDate = new DateTime(2026, 3, 4, 5, 6, 7);
                    Assert.Equal(DateTime.MinValue, service.GetLastProductVerification("ServerZero", hash));

                    // SubmitCheck returns 1. Afterwards the last verification date equals
                    // checkDate exactly, down to the second.
                    Assert.Equal(1, service.SubmitCheck(new CLS_ProductCheck_Info { Hash = hash, Producto = "ServerZero", FechaVerificacion = checkDate, Referencia = "PC-1" }));
                    Assert.Equal(checkDate, service.GetLastProductVerification("ServerZero", hash));
                    // The server appends each check to checks.txt as tab-separated fields that
                    // begin with the product and the hash.
                    Assert.Contains($"ServerZero\t{hash}\t", File.ReadAllText(Path.Combine(statistics.Folder, "checks.txt")));
                }
                finally
                {
                    settings["StatisticalServiceUrl"] = original;
                }
            }
        }
    }
}
