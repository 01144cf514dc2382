/*
 * Edits a send-mail task. ShowTaskInfo binds the configuration's mail templates and selects the
 * saved key, CheckTaskFields insists on a template, and ReadTaskInfo stores the chosen Key and the
 * attach flag for the base to save.
 */
using System;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using ServerZeroCore.BusinessLayer;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZero.Forms.Tasks
{
    /// <summary>
    /// Task "Enviar correo": the mail template sent (EmailTemplateKey) and whether the result of
    /// the task list that runs it goes attached (BackgroundApp).
    /// </summary>
    public class SendMailTaskForm : xDefaultTaskForm
    {
        protected override eTipoTarea TaskType => eTipoTarea.ENVIAR_CORREO;
        private ComboBox EmailTemplatecomboBox;
        private CheckEdit BackgroundAppcheckEdit;

        public SendMailTaskForm(CLS_Configuration_BAL ConfigurationBal) : base(ConfigurationBal)
        {
            EmailTemplatecomboBox = AddField("Plantilla de correo", new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
            BackgroundAppcheckEdit = AddField("", new CheckEdit { Text = "Adjuntar el resultado de la lista de tareas" });
        }

        protected override void ShowTaskInfo()
        {
            // The combo lists template subjects, but its SelectedValue is the template Key, and
            // the Key is what ReadTaskInfo stores.
            EmailTemplatecomboBox.DisplayMember = "Subject";
            EmailTemplatecomboBox.ValueMember = "Key";
            EmailTemplatecomboBox.DataSource = new DataView(ConfigurationBal.Configuration.EmailTemplate);
            EmailTemplatecomboBox.SelectedValue = TaskInfo.EmailTemplateKey ?? string.Empty;
            // Binding a DataView selects its first row. A task with no key yet is reset to no
            // selection, so the user must pick a template instead of silently getting the first
            // one.
            if (string.IsNullOrWhiteSpace(TaskInfo.EmailTemplateKey))
                EmailTemplatecomboBox.SelectedIndex = -1;
            BackgroundAppcheckEdit.Checked = TaskInfo.BackgroundApp;
        }

        protected override void CheckTaskFields()
        {
            if (EmailTemplatecomboBox.SelectedValue == null)
            {
                EmailTemplatecomboBox.Focus();
                throw new Exception("Seleccione la plantilla de correo.");
            }
        }

        protected override void ReadTaskInfo()
        {
            // SelectedValue can be converted here because CheckTaskFields rejects a null
            // selection. The key is stored as text.
            TaskInfo.EmailTemplateKey = EmailTemplatecomboBox.SelectedValue.ToString();
            TaskInfo.BackgroundApp = BackgroundAppcheckEdit.Checked;
        }
    }
}
