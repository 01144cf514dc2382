/*
 * Tests the main window against a CLS_SocketServer started in the test process on a port from
 * StandIn.FreePort. Configure first deletes the CONFIG and TEMP folders, then writes a general
 * configuration and one daily host-monitoring schedule. Each test shows the form, waits until the
 * ribbon's connection indicator reads the expected image index, then runs handlers through
 * UI.Click. It checks the form's tables or reads the configuration back with a new
 * CLS_Configuration_BAL. Dialogs that a handler opens are answered by UI.WhenShown callbacks
 * registered before the click, because the click returns only after the modal dialog closes.
 */
using System;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using DevExpress.XtraBars;
using LORVAVEX.EVRERA.BusinessLayer;
using ServerZero.Forms;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using Xunit;
using static ServerZeroCore.Global.Enumeradores;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ServerZero.Tests
{
    /// <summary>
    /// The main window, constructed directly (behind the licence check), with the service running
    /// in the test on a free local port; its configuration is the CONFIG folder next to the tests.
    /// </summary>
    public class MainFormTests
    {
        /// <summary>A fresh configuration with one daily schedule of a host task; returns the schedule key.</summary>
        static string Configure(int port)
        {
            // Every test deletes and rewrites these folders under the application base directory,
            // so each test starts with no saved configuration, and tests in the assembly must not
            // run in parallel.
            foreach (var dir in new[] { "CONFIG", "TEMP" })
            {
                var path = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, dir);
                if (Directory.Exists(path)) Directory.Delete(path, true);
            }
            var bal = new CLS_Configuration_BAL();
            // Service and client ports are the same number, so the window connects to the server
            // that StartService opens on that port.
            bal.SaveGeneralConfig(new CLS_GeneralConfig_Info { ServicePort = port, ClientPort = port, WinUser = @"DOMINIO\usuario" });
            // InsertTask returns the key of the new task, which becomes the TaskKey of the
            // schedule below.
            string task = bal.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_EQUIPO_EN_RED, TaskDescription = "Equipo", Server = "localhost" });
            // The time is an hour ahead, so the schedule is not due while the test runs; the
            // returned schedule key is what the grid's Key column is later compared with.
            return bal.SaveScheduledTask(new CLS_ScheduledTask_Info { TaskKey = task, Periodicity = ePeriodicidad.DIARIO, Time = DateTime.Now.AddHours(1), Frequency = 60 });
        }

        /// <summary>
        /// Callers stop the server in a finally block, so its port is released even when an
        /// assertion fails.
        /// </summary>
        static CLS_SocketServer StartService(int port)
        {
            var server = new CLS_SocketServer { Port = port, ConfigurationBal = new CLS_Configuration_BAL() };
            server.Start();
            return server;
        }

        /// <summary>
        /// Pumps the message loop in 50 ms steps until the condition holds or the timeout ends
        /// (8000 ms by default). On timeout it returns without error, so callers that need the
        /// condition assert it afterwards.
        /// </summary>
        static void WaitFor(Func<bool> condition, int ms = 8000)
        {
            var end = DateTime.Now.AddMilliseconds(ms);
            while (!condition() && DateTime.Now < end) UI.DoEvents(50);
        }

        /// <summary>
        /// Image index 1 is what the tests expect while a server listens on the configured port;
        /// index 0 is expected when none does.
        /// </summary>
        static int Indicator(MainForm form) => UI.Get<BarButtonItem>(form, "ServiceConnectionbarButtonItem").ImageIndex;

        [Fact]
        public void MainWindowShowsSchedulesAndStartsStopsAndUnprogramsThem()
        {
            int port = StandIn.FreePort();
            string key = Configure(port);
            var service = StartService(port);
            try
            {
                using (var form = new MainForm())
                {
                    form.Show();
                    WaitFor(() => Indicator(form) == 1);
                    Assert.Equal(1, Indicator(form));
                    var rows = UI.Get<DataTable>(form, "dtScheduledTasks");
                    // The wait covers both the row and a non-empty NextExecDate, so the assertions
                    // below never read a half-filled row.
                    WaitFor(() => rows.Rows.Count == 1 && rows.Rows[0]["NextExecDate"].ToString() != "");
                    Assert.Equal(key, rows.Rows[0]["Key"]);
                    Assert.Equal("Diario", rows.Rows[0]["Periodicity"]);
                    // Only the trailing hh:mm:ss is matched, which keeps the check independent of
                    // the culture's date format.
                    Assert.Matches(@"\d\d:\d\d:\d\d$", rows.Rows[0]["NextExecDate"].ToString());

                    // Detener and Iniciar on the selected schedule.
                    UI.Get<DevExpress.XtraGrid.Views.Grid.GridView>(form, "ScheduledTasksgridView").FocusedRowHandle = 0;
                    // The same handler toggles the focused schedule: the first click leaves it
                    // disabled in the saved configuration, and the second enables it again.
                    UI.Click(form, "StartSchedulebarButtonItem_ItemClick");
                    Assert.False(new CLS_Configuration_BAL().GetEntityScheduledTask(key).Enabled);
                    UI.Click(form, "StartSchedulebarButtonItem_ItemClick");
                    Assert.True(new CLS_Configuration_BAL().GetEntityScheduledTask(key).Enabled);

                    // Desprogramar, after answering Yes.
                    UI.AnswerMessageBox(DialogResult.Yes);
                    // The Yes answer was registered before this click, because the confirmation
                    // box is modal and the click would not return until it is answered.
                    UI.Click(form, "UnprogrambarButtonItem_ItemClick");
                    // The schedule is removed from the configuration by the time the click
                    // returns; the grid's table gets up to 2 s to drop its row.
                    Assert.Null(new CLS_Configuration_BAL().GetEntityScheduledTask(key));
                    WaitFor(() => rows.Rows.Count == 0, 2000);
                    Assert.Equal(0, rows.Rows.Count);
                    form.Close();
                }
            }
            finally
            {
                // Stopping here frees the port even when the form or an assertion throws.
                service.Stop();
            }
        }

        [Fact]
        public void ConnectedApplicationsAreListed()
        {
            int port = StandIn.FreePort();
            Configure(port);
            var service = StartService(port);
            // The Name and Alias given here are the values the connected-apps table is filtered by
            // later.
            var app = new CLS_ServerZeroClient(new CLS_ServerZeroClient.Client_Info { Id = "b1a2c3d4-0000-4000-8000-000000000001", Module = "Pruebas", Name = "AppDePrueba", Alias = "Caja" });
            try
            {
                // The application connects, with a timeout argument of 1000, before the main
                // window exists, so the server already knows it when the list is requested.
                app.Connect("127.0.0.1", port, 1000);
                using (var form = new MainForm())
                {
                    form.Show();
                    WaitFor(() => Indicator(form) == 1);
                    int listed = 0;
                    // The answer runs while ConnectedAppsForm is modal, so it can wait for the
                    // table to fill before counting; if the dialog never appears, listed stays 0
                    // and the assertion fails.
                    UI.WhenShown<ConnectedAppsForm>(f =>
                    {
                        WaitFor(() => f.ConnectedApps.Select("Name='AppDePrueba'").Length > 0);
                        listed = f.ConnectedApps.Select("Name='AppDePrueba' AND Alias='Caja'").Length;
                        f.Close();
                    });
                    UI.Click(form, "ConnectedAppsbarButtonItem_ItemClick");
                    // Exactly one row matches both Name and Alias, so the alias sent by the client
                    // reaches the list unchanged.
                    Assert.Equal(1, listed);
                    form.Close();
                }
            }
            finally
            {
                // The client disconnects before the server stops.
                app.Disconnect();
                service.Stop();
            }
        }

        [Fact]
        public void GeneralConfigurationReconnectsWhenThePortChanges()
        {
            // No server is started on the first port, which the configuration names; the server
            // runs on the second.
            int port = StandIn.FreePort(), port2 = StandIn.FreePort();
            Configure(port);
            var service2 = StartService(port2);
            try
            {
                using (var form = new MainForm())
                {
                    form.Show();
                    UI.DoEvents(300);
                    // After 300 ms of message pumping with nothing on the configured port, the
                    // indicator must still read 0.
                    Assert.Equal(0, Indicator(form));
                    UI.WhenShown<GeneralConfigForm>(f =>
                    {
                        // Accepting the new port must both save it and make the main window
                        // reconnect, which the indicator reaching 1 confirms.
                        UI.Get<NumericUpDown>(f, "ServicePortspinEdit").Value = port2;
                        UI.Click(f, "AceptarsimpleButton_Click");
                    });
                    UI.Click(form, "GeneralConfigbarButtonItem_ItemClick");
                    Assert.Equal(port2, new CLS_Configuration_BAL().GetEntityGeneralConfig().ServicePort);
                    WaitFor(() => Indicator(form) == 1);
                    Assert.Equal(1, Indicator(form));
                    form.Close();
                }
            }
            finally
            {
                service2.Stop();
            }
        }

        [Fact]
        public void RegistrarDialogShowsAceptarAndCancelarClearOfTheKey()
        {
            Configure(StandIn.FreePort());
            // The static licence configuration is replaced for this test and restored in finally,
            // since the other tests build MainForm against the same value.
            var config = LicenseCore.GLOBAL.CONFIG;
            LicenseCore.GLOBAL.CONFIG = new LicenseCore.EntityObjects.CLS_LicenseConfig_Info("ServerZero") { License = "L", ProgramCode = "ServerZero", PcMac = "02FC00000001" };
            // The licence services stand-in, which refuses every key, at the port of LicenseCore's service addresses.
            var server = new StandIn("python3", $"\"{Path.Combine(StandIn.Stubs, "LicenseServer", "license_server.py")}\" {{port}}", port: 8731);
            try
            {
                using (var form = new MainForm())
                {
                    form.Show();
                    // The bounds are captured inside the callback while the dialog is open, and
                    // checked after the click has returned.
                    Rectangle key = Rectangle.Empty, accept = Rectangle.Empty, cancel = Rectangle.Empty, panel = Rectangle.Empty;
                    // Registrar opens the registration dialog resized for it (the service has no key for this machine).
                    UI.WhenShown<LicenseCore.WinForms.LicenseRegistrationForm>(f =>
                    {
                        key = f.ValidateLicenseSerialKeyXtraUserControl1.Bounds;
                        accept = f.AcceptSimpleButton.Bounds;
                        cancel = f.CancelSimpleButton.Bounds;
                        // panel is the client area of the buttons' parent, so both buttons must
                        // lie fully inside it and neither may overlap the key control.
                        panel = f.AcceptSimpleButton.Parent.ClientRectangle;
                        f.CancelSimpleButton.PerformClick();
                    });
                    UI.Click(form, "RegisterbarButtonItem_ItemClick");
                    Assert.False(accept.IntersectsWith(key) || cancel.IntersectsWith(key));
                    Assert.True(panel.Contains(accept) && panel.Contains(cancel));
                    // After the dialog is cancelled with no key accepted, the title carries the
                    // DEMO suffix.
                    Assert.Equal("ServerZero(DEMO)", form.Text);
                    form.Close();
                }
            }
            finally
            {
                server.Dispose();
                // Restored even on failure, so later tests see the licence configuration they
                // started with.
                LicenseCore.GLOBAL.CONFIG = config;
            }
        }

        [Fact]
        public void RibbonButtonsOpenTheirWindows()
        {
            // No server is started here; only the windows that the ribbon buttons open are
            // checked.
            string key = Configure(StandIn.FreePort());
            using (var form = new MainForm())
            {
                form.Show();
                UI.DoEvents(200);
                // Focusing row 0 selects the only schedule, giving Reprogramar one to open.
                UI.Get<DevExpress.XtraGrid.Views.Grid.GridView>(form, "ScheduledTasksgridView").FocusedRowHandle = 0;
                bool tasks = false, mail = false, log = false, schedule = false;
                string reprogrammed = null;
                // Each answer is registered just before its click and closes the window it finds,
                // so the click returns and the next window cannot be mistaken for it.
                UI.WhenShown<TaskListForm>(f => { tasks = true; f.Close(); });
                UI.Click(form, "TasksbarButtonItem_ItemClick");
                UI.WhenShown<EmailTemplatesForm>(f => { mail = true; f.Close(); });
                UI.Click(form, "MailConfigbarButtonItem_ItemClick");
                UI.WhenShown<TaskLogForm>(f => { log = true; f.Close(); });
                UI.Click(form, "TasksLogbarButtonItem_ItemClick");
                // Both buttons open ScheduleTaskForm. The filter waits until ScheduledTaskInfo is
                // set. A null Key marks the new schedule from Programar, while Reprogramar must
                // carry the configured schedule's key.
                UI.WhenShown<ScheduleTaskForm>(f => { schedule = f.ScheduledTaskInfo.Key == null; UI.Click(f, "CancelarsimpleButton_Click"); }, f => f.ScheduledTaskInfo != null);
                UI.Click(form, "ScheduleTaskbarButtonItem_ItemClick");
                UI.WhenShown<ScheduleTaskForm>(f => { reprogrammed = f.ScheduledTaskInfo.Key; UI.Click(f, "CancelarsimpleButton_Click"); }, f => f.ScheduledTaskInfo?.Key != null);
                UI.Click(form, "ReprogrambarButtonItem_ItemClick");
                Assert.True(tasks);
                Assert.True(mail);
                Assert.True(log);
                Assert.True(schedule);
                Assert.Equal(key, reprogrammed);
                form.Close();
            }
        }
    }
}
