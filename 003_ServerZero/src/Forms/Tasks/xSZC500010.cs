/*
 * Edits a run-application task. The overrides add a required path, optional argument text and a
 * time limit in minutes to the base's description field, and copy them to and from the task.
 */
using DevExpress.XtraEditors;
using ServerZeroCore.BusinessLayer;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZero.Forms.Tasks
{
    /// <summary>
    /// Task "Ejecutar aplicación": the application (Path), its arguments (Parameters) and the
    /// minutes it may run before it is ended (TimeOut, 0 = no limit).
    /// </summary>
    public class xSZC500010 : xDefaultTaskForm
    {
        protected override eTipoTarea TaskType => eTipoTarea.EJECUTAR_APLICACION;
        private TextEdit PathtextEdit;
        private TextEdit ParameterstextEdit;
        private SpinEdit TimeOutspinEdit;

        public xSZC500010(CLS_Configuration_BAL ConfigurationBal) : base(ConfigurationBal)
        {
            PathtextEdit = AddField("Aplicación (ruta)", new TextEdit());
            ParameterstextEdit = AddField("Parámetros", new TextEdit());
            // 100000 is passed as the field's upper value. 0 remains a valid entry and means no
            // limit.
            TimeOutspinEdit = AddSpinField("Tiempo límite (minutos, 0 = sin límite)", 100000);
        }

        protected override void ShowTaskInfo()
        {
            PathtextEdit.Text = TaskInfo.Path;
            ParameterstextEdit.Text = TaskInfo.Parameters;
            TimeOutspinEdit.Value = TaskInfo.TimeOut;
        }

        protected override void CheckTaskFields()
        {
            Required(PathtextEdit, "Indique la aplicación a ejecutar.");
        }

        protected override void ReadTaskInfo()
        {
            TaskInfo.Path = PathtextEdit.Text.Trim();
            // Empty arguments are allowed and are saved as an empty string after trimming.
            TaskInfo.Parameters = ParameterstextEdit.Text.Trim();
            TaskInfo.TimeOut = (int)TimeOutspinEdit.Value;
        }
    }
}
