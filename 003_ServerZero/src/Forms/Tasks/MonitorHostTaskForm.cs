/*
 * Task dialog for monitoring a host on the network. Its one field, the host name or IP address, is
 * shown from, checked and read back to the Server value of the TaskInfo entity.
 */
using DevExpress.XtraEditors;
using ServerZeroCore.BusinessLayer;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZero.Forms.Tasks
{
    /// <summary>
    /// Task "Monitorear equipo en red": the host name or address to check (Server).
    /// </summary>
    public class MonitorHostTaskForm : xDefaultTaskForm
    {
        protected override eTipoTarea TaskType => eTipoTarea.MONITOREAR_EQUIPO_EN_RED;
        private TextEdit ServertextEdit;

        public MonitorHostTaskForm(CLS_Configuration_BAL ConfigurationBal) : base(ConfigurationBal)
        {
            ServertextEdit = AddField("Equipo (nombre o dirección IP)", new TextEdit());
        }

        protected override void ShowTaskInfo() => ServertextEdit.Text = TaskInfo.Server;

        /// <summary>
        /// A blank host is rejected with this message, and the field gets the focus.
        /// </summary>
        protected override void CheckTaskFields() => Required(ServertextEdit, "Indique el equipo a monitorear.");

        protected override void ReadTaskInfo() => TaskInfo.Server = ServertextEdit.Text.Trim();
    }
}
