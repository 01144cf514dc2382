/*
 * Task dialog for monitoring a connected application: it shows, checks and reads back the
 * application Id and alias of the TaskInfo entity.
 */
using DevExpress.XtraEditors;
using ServerZeroCore.BusinessLayer;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZero.Forms.Tasks
{
    /// <summary>
    /// Task "Monitorear aplicación": the connected application asked for its status, by its Id
    /// (AppId) and alias (Title).
    /// </summary>
    public class MonitorApplicationForm : xDefaultTaskForm
    {
        protected override eTipoTarea TaskType => eTipoTarea.MONITOREAR_APLICACION;
        private TextEdit AppIdtextEdit;
        private TextEdit TitletextEdit;

        public MonitorApplicationForm(CLS_Configuration_BAL ConfigurationBal) : base(ConfigurationBal)
        {
            AppIdtextEdit = AddField("Id de la aplicación", new TextEdit());
            TitletextEdit = AddField("Alias de la aplicación", new TextEdit());
        }

        protected override void ShowTaskInfo()
        {
            AppIdtextEdit.Text = TaskInfo.AppId;
            TitletextEdit.Text = TaskInfo.Title;
        }

        /// <summary>
        /// Only the Id is required; the alias may stay blank and is saved trimmed.
        /// </summary>
        protected override void CheckTaskFields() => Required(AppIdtextEdit, "Indique el Id de la aplicación.");

        protected override void ReadTaskInfo()
        {
            TaskInfo.AppId = AppIdtextEdit.Text.Trim();
            TaskInfo.Title = TitletextEdit.Text.Trim();
        }
    }
}
