/*
 * Task dialog for a notification request: it shows, checks and reads back the application Id, its
 * alias and the variable Id of the TaskInfo entity.
 */
using DevExpress.XtraEditors;
using ServerZeroCore.BusinessLayer;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZero.Forms.Tasks
{
    /// <summary>
    /// Task "Solicitud de notificación": the connected application (AppId and alias in Title)
    /// asked to process the variable Index.
    /// </summary>
    public class AliasNotificationForm : xDefaultTaskForm
    {
        protected override eTipoTarea TaskType => eTipoTarea.SOLICITUD_DE_NOTIFICACION;
        private TextEdit AppIdtextEdit;
        private TextEdit TitletextEdit;
        private SpinEdit IndexspinEdit;

        public AliasNotificationForm(CLS_Configuration_BAL ConfigurationBal) : base(ConfigurationBal)
        {
            AppIdtextEdit = AddField("Id de la aplicación", new TextEdit());
            TitletextEdit = AddField("Alias de la aplicación", new TextEdit());
            // Capped at int.MaxValue so the cast back to int in ReadTaskInfo cannot overflow; the
            // spin editor allows whole numbers only.
            IndexspinEdit = AddSpinField("Id de la variable", int.MaxValue);
        }

        protected override void ShowTaskInfo()
        {
            AppIdtextEdit.Text = TaskInfo.AppId;
            TitletextEdit.Text = TaskInfo.Title;
            IndexspinEdit.Value = TaskInfo.Index;
        }

        /// <summary>
        /// Only the application Id is required; an empty alias or a variable Id of zero passes.
        /// </summary>
        protected override void CheckTaskFields() => Required(AppIdtextEdit, "Indique el Id de la aplicación.");

        protected override void ReadTaskInfo()
        {
            TaskInfo.AppId = AppIdtextEdit.Text.Trim();
            TaskInfo.Title = TitletextEdit.Text.Trim();
            TaskInfo.Index = (int)IndexspinEdit.Value;
        }
    }
}
