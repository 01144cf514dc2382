/*
 * Edits a task-list task. The combo offers every configured task except the one being edited.
 * Agregar appends the chosen task's key to the list box and Quitar removes the selected entry.
 * ReadTaskInfo rebuilds TasksList from the list box in display order. The list box holds the list
 * entries themselves and asks the configuration for each description as it draws them.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZero.Forms.Tasks
{
    /// <summary>
    /// Task "Lista de tareas": the tasks it runs, in order (TasksList). A list cannot hold itself.
    /// </summary>
    public class TaskListRunForm : xDefaultTaskForm
    {
        protected override eTipoTarea TaskType => eTipoTarea.LISTA_DE_TAREAS;
        private ComboBox TaskcomboBox;
        private SimpleButton AgregarsimpleButton;
        private SimpleButton QuitarsimpleButton;
        private ListBox TaskslistBox;

        public TaskListRunForm(CLS_Configuration_BAL ConfigurationBal) : base(ConfigurationBal)
        {
            TaskcomboBox = AddField("Tarea", new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
            var Buttons = AddField("", new FlowLayoutPanel { AutoSize = true });
            AgregarsimpleButton = new SimpleButton { Text = "Agregar a la lista", AutoSize = true };
            QuitarsimpleButton = new SimpleButton { Text = "Quitar de la lista", AutoSize = true };
            Buttons.Controls.AddRange(new Control[] { AgregarsimpleButton, QuitarsimpleButton });
            TaskslistBox = AddField("Tareas de la lista", new ListBox { FormattingEnabled = true }, 180);
            // Format is raised only because FormattingEnabled is set above. It lets each entry
            // show its task's current description instead of the object's own text.
            TaskslistBox.Format += TaskslistBox_Format;
            AgregarsimpleButton.Click += AgregarsimpleButton_Click;
            QuitarsimpleButton.Click += QuitarsimpleButton_Click;
            ClientSize = new System.Drawing.Size(480, 440);
        }

        private void TaskslistBox_Format(object sender, ListControlConvertEventArgs e)
        {
            // Looks the task up by key on every format, so a renamed task shows its new
            // description. A task no longer in the configuration shows (Tarea eliminada) instead
            // of failing.
            var Task = ConfigurationBal.GetEntityTask(((CLS_Task_Info.CLS_TaskList_Info)e.ListItem).TaskKey);
            e.Value = Task == null ? "(Tarea eliminada)" : Task.TaskDescription;
        }

        private void AgregarsimpleButton_Click(object sender, EventArgs e)
        {
            if (TaskcomboBox.SelectedValue == null)
            {
                MessageBox.Show("Primero seleccione una tarea.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            // Only the key is kept. There is no duplicate check, so the same task can be added
            // twice and then appears twice in TasksList.
            TaskslistBox.Items.Add(new CLS_Task_Info.CLS_TaskList_Info() { TaskKey = TaskcomboBox.SelectedValue.ToString() });
        }

        private void QuitarsimpleButton_Click(object sender, EventArgs e)
        {
            // With nothing selected, SelectedIndex is -1 and the click does nothing.
            if (TaskslistBox.SelectedIndex >= 0)
                TaskslistBox.Items.RemoveAt(TaskslistBox.SelectedIndex);
        }

        protected override void ShowTaskInfo()
        {
            var Tasks = new DataView(ConfigurationBal.Configuration.Task);
            if (!string.IsNullOrWhiteSpace(TaskInfo.Key))
                Tasks.RowFilter = $"Key <> '{TaskInfo.Key.Replace("'", "''")}'";
            TaskcomboBox.DisplayMember = "TaskDescription";
            TaskcomboBox.ValueMember = "Key";
            TaskcomboBox.DataSource = Tasks;
            // The list is cleared first, so loading the task again does not repeat its entries.
            TaskslistBox.Items.Clear();
            if (TaskInfo.TasksList != null)
                TaskslistBox.Items.AddRange(TaskInfo.TasksList.ToArray());
        }

        protected override void CheckTaskFields()
        {
            if (TaskslistBox.Items.Count <= 0)
            {
                TaskcomboBox.Focus();
                throw new Exception("Agregue al menos una tarea a la lista.");
            }
        }

        protected override void ReadTaskInfo()
        {
            // A fresh list replaces the old one, so what gets saved is exactly the list box's
            // current entries in their current order.
            TaskInfo.TasksList = new List<CLS_Task_Info.CLS_TaskList_Info>();
            foreach (CLS_Task_Info.CLS_TaskList_Info Item in TaskslistBox.Items)
                TaskInfo.TasksList.Add(Item);
        }
    }
}
