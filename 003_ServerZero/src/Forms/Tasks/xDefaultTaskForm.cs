using System;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using ServerZero.Global;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZero.Forms.Tasks
{
    /// <summary>
    /// Base of the task editors: holds the task (a new one of the editor's type when none is
    /// given), its description, and saves it through the configuration (insert without Key,
    /// update with Key). Each editor shows, checks and reads the fields its task type uses.
    /// </summary>
    public class xDefaultTaskForm : BaseForms.xDefaultDialogForm
    {
        protected CLS_Configuration_BAL ConfigurationBal;
        public CLS_Task_Info TaskInfo { get; set; }
        protected TextEdit TaskDescriptiontextEdit;
        protected virtual eTipoTarea TaskType => eTipoTarea.NINGUNO;

        public xDefaultTaskForm(CLS_Configuration_BAL ConfigurationBal)
        {
            this.ConfigurationBal = ConfigurationBal;
            Name = GetType().Name;
            FormNamebarStaticItem.Caption = Name;
            Text = Funciones.GetTaskTypesImageComboBoxItem().FirstOrDefault(x => (int)x.Value == (int)TaskType)?.Description ?? "Tarea";
            TaskDescriptiontextEdit = AddField("Descripción", new TextEdit());
            Load += xDefaultTaskForm_Load;
        }

        private void xDefaultTaskForm_Load(object sender, EventArgs e)
        {
            try
            {
                if (TaskInfo == null)
                    TaskInfo = new CLS_Task_Info() { TaskType = TaskType };
                TaskDescriptiontextEdit.Text = TaskInfo.TaskDescription;
                ShowTaskInfo();
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("{0}_Load: {1}", Name, ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Puts the task's fields into the editors.
        /// </summary>
        protected virtual void ShowTaskInfo() { }

        /// <summary>
        /// Throws the message of the first field that is not valid.
        /// </summary>
        protected virtual void CheckTaskFields() { }

        /// <summary>
        /// Copies the editors into the task's fields.
        /// </summary>
        protected virtual void ReadTaskInfo() { }

        protected override void CheckFields()
        {
            Required(TaskDescriptiontextEdit, "Indique la descripción de la tarea.");
            CheckTaskFields();
        }

        protected override void Save()
        {
            TaskInfo.TaskType = TaskType;
            TaskInfo.TaskDescription = TaskDescriptiontextEdit.Text.Trim();
            ReadTaskInfo();
            TaskInfo.Key = string.IsNullOrWhiteSpace(TaskInfo.Key) ? ConfigurationBal.InsertTask(TaskInfo) : ConfigurationBal.UpdateTask(TaskInfo);
        }
    }
}
