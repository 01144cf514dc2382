/*
 * Round-trip tests of CLS_Configuration_BAL. Each test writes tasks, schedules, mail settings or
 * general settings through one instance and reads them back through a new instance on the same
 * CONFIG folder, so only what reached ServerZeroConfig.xml can pass. Each test gets its own
 * temporary folder from NewConfigPath, so the configurations never mix. Parallel runs are turned
 * off for the whole assembly because the test classes share process-wide state, such as the static
 * GeneralProperties.SocketServer and the log read through CLS_Bitacora_BAL.
 */
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Xunit;
using static ServerZeroCore.Global.Enumeradores;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ServerZeroCore.Tests
{
    /// <summary>
    /// Each test saves through one CLS_Configuration_BAL and reads back through a new one on the same CONFIG folder.
    /// </summary>
    public class ConfigurationTests
    {
        /// <summary>
        /// Gives a new GUID folder on each call and does not create it;
        /// GeneralSettings_DefaultAndRoundTrip shows that a CLS_Configuration_BAL opened on such a
        /// path starts from defaults. The other test classes use it too, for the configurations
        /// they hand to the socket server and to PerformTask.
        /// </summary>
        internal static string NewConfigPath() => Path.Combine(Path.GetTempPath(), "szcore-tests", Guid.NewGuid().ToString(), "CONFIG");

        [Fact]
        public void TasksAndTaskLists_RoundTrip()
        {
            string path = NewConfigPath();
            var config = new CLS_Configuration_BAL(path);
            // InsertTask returns the key of the new task, which the list task and the reads below
            // refer to.
            string dbKey = config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_BASE_DE_DATOS, TaskDescription = "BD", Server = "127.0.0.1", User = "sa", Password = "secreto", DataBase = "master", TimeOut = 5 });
            string hostKey = config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_EQUIPO_EN_RED, TaskDescription = "Host", Server = "127.0.0.1" });
            // The list refers to the two tasks by key and in this order; the read-back below must
            // give the same keys in the same order.
            string listKey = config.InsertTask(new CLS_Task_Info
            {
                TaskType = eTipoTarea.LISTA_DE_TAREAS, TaskDescription = "Lista",
                TasksList = new List<CLS_Task_Info.CLS_TaskList_Info> { new CLS_Task_Info.CLS_TaskList_Info { TaskKey = dbKey }, new CLS_Task_Info.CLS_TaskList_Info { TaskKey = hostKey } }
            });

            // A fresh instance reads the file, so the asserts check what was stored, not what the
            // first instance holds in memory.
            var reread = new CLS_Configuration_BAL(path);
            var db = reread.GetEntityTask(dbKey);
            Assert.Equal(("BD", "sa", "secreto", 5), (db.TaskDescription, db.User, db.Password, db.TimeOut));
            // The raw TaskRow keeps the password in another form than its plain text, while
            // GetEntityTask above gives back "secreto".
            Assert.NotEqual("secreto", reread.Configuration.Task.Cast<DS_Configuration.TaskRow>().Single(x => x.Key == dbKey).Password);
            Assert.Equal(new[] { dbKey, hostKey }, reread.GetEntityTask(listKey).TasksList.Select(x => x.TaskKey));
            // True because both items are monitoring types and neither refers to the list's own
            // key; IsMonitoringTask loads each item through GetEntityTask.
            Assert.True(Global.Funciones.IsMonitoringTask(reread, reread.GetEntityTask(listKey)));

            db.TaskDescription = "BD 2";
            // The update and delete go through the second instance, so the third instance below
            // proves that UpdateTask and DeleteTask save to the file.
            reread.UpdateTask(db);
            Assert.True(reread.DeleteTask(hostKey));
            var third = new CLS_Configuration_BAL(path);
            Assert.Equal("BD 2", third.GetEntityTask(dbKey).TaskDescription);
            // A deleted key gives null, not an exception.
            Assert.Null(third.GetEntityTask(hostKey));

            // While another program holds the file, it is not read as empty, so no save can overwrite it.
            using (File.Open(Path.Combine(path, "ServerZeroConfig.xml"), FileMode.Open, FileAccess.Read, FileShare.None))
                Assert.ThrowsAny<Exception>(() => new CLS_Configuration_BAL(path));
            // Once the lock is released, a new instance still reads the saved description, so the
            // failed open left the file unchanged.
            Assert.Equal("BD 2", new CLS_Configuration_BAL(path).GetEntityTask(dbKey).TaskDescription);
        }

        [Fact]
        public void SchedulesWithConditionalTasks_RoundTrip()
        {
            string path = NewConfigPath();
            var config = new CLS_Configuration_BAL(path);
            string taskKey = config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_EQUIPO_EN_RED, TaskDescription = "Host" });
            string onErrorKey = config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.ENVIAR_CORREO, TaskDescription = "Aviso" });
            // Time carries the same day plus 14.5 hours, i.e. 14:30; Date and Time are stored and
            // compared as separate values.
            var date = new DateTime(2030, 5, 3);
            // SaveScheduledTask returns the key of the new schedule; Retries, RetryTime and the
            // one conditional task, run on ERROR, are stored with it.
            string key = config.SaveScheduledTask(new CLS_ScheduledTask_Info
            {
                TaskKey = taskKey, Periodicity = ePeriodicidad.FECHA_ESPECIFICA, Date = date, Time = date.AddHours(14.5), Retries = 2, RetryTime = 7,
                ConditionalTasks = new List<CLS_ConditionalTask_Info> { new CLS_ConditionalTask_Info { ConditionalTaskKey = onErrorKey, Condition = eTaskStatus.ERROR } }
            });

            var reread = new CLS_Configuration_BAL(path);
            var changes = new List<DS_Configuration.ScheduledTaskRowChangeEvent>();
            // Records each row change in the second instance's ScheduledTask table, to count what
            // DisableScheduledTask touches.
            reread.Configuration.ScheduledTask.ScheduledTaskRowChanged += (s, e) => changes.Add(e);
            var schedule = reread.GetEntityScheduledTask(key);
            // Enabled comes back true though the schedule never set it.
            Assert.Equal((taskKey, ePeriodicidad.FechaEspecifica, date, date.AddHours(14.5), 2, 7, true),
                (schedule.TaskKey, schedule.Periodicity, schedule.Date, schedule.Time, schedule.Retries, schedule.RetryTime, schedule.Enabled));
            Assert.Equal((onErrorKey, eTaskStatus.ERROR), (schedule.ConditionalTasks.Single().ConditionalTaskKey, schedule.ConditionalTasks.Single().Condition));

            Assert.True(reread.DisableScheduledTask(key));
            // Exactly one row change, on this schedule's row.
            Assert.Equal(key, changes.Single().Row.Key);
            // A new instance sees Enabled false, so disabling is saved to the file.
            Assert.False(new CLS_Configuration_BAL(path).GetEntityScheduledTask(key).Enabled);

            schedule.Periodicity = ePeriodicidad.DIARIO;
            // Saving a schedule that already has a key returns that same key, so it updates the
            // schedule instead of adding a second one.
            Assert.Equal(key, reread.SaveScheduledTask(schedule));
            Assert.True(reread.DeleteScheduledTask(key));
            var third = new CLS_Configuration_BAL(path);
            Assert.Null(third.GetEntityScheduledTask(key));
            // Deleting the schedule also leaves no conditional tasks under its key.
            Assert.Empty(third.GetEntityConditionalTaskList(key));
        }

        [Fact]
        public void EmailTemplatesAndSettings_RoundTrip()
        {
            string path = NewConfigPath();
            var config = new CLS_Configuration_BAL(path);
            // Receivers keeps its ';'-separated text as one string; SendMail splits it only when
            // sending.
            string templateKey = config.InsertEmailTemplate(new CLS_EmailTemplate_Info { Receivers = "a@example.com;b@example.com", CC = "c@example.com", Subject = "Resultado", Body = "<b>Hola</b>" });
            config.InsertMailConfig(new CLS_EmailConfig_Info { Server = "127.0.0.1", Port = 2525, Login = "sz@example.com", Password = "clave", EnableSSL = true });

            var reread = new CLS_Configuration_BAL(path);
            var template = reread.GetEntityEmailTemplate(templateKey);
            Assert.Equal(("a@example.com;b@example.com", "c@example.com", "Resultado", "<b>Hola</b>"), (template.Receivers, template.CC, template.Subject, template.Body));
            var mail = reread.GetEntityEmailConfig();
            // The mail password comes back as plain text too, with the port and SSL flag intact.
            Assert.Equal(("127.0.0.1", 2525, "sz@example.com", "clave", true), (mail.Server, mail.Port, mail.Login, mail.Password, mail.EnableSSL));
            // The overload that takes the EmailConfig row gives the same Key as the one without
            // arguments.
            Assert.Equal(mail.Key, reread.GetEntityEmailConfig(reread.Configuration.EmailConfig[0]).Key);

            Assert.True(reread.DeleteEmailTemplate(templateKey));
            Assert.Null(new CLS_Configuration_BAL(path).GetEntityEmailTemplate(templateKey));
        }

        [Fact]
        public void GeneralSettings_DefaultAndRoundTrip()
        {
            string path = NewConfigPath();
            var defaults = new CLS_Configuration_BAL(path).GetEntityGeneralConfig();
            // On a folder with no saved file the general settings default to port 3578 for both
            // service and client, an empty host name and not monitorable.
            Assert.Equal((3578, "", 3578, false), (defaults.ServicePort, defaults.ClientHostName, defaults.ClientPort, defaults.IsMonitorable));

            new CLS_Configuration_BAL(path).SaveGeneralConfig(new CLS_GeneralConfig_Info { ServicePort = 4000, ClientHostName = "127.0.0.1", ClientPort = 4001, IsMonitorable = true, WinUser = "PC\\usuario", ClientAlias = "Sucursal" });
            var saved = new CLS_Configuration_BAL(path).GetEntityGeneralConfig();
            Assert.Equal((4000, "127.0.0.1", 4001, true, "PC\\usuario", "Sucursal"), (saved.ServicePort, saved.ClientHostName, saved.ClientPort, saved.IsMonitorable, saved.WinUser, saved.ClientAlias));
        }

        [Fact]
        public void ApplicationIsMonitoring_OnlyWithAnEnabledSchedule()
        {
            var config = new CLS_Configuration_BAL(NewConfigPath());
            string appId = Guid.NewGuid().ToString();
            string taskKey = config.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_APLICACION, AppId = appId, Title = "Caja 1" });
            // A monitoring task without a schedule does not make the application monitored.
            Assert.False(config.ApplicationIsMonitoring(appId, null));

            // An enabled MONITOREO schedule on the task makes the application monitored.
            string key = config.SaveScheduledTask(new CLS_ScheduledTask_Info { TaskKey = taskKey, Periodicity = ePeriodicidad.MONITOREO });
            Assert.True(config.ApplicationIsMonitoring(appId, "Caja 1"));
            // The title passed must match the task's Title: "Caja 2" does not.
            Assert.False(config.ApplicationIsMonitoring(appId, "Caja 2"));
            config.DisableScheduledTask(key);
            // Disabling the schedule ends the monitoring.
            Assert.False(config.ApplicationIsMonitoring(appId, null));
        }
    }
}
