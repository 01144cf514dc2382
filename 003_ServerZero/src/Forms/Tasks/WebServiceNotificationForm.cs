/*
 * Edits a web-service notification task. The base shows and saves the description, and these
 * overrides add the service URL, which must not be empty, and the variable id kept in the task's
 * Index.
 */
using DevExpress.XtraEditors;
using ServerZeroCore.BusinessLayer;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZero.Forms.Tasks
{
    /// <summary>
    /// Task "Solicitud de notificación por web service": the service address (URL) that
    /// processes the variable Index.
    /// </summary>
    public class WebServiceNotificationForm : xDefaultTaskForm
    {
        protected override eTipoTarea TaskType => eTipoTarea.SOLICITUD_DE_NOTIFICACION_POR_WEB_SERVICE;
        private TextEdit URLtextEdit;
        private SpinEdit IndexspinEdit;

        public WebServiceNotificationForm(CLS_Configuration_BAL ConfigurationBal) : base(ConfigurationBal)
        {
            URLtextEdit = AddField("URL del web service", new TextEdit());
            IndexspinEdit = AddSpinField("Id de la variable", int.MaxValue);
        }

        protected override void ShowTaskInfo()
        {
            URLtextEdit.Text = TaskInfo.URL;
            // Index is the same task field that the push-notification editor uses for its receiver
            // mode; here it is a plain number.
            IndexspinEdit.Value = TaskInfo.Index;
        }

        protected override void CheckTaskFields() => Required(URLtextEdit, "Indique la URL del web service.");

        protected override void ReadTaskInfo()
        {
            TaskInfo.URL = URLtextEdit.Text.Trim();
            TaskInfo.Index = (int)IndexspinEdit.Value;
        }
    }
}
