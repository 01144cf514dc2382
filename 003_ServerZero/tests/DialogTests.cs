/*
 * Drives the configuration dialogs end to end, each test on a fresh configuration. Each test fills
 * controls found by name and presses buttons by their click handlers' names. It then checks the
 * result either on the open form or through a new CLS_Configuration_BAL on the same path, which
 * proves the change was written and not only held in memory. Dialogs that a click opens are
 * answered by handlers set up before that click. The tests cover the conditional-task dialog,
 * general settings, task add/edit/delete, mail templates and outgoing mail, and scheduling.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using ServerZero.Forms;
using ServerZero.Forms.Tasks;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using Xunit;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZero.Tests
{
    public class DialogTests
    {
        [Fact]
        public void ConditionalTaskDialogSetsTaskAndCondition()
        {
            // The storage path is discarded because this test rereads nothing from disk.
            var bal = UI.NewConfiguration(out _);
            string main = bal.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_EQUIPO_EN_RED, TaskDescription = "Equipo", Server = "localhost" });
            string mail = bal.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.ENVIAR_CORREO, TaskDescription = "Avisar", EmailTemplateKey = "x" });
            // Passing the main task as TaskInfo makes the dialog drop it from dtTasks and describe
            // the conditions for a monitoring task.
            using (var form = new xSZC210010 { ScheduledTaskInfo = new CLS_ScheduledTask_Info { Key = "S1" }, dtTasks = bal.Configuration.Task, TaskInfo = bal.GetEntityTask(main) })
            {
                // Showing the form runs its Load, which creates ConditionalTaskinfo with
                // ScheduledTaskKey S1.
                form.Show();
                var tasks = UI.Get<ComboBox>(form, "TaskcomboBox");
                // The scheduled task itself is not offered as its own conditional task.
                Assert.Equal(1, tasks.Items.Count);
                tasks.SelectedValue = mail;
                var conditions = UI.Get<DevExpress.XtraEditors.RadioGroup>(form, "ConditionradioGroup");
                // Item 2 is ERROR, described in terms of the monitoring task's result.
                Assert.Equal("Cuando el resultado sea: No disponible", conditions.Properties.Items[2].Description);
                conditions.SelectedIndex = 2;
                UI.Click(form, "AceptarsimpleButton_Click");
                Assert.Equal(DialogResult.OK, form.DialogResult);
                Assert.Equal(mail, form.ConditionalTaskinfo.ConditionalTaskKey);
                // Index 2 comes back as ERROR, matching the order in which the dialog adds its
                // conditions.
                Assert.Equal(eTaskStatus.ERROR, form.ConditionalTaskinfo.Condition);
                Assert.Equal("S1", form.ConditionalTaskinfo.ScheduledTaskKey);
            }
        }

        [Fact]
        public void GeneralConfigurationIsSaved()
        {
            // The path is kept so the saved values can be read through a second BAL, independent
            // of the form's.
            var bal = UI.NewConfiguration(out var path);
            using (var form = new GeneralConfigForm(bal))
            {
                form.Show();
                // 4600 and 4601 differ, so a swap between the service and client ports would fail
                // the asserts below.
                UI.Get<NumericUpDown>(form, "ServicePortspinEdit").Value = 4600;
                UI.Text(form, "ClientHostNametextEdit", "127.0.0.1");
                UI.Get<NumericUpDown>(form, "ClientPortspinEdit").Value = 4601;
                UI.Text(form, "ClientAliastextEdit", "Oficina");
                UI.Get<CheckBox>(form, "IsMonitorablecheckEdit").Checked = true;
                // The verbatim string keeps the backslash literal, and the read-back checks it
                // unchanged.
                UI.Text(form, "WinUsertextEdit", @"DOMINIO\usuario");
                UI.Click(form, "AceptarsimpleButton_Click");
                Assert.Equal(DialogResult.OK, form.DialogResult);
            }
            var saved = new CLS_Configuration_BAL(path).GetEntityGeneralConfig();
            Assert.Equal(4600, saved.ServicePort);
            Assert.Equal("127.0.0.1", saved.ClientHostName);
            Assert.Equal(4601, saved.ClientPort);
            Assert.Equal("Oficina", saved.ClientAlias);
            Assert.True(saved.IsMonitorable);
            Assert.Equal(@"DOMINIO\usuario", saved.WinUser);
        }

        [Fact]
        public void TasksAreAddedEditedAndDeletedFromTheTaskList()
        {
            var bal = UI.NewConfiguration(out var path);
            using (var form = new TaskListForm(bal))
            {
                form.Show();
                // Agregar: the type selector, then the editor of the chosen type.
                UI.WhenShown<xSZC120010>(selector =>
                {
                    UI.WhenShown<MonitorHostTaskForm>(editor =>
                    {
                        UI.Text(editor, "TaskDescriptiontextEdit", "Equipo");
                        UI.Text(editor, "ServertextEdit", "localhost");
                        UI.Click(editor, "AceptarsimpleButton_Click");
                    });
                    // Index 6 of the type list is the entry that opens MonitorHostTaskForm, as the
                    // row type asserted below confirms.
                    UI.Get<ListBox>(selector, "TaskTypeslistBox").SelectedIndex = 6;
                    UI.Click(selector, "AceptarsimpleButton_Click");
                });
                // The handlers above run during this click. When it returns, the task is already
                // in the in-memory table.
                UI.Click(form, "AgregarbarButtonItem_ItemClick");
                Assert.Equal(1, bal.Configuration.Task.Rows.Count);
                // The row is kept so its Key can be reused to read the edited task back.
                var row = bal.Configuration.Task[0];
                Assert.Equal((int)eTipoTarea.MONITOREAR_EQUIPO_EN_RED, row.TaskType);
                UI.DoEvents(100);

                // Editar: the editor opens with the selected task.
                UI.Get<DevExpress.XtraGrid.Views.Grid.GridView>(form, "TareasgridView").FocusedRowHandle = 0;
                UI.WhenShown<MonitorHostTaskForm>(editor =>
                {
                    Assert.Equal("localhost", UI.Get<Control>(editor, "ServertextEdit").Text);
                    UI.Text(editor, "ServertextEdit", "127.0.0.1");
                    UI.Click(editor, "AceptarsimpleButton_Click");
                });
                UI.Click(form, "EditarbarButtonItem_ItemClick");
                // Reading through a fresh BAL proves the edit was written to the path.
                Assert.Equal("127.0.0.1", new CLS_Configuration_BAL(path).GetEntityTask(row.Key).Server);

                // Eliminar, after answering Yes.
                UI.AnswerMessageBox(DialogResult.Yes);
                UI.Click(form, "EliminarbarButtonItem_ItemClick");
                Assert.Equal(0, new CLS_Configuration_BAL(path).Configuration.Task.Rows.Count);
            }
        }

        [Fact]
        public void TaskDeletedInTheListOpenedAgainLeavesItsGrid()
        {
            var bal = UI.NewConfiguration(out _);
            foreach (var description in new[] { "Uno", "Dos" })
                bal.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_EQUIPO_EN_RED, TaskDescription = description, Server = "localhost" });
            // MainForm's Tareas opens the list on its one configuration each time and disposes it when closed.
            using (var first = new TaskListForm(bal)) first.Show();
            using (var form = new TaskListForm(bal))
            {
                form.Show();
                var view = UI.Get<DevExpress.XtraGrid.Views.Grid.GridView>(form, "TareasgridView");
                view.FocusedRowHandle = 0;
                UI.AnswerMessageBox(DialogResult.Yes);
                UI.Click(form, "EliminarbarButtonItem_ItemClick");
                // Row 0 was Uno, inserted first. After the delete, the grid holds only Dos.
                Assert.Equal(1, view.DataRowCount);
                Assert.Equal("Dos", view.GetRowCellValue(0, "TaskDescription"));
            }
        }

        [Fact]
        public void TemplatesAndOutgoingMailAreAddedEditedAndDeleted()
        {
            var bal = UI.NewConfiguration(out var path);
            using (var form = new EmailTemplatesForm(bal))
            {
                form.Show();
                UI.WhenShown<MailTemplateForm>(f =>
                {
                    UI.Text(f, "ReceiverstextEdit", "a@b.c");
                    UI.Text(f, "CCtextEdit", "c@d.e");
                    UI.Text(f, "SubjecttextEdit", "Aviso");
                    UI.Text(f, "BodymemoEdit", "<b>Hola</b>");
                    UI.Click(f, "AceptarsimpleButton_Click");
                });
                UI.Click(form, "AgregarbarButtonItem_ItemClick");
                // One row is in memory. CC and Body are then checked through a fresh BAL, with
                // Body keeping its HTML markup.
                Assert.Equal(1, bal.Configuration.EmailTemplate.Rows.Count);
                string key = bal.Configuration.EmailTemplate[0].Key;
                var template = new CLS_Configuration_BAL(path).GetEntityEmailTemplate(key);
                Assert.Equal("c@d.e", template.CC);
                Assert.Equal("<b>Hola</b>", template.Body);
                UI.DoEvents(100);

                UI.Get<DevExpress.XtraGrid.Views.Grid.GridView>(form, "EmailgridView").FocusedRowHandle = 0;
                UI.WhenShown<MailTemplateForm>(f =>
                {
                    // The editor opens on the focused template and shows its Key.
                    Assert.Equal(key, UI.Get<Control>(f, "KeytextEdit").Text);
                    UI.Text(f, "SubjecttextEdit", "Aviso 2");
                    UI.Click(f, "AceptarsimpleButton_Click");
                });
                UI.Click(form, "EditarbarButtonItem_ItemClick");
                Assert.Equal("Aviso 2", new CLS_Configuration_BAL(path).GetEntityEmailTemplate(key).Subject);

                UI.WhenShown<EmailConfigForm>(f =>
                {
                    UI.Text(f, "ServertextEdit", "127.0.0.1");
                    UI.Get<NumericUpDown>(f, "PortspinEdit").Value = 2525;
                    UI.Text(f, "LogintextEdit", "envios");
                    UI.Text(f, "PasswordtextEdit", "clave");
                    UI.Click(f, "AceptarsimpleButton_Click");
                });
                UI.Click(form, "ConfigbarButtonItem_ItemClick");
                // Server, port and password are read back; Login is set but not asserted.
                var mail = new CLS_Configuration_BAL(path).GetEntityEmailConfig();
                Assert.Equal("127.0.0.1", mail.Server);
                Assert.Equal(2525, mail.Port);
                Assert.Equal("clave", mail.Password);

                UI.AnswerMessageBox(DialogResult.Yes);
                UI.Click(form, "EliminarbarButtonItem_ItemClick");
                // Deleting the only template leaves the table empty on disk.
                Assert.Equal(0, new CLS_Configuration_BAL(path).Configuration.EmailTemplate.Rows.Count);
            }
        }

        [Fact]
        public void TaskIsScheduledWithAConditionalTask()
        {
            var bal = UI.NewConfiguration(out var path);
            // host is the full entity, so ScheduleTaskForm receives its Key and type. mail is only
            // a key for the combo.
            var host = bal.GetEntityTask(bal.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_EQUIPO_EN_RED, TaskDescription = "Equipo", Server = "localhost" }));
            string mail = bal.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.ENVIAR_CORREO, TaskDescription = "Avisar", EmailTemplateKey = "x" });
            using (var form = new ScheduleTaskForm(bal) { TaskInfo = host })
            {
                form.Show();
                UI.DoEvents(100);
                // A monitoring task starts as monitoring (item 4).
                Assert.Equal(4, UI.Get<DevExpress.XtraEditors.RadioGroup>(form, "radioGroup1").SelectedIndex);
                UI.WhenShown<xSZC210010>(f =>
                {
                    UI.Get<ComboBox>(f, "TaskcomboBox").SelectedValue = mail;
                    UI.Get<DevExpress.XtraEditors.RadioGroup>(f, "ConditionradioGroup").SelectedIndex = 2;
                    UI.Click(f, "AceptarsimpleButton_Click");
                });
                // Opens the conditional dialog handled above, where index 2 is ERROR.
                UI.Click(form, "AgregarTareaCondsimpleButton_Click");
                UI.Click(form, "AceptarsimpleButton_Click");
                Assert.Equal(DialogResult.OK, form.DialogResult);
                var saved = new CLS_Configuration_BAL(path).GetEntityScheduledTask(form.ScheduledTaskInfo.Key);
                Assert.Equal(host.Key, saved.TaskKey);
                Assert.Equal(ePeriodicidad.MONITOREO, saved.Periodicity);
                // Assert.Single also fails if the condition was stored twice.
                var conditional = Assert.Single(saved.ConditionalTasks);
                Assert.Equal(mail, conditional.ConditionalTaskKey);
                Assert.Equal(eTaskStatus.ERROR, conditional.Condition);
            }
        }

        [Fact]
        public void SubtaskConditionIsAdded_AndDroppedWhenAnotherTaskIsPicked()
        {
            var bal = UI.NewConfiguration(out var path);
            string host = bal.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_EQUIPO_EN_RED, TaskDescription = "Equipo", Server = "localhost" });
            string mail = bal.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.ENVIAR_CORREO, TaskDescription = "Avisar", EmailTemplateKey = "x" });
            // A task list whose only entry is host.
            var list = bal.GetEntityTask(bal.InsertTask(new CLS_Task_Info
            {
                TaskType = eTipoTarea.LISTA_DE_TAREAS, TaskDescription = "Lista",
                TasksList = new System.Collections.Generic.List<CLS_Task_Info.CLS_TaskList_Info> { new CLS_Task_Info.CLS_TaskList_Info { TaskKey = host } }
            }));
            using (var form = new ScheduleTaskForm(bal) { TaskInfo = list })
            {
                form.Show();
                UI.DoEvents(100);
                UI.Get<DevExpress.XtraGrid.Views.Grid.GridView>(form, "TaskgridView").FocusedRowHandle = 0;
                UI.WhenShown<xSZC210010>(f =>
                {
                    UI.Get<ComboBox>(f, "TaskcomboBox").SelectedValue = mail;
                    UI.Get<DevExpress.XtraEditors.RadioGroup>(f, "ConditionradioGroup").SelectedIndex = 2;
                    UI.Click(f, "AceptarsimpleButton_Click");
                });
                // Adds a condition tied to the focused entry instead of the whole schedule. It
                // lands in dtConditionalTasksByTask.
                UI.Click(form, "AgregarTareaCondIndsimpleButton_Click");
                Assert.Equal(1, UI.Get<DataTable>(form, "dtConditionalTasksByTask").Rows.Count);

                // Switching the scheduled task to host and then validating commits the new choice
                // before Aceptar.
                UI.Get<ServerZero.Controls.CTRL_Tasks>(form, "TareasctrL_Tasks").SetSelectedTaskKey(host);
                form.ValidateChildren();
                UI.Click(form, "AceptarsimpleButton_Click");
                var saved = new CLS_Configuration_BAL(path).GetEntityScheduledTask(form.ScheduledTaskInfo.Key);
                Assert.Equal(host, saved.TaskKey);
                // The condition added for the list's entry is not saved once host, a different
                // task, is scheduled.
                Assert.Empty(saved.ConditionalTasks);
            }
        }

        /// <summary>
        /// option is the SelectedIndex of radioGroup1. Indexes 0, 1 and 4 map to the periodicities
        /// checked after saving.
        /// </summary>
        [Theory]
        [InlineData(0, ePeriodicidad.FECHA_ESPECIFICA)]
        [InlineData(1, ePeriodicidad.DIARIO)]
        [InlineData(4, ePeriodicidad.MONITOREO)]
        public void TaskIsScheduledOnceDailyOrMonitoring_AndComesDueAtItsTime(int option, ePeriodicidad periodicity)
        {
            var bal = UI.NewConfiguration(out var path);
            var host = bal.GetEntityTask(bal.InsertTask(new CLS_Task_Info { TaskType = eTipoTarea.MONITOREAR_EQUIPO_EN_RED, TaskDescription = "Equipo", Server = "localhost" }));
            using (var form = new ScheduleTaskForm(bal) { TaskInfo = host })
            {
                form.Show();
                UI.DoEvents(100);
                UI.Get<DevExpress.XtraEditors.RadioGroup>(form, "radioGroup1").SelectedIndex = option;
                // Tomorrow at 09:00 keeps the first run in the future whatever time the test runs.
                UI.Get<DevExpress.XtraEditors.DateEdit>(form, "DatedateEdit").DateTime = DateTime.Today.AddDays(1);
                UI.Get<DevExpress.XtraEditors.TimeEdit>(form, "TimetimeEdit").Time = DateTime.Today.AddHours(9);
                // Monitoring keeps its interval in MonitorTime and the other options use
                // Frequency, so 30 goes to the field the chosen option reads.
                UI.Get<NumericUpDown>(form, option == 4 ? "MonitorTimespinEdit" : "FrequencyspinEdit").Value = 30;
                // Leaving each field validates it, which writes it into the schedule through its binding.
                form.ValidateChildren();
                UI.Click(form, "AceptarsimpleButton_Click");
                Assert.Equal(DialogResult.OK, form.DialogResult);
                var saved = new CLS_Configuration_BAL(path).GetEntityScheduledTask(form.ScheduledTaskInfo.Key);
                Assert.Equal(periodicity, saved.Periodicity);
                if (option == 4)
                    Assert.Equal(30, saved.MonitorTime);
                else
                    Assert.Equal((30, 9), (saved.Frequency, saved.Time.Hour));
                // The execution record that Aceptar resets reads back as never run: not due before its time, due at it.
                var execution = new CLS_Execution_BAL().IsTimeToExecuteTask(saved);
                // The schedule starts tomorrow, so it is not due now and its next run is later
                // than now.
                Assert.False(execution.IsTimeToExecute);
                Assert.True(execution.NextExecution > DateTime.Now);
                if (option == 0)
                    Assert.Equal((DateTime.Today.AddDays(1), DateTime.Today.AddDays(1).AddHours(9)), (saved.Date.Date, execution.NextExecution));
            }
        }
    }
}
