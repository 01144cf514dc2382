/*
 * Checks each task editor end to end. SaveAndReload opens TaskListForm on a configuration in a
 * fresh temporary folder and clicks Agregar. It picks the type in the xSZC120010 selector and lets
 * the test's callback fill the editor, then accepts it. A second CLS_Configuration_BAL on the same
 * path reads the task back. The editor's callback is registered inside the selector's and before
 * the selector is accepted, because the editor only appears after that click.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors.Controls;
using ServerZero.Forms;
using ServerZero.Forms.Tasks;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using Xunit;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZero.Tests
{
    /// <summary>
    /// Each task editor, opened as the task list opens it (Agregar, then the type in the type selector): fill it, save it
    /// with Aceptar, read the task back from the saved configuration.
    /// </summary>
    public class TaskEditorTests
    {
        /// <summary>
        /// T is the editor class expected for type. An editor of another class is closed unfilled,
        /// so the method fails at Assert.IsType instead of waiting on a dialog nobody answers.
        /// </summary>
        static CLS_Task_Info SaveAndReload<T>(eTipoTarea type, CLS_Configuration_BAL bal, string path, Action<xDefaultTaskForm> fill) where T : xDefaultTaskForm
        {
            // Set inside the editor callback and checked only after the whole Agregar chain has
            // returned and the list is disposed.
            xDefaultTaskForm opened = null;
            using (var list = new TaskListForm(bal))
            {
                list.Show();
                UI.WhenShown<xSZC120010>(selector =>
                {
                    UI.WhenShown<xDefaultTaskForm>(form =>
                    {
                        opened = form;
                        if (!(form is T)) { form.Close(); return; }
                        // Every type gets the same description, which the reload later checks as
                        // proof that Aceptar saved the task.
                        UI.Text(form, "TaskDescriptiontextEdit", "Tarea de prueba");
                        fill(form);
                        UI.Click(form, "AceptarsimpleButton_Click");
                    });
                    var types = UI.Get<ListBox>(selector, "TaskTypeslistBox");
                    // Items are ImageComboBoxItem entries whose Value is compared as an int with
                    // the enum; Single throws if the type is missing or listed twice.
                    types.SelectedItem = types.Items.Cast<ImageComboBoxItem>().Single(i => (int)i.Value == (int)type);
                    UI.Click(selector, "AceptarsimpleButton_Click");
                });
                // This click returns only after both the selector and the editor have been
                // answered and closed.
                UI.Click(list, "AgregarbarButtonItem_ItemClick");
            }
            Assert.IsType<T>(opened);
            // OK shows that the editor closed as accepted rather than cancelled.
            Assert.Equal(DialogResult.OK, opened.DialogResult);
            // A separate instance on the same path reads the task, so the check does not rest on
            // the instance the list saved through.
            var saved = new CLS_Configuration_BAL(path).GetEntityTask(opened.TaskInfo.Key);
            Assert.Equal("Tarea de prueba", saved.TaskDescription);
            return saved;
        }

        [Fact]
        public void RunApplicationTask()
        {
            // Each test has its own temporary configuration folder, so tasks saved by one test are
            // invisible to the others.
            var bal = UI.NewConfiguration(out var path);
            var task = SaveAndReload<xSZC500010>(eTipoTarea.EJECUTAR_APLICACION, bal, path, f =>
            {
                UI.Text(f, "PathtextEdit", "/usr/bin/env");
                UI.Text(f, "ParameterstextEdit", "-i");
                UI.Text(f, "TimeOutspinEdit", "5"); // typed: a single digit
            });
            Assert.Equal(eTipoTarea.EJECUTAR_APLICACION, task.TaskType);
            Assert.Equal("/usr/bin/env", task.Path);
            Assert.Equal("-i", task.Parameters);
            // The single digit typed as text comes back as the number 5.
            Assert.Equal(5, task.TimeOut);
        }

        [Fact]
        public void TaskListTask()
        {
            var bal = UI.NewConfiguration(out var path);
            // The list task must reference an existing task, so one is inserted through bal before
            // the editor opens.
            string first = bal.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_EQUIPO_EN_RED, TaskDescription = "Equipo", Server = "127.0.0.1" });
            var task = SaveAndReload<TaskListRunForm>(eTipoTarea.LISTA_DE_TAREAS, bal, path, f =>
            {
                UI.Get<ComboBox>(f, "TaskcomboBox").SelectedValue = first;
                // Selecting by key and clicking Agregar adds one entry, so the reload must hold
                // exactly that one, referring to first.
                UI.Click(f, "AgregarsimpleButton_Click");
            });
            Assert.Equal(eTipoTarea.LISTA_DE_TAREAS, task.TaskType);
            Assert.Single(task.TasksList);
            Assert.Equal(first, task.TasksList[0].TaskKey);
        }

        [Fact]
        public void SendMailTask()
        {
            var bal = UI.NewConfiguration(out var path);
            // The template is inserted first, so the editor's combo box can select it by the
            // returned key.
            string template = bal.InsertEmailTemplate(new CLS_EmailTemplate_Info { Receivers = "a@b.c", Subject = "Aviso", Body = "<p>x</p>" });
            var task = SaveAndReload<SendMailTaskForm>(eTipoTarea.ENVIAR_CORREO, bal, path, f =>
            {
                UI.Get<ComboBox>(f, "EmailTemplatecomboBox").SelectedValue = template;
                UI.Get<CheckBox>(f, "BackgroundAppcheckEdit").Checked = true;
            });
            Assert.Equal(eTipoTarea.ENVIAR_CORREO, task.TaskType);
            Assert.Equal(template, task.EmailTemplateKey);
            Assert.True(task.BackgroundApp);
        }

        [Fact]
        public void PushNotificationTask()
        {
            var bal = UI.NewConfiguration(out var path);
            var task = SaveAndReload<PushNotificationTaskForm>(eTipoTarea.ENVIAR_NOTIFICACION_PUSH, bal, path, f =>
            {
                UI.Text(f, "AuthorizationtextEdit", "Basic abc");
                UI.Text(f, "AppIdtextEdit", "app-1");
                UI.Text(f, "TitletextEdit", "Título");
                UI.Text(f, "MessagetextEdit", "Hola");
                // The radio group's selected position, 2, is what comes back as Index.
                UI.Get<DevExpress.XtraEditors.RadioGroup>(f, "IndexradioGroup").SelectedIndex = 2;
                UI.Text(f, "UsermemoEdit", "token1\r\ntoken2");
            });
            Assert.Equal(eTipoTarea.ENVIAR_NOTIFICACION_PUSH, task.TaskType);
            Assert.Equal("Basic abc", task.Authorization);
            Assert.Equal("app-1", task.AppId);
            Assert.Equal("Hola", task.Message);
            Assert.Equal(2, task.Index);
            // The tokens keep their CR LF separator through save and reload.
            Assert.Equal("token1\r\ntoken2", task.User);
        }

        [Fact]
        public void MonitorApplicationTask()
        {
            var bal = UI.NewConfiguration(out var path);
            var task = SaveAndReload<MonitorApplicationForm>(eTipoTarea.MONITOREAR_APLICACION, bal, path, f =>
            {
                UI.Text(f, "AppIdtextEdit", "app-2");
                UI.Text(f, "TitletextEdit", "Caja");
            });
            Assert.Equal(eTipoTarea.MONITOREAR_APLICACION, task.TaskType);
            Assert.Equal("app-2", task.AppId);
            Assert.Equal("Caja", task.Title);
        }

        [Fact]
        public void DatabaseMonitorTask()
        {
            var bal = UI.NewConfiguration(out var path);
            var task = SaveAndReload<DatabaseMonitorForm>(eTipoTarea.MONITOREAR_BASE_DE_DATOS, bal, path, f =>
            {
                UI.Text(f, "ServertextEdit", "127.0.0.1");
                UI.Text(f, "UsertextEdit", "sa");
                UI.Text(f, "PasswordtextEdit", "secreto");
                UI.Text(f, "DataBasecomboBoxEdit", "master");
            });
            Assert.Equal(eTipoTarea.MONITOREAR_BASE_DE_DATOS, task.TaskType);
            Assert.Equal("127.0.0.1", task.Server);
            Assert.Equal("sa", task.User);
            Assert.Equal("secreto", task.Password);
            Assert.Equal("master", task.DataBase);
        }

        [Fact]
        public void MonitorHostTask()
        {
            var bal = UI.NewConfiguration(out var path);
            var task = SaveAndReload<MonitorHostTaskForm>(eTipoTarea.MONITOREAR_EQUIPO_EN_RED, bal, path, f => UI.Text(f, "ServertextEdit", "localhost"));
            Assert.Equal(eTipoTarea.MONITOREAR_EQUIPO_EN_RED, task.TaskType);
            Assert.Equal("localhost", task.Server);
        }

        [Fact]
        public void ExecuteProcessTask()
        {
            var bal = UI.NewConfiguration(out var path);
            var task = SaveAndReload<ExecuteProcessForm>(eTipoTarea.EJECUTAR_PROCESO, bal, path, f =>
            {
                UI.Text(f, "PathtextEdit", "/opt/proc/Proceso.dll");
                // Parameters are stored verbatim, including the & tokens.
                UI.Text(f, "ParameterstextEdit", "&USR &PASS CIERRE");
                UI.Get<NumericUpDown>(f, "TimeOutspinEdit").Value = 3;
                UI.Get<CheckBox>(f, "KillOnTimeOutcheckEdit").Checked = true;
            });
            Assert.Equal(eTipoTarea.EJECUTAR_PROCESO, task.TaskType);
            Assert.Equal("/opt/proc/Proceso.dll", task.Path);
            Assert.Equal("&USR &PASS CIERRE", task.Parameters);
            Assert.Equal(3, task.TimeOut);
            Assert.True(task.KillOnTimeOut);
            // RemoteExecution is left untouched and must read back false.
            Assert.False(task.RemoteExecution);
        }

        [Fact]
        public void AliasNotificationTask()
        {
            var bal = UI.NewConfiguration(out var path);
            var task = SaveAndReload<AliasNotificationForm>(eTipoTarea.SOLICITUD_DE_NOTIFICACION, bal, path, f =>
            {
                UI.Text(f, "AppIdtextEdit", "app-3");
                UI.Text(f, "TitletextEdit", "Sucursal");
                // Here the index comes from a NumericUpDown rather than a radio group.
                UI.Get<NumericUpDown>(f, "IndexspinEdit").Value = 42;
            });
            Assert.Equal(eTipoTarea.SOLICITUD_DE_NOTIFICACION, task.TaskType);
            Assert.Equal("app-3", task.AppId);
            Assert.Equal("Sucursal", task.Title);
            Assert.Equal(42, task.Index);
        }

        [Fact]
        public void WebServiceNotificationTask()
        {
            var bal = UI.NewConfiguration(out var path);
            var task = SaveAndReload<WebServiceNotificationForm>(eTipoTarea.SOLICITUD_DE_NOTIFICACION_POR_WEB_SERVICE, bal, path, f =>
            {
                UI.Text(f, "URLtextEdit", "http://127.0.0.1:8080/notify");
                UI.Get<NumericUpDown>(f, "IndexspinEdit").Value = 7;
            });
            Assert.Equal(eTipoTarea.SOLICITUD_DE_NOTIFICACION_POR_WEB_SERVICE, task.TaskType);
            Assert.Equal("http://127.0.0.1:8080/notify", task.URL);
            Assert.Equal(7, task.Index);
        }
    }
}
