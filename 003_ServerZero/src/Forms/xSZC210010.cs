/*
 * Edits one conditional task of a schedule. The caller sets ScheduledTaskInfo, dtTasks, TaskInfo
 * and optionally ConditionalTaskinfo before showing the form. Load builds the condition choices
 * from TaskInfo's type, filters TaskInfo out of the task list and selects the saved values.
 * CheckFields requires both a task and a condition. Save writes them into ConditionalTaskinfo,
 * which the caller reads back as the result.
 */
using System;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using ServerZeroCore.EntityObjects;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZero.Forms
{
    /// <summary>
    /// Conditional task of a schedule: the task that runs after the scheduled task (TaskInfo)
    /// ends, and the result of that task it waits for (NONE = always). A new
    /// CLS_ConditionalTask_Info is created when none is given.
    /// </summary>
    public class xSZC210010 : BaseForms.xDefaultDialogForm
    {
        /// <summary>
        /// Only its Key is used, as the ScheduledTaskKey of a newly created condition.
        /// </summary>
        public CLS_ScheduledTask_Info ScheduledTaskInfo { get; set; }
        /// <summary>
        /// Source of the task combo. Its rows are shown through a DataView, so the filter applied
        /// in Load leaves the table itself unchanged.
        /// </summary>
        public DataTable dtTasks { get; set; }
        public CLS_Task_Info TaskInfo { get; set; }
        public CLS_ConditionalTask_Info ConditionalTaskinfo { get; set; }

        private ComboBox TaskcomboBox;
        private RadioGroup ConditionradioGroup;

        public xSZC210010()
        {
            Name = "xSZC210010";
            Text = "Tarea condicional";
            FormNamebarStaticItem.Caption = Name;
            TaskcomboBox = AddField("Tarea a ejecutar", new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
            ConditionradioGroup = AddField("Condición", new RadioGroup(), 130);
            ClientSize = new System.Drawing.Size(520, 330);
            Load += xSZC210010_Load;
        }

        private void xSZC210010_Load(object sender, EventArgs e)
        {
            try
            {
                // An existing condition keeps its own ScheduledTaskKey. A new one takes the
                // schedule's key, or null when no schedule was given.
                if (ConditionalTaskinfo == null)
                    ConditionalTaskinfo = new CLS_ConditionalTask_Info() { ScheduledTaskKey = ScheduledTaskInfo?.Key };
                // The conditions are described as results of the scheduled task's type.
                eTipoTarea TaskType = TaskInfo == null ? eTipoTarea.NINGUNO : TaskInfo.TaskType;
                // This order fixes each result's SelectedIndex: 0 NONE, 1 OK, 2 ERROR, 3 RETRY_OK,
                // 4 TIME_OUT. The tests rely on index 2 meaning ERROR.
                foreach (eTaskStatus Condition in new[] { eTaskStatus.NONE, eTaskStatus.OK, eTaskStatus.ERROR, eTaskStatus.RETRY_OK, eTaskStatus.TIME_OUT })
                    ConditionradioGroup.Properties.Items.Add(new RadioGroupItem(Condition, ServerZeroCore.Global.Funciones.GetConditionDescription(Condition, TaskType)));
                // Selects the item whose value equals the saved condition.
                ConditionradioGroup.EditValue = ConditionalTaskinfo.Condition;

                // A task cannot be its own conditional task.
                var Tasks = new DataView(dtTasks);
                if (TaskInfo != null && !string.IsNullOrWhiteSpace(TaskInfo.Key))
                    Tasks.RowFilter = $"Key <> '{TaskInfo.Key.Replace("'", "''")}'";
                TaskcomboBox.DisplayMember = "TaskDescription";
                TaskcomboBox.ValueMember = "Key";
                TaskcomboBox.DataSource = Tasks;
                // ?? string.Empty keeps null from being passed to SelectedValue. A blank key then
                // clears the selection explicitly, because binding selects the first row and would
                // otherwise offer a task the user never chose.
                TaskcomboBox.SelectedValue = ConditionalTaskinfo.ConditionalTaskKey ?? string.Empty;
                if (string.IsNullOrWhiteSpace(ConditionalTaskinfo.ConditionalTaskKey))
                    TaskcomboBox.SelectedIndex = -1;
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("xSZC210010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        protected override void CheckFields()
        {
            if (TaskcomboBox.SelectedValue == null)
            {
                TaskcomboBox.Focus();
                throw new Exception("Seleccione la tarea a ejecutar.");
            }
            // SelectedIndex is -1 when EditValue matches none of the five items.
            if (ConditionradioGroup.SelectedIndex < 0)
            {
                ConditionradioGroup.Focus();
                throw new Exception("Seleccione la condición.");
            }
        }

        protected override void Save()
        {
            ConditionalTaskinfo.ConditionalTaskKey = TaskcomboBox.SelectedValue.ToString();
            // EditValue holds the boxed eTaskStatus that the item was created with, so the cast
            // reads it straight back. The object is changed in place, so a caller holding the same
            // instance sees the new values.
            ConditionalTaskinfo.Condition = (eTaskStatus)ConditionradioGroup.EditValue;
        }
    }
}
