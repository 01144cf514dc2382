/*
 * Edits a push-notification task on top of the shared task-editor base. The constructor stacks ten
 * labelled editors under the base's description field. ShowTaskInfo copies the task into them when
 * the base loads the form, and CheckTaskFields adds this type's rules after the base's description
 * check. ReadTaskInfo writes the trimmed values back, and the base then inserts or updates the
 * task. Whether a project, a user list or both are demanded depends on the Enviar choice.
 */
using System;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using ServerZeroCore.BusinessLayer;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZero.Forms.Tasks
{
    /// <summary>
    /// Task "Enviar notificación push": the push service keys (Authorization, AppId), the
    /// notification (Title, Message, Description, priority text in Parameters) and its receivers:
    /// by filter (users of the project), by priority (project and Priority) or by user tokens
    /// (Index 0, 1, 2; users one per line in User).
    /// </summary>
    public class PushNotificationTaskForm : xDefaultTaskForm
    {
        /// <summary>
        /// The base constructor reads this property to pick the caption, and the base load and save
        /// use it to stamp the task type. The base constructor makes a virtual call before this
        /// class's fields are set, so the property must stay a constant and never read a field.
        /// </summary>
        protected override eTipoTarea TaskType => eTipoTarea.ENVIAR_NOTIFICACION_PUSH;
        private TextEdit AuthorizationtextEdit;
        private TextEdit AppIdtextEdit;
        private TextEdit TitletextEdit;
        private TextEdit MessagetextEdit;
        private MemoEdit DescriptionmemoEdit;
        private TextEdit ParameterstextEdit;
        /// <summary>
        /// Holds the receiver mode. ShowTaskInfo and ReadTaskInfo use its SelectedIndex, not the
        /// item values, so the items must stay in the 0, 1, 2 order that Index is saved in.
        /// </summary>
        private RadioGroup IndexradioGroup;
        private SpinEdit ProjectIdspinEdit;
        private SpinEdit PriorityspinEdit;
        private MemoEdit UsermemoEdit;

        public PushNotificationTaskForm(CLS_Configuration_BAL ConfigurationBal) : base(ConfigurationBal)
        {
            AuthorizationtextEdit = AddField("Autorización", new TextEdit());
            AppIdtextEdit = AddField("Id de la aplicación", new TextEdit());
            TitletextEdit = AddField("Título", new TextEdit());
            MessagetextEdit = AddField("Mensaje", new TextEdit());
            DescriptionmemoEdit = AddField("Descripción del mensaje", new MemoEdit(), 50);
            ParameterstextEdit = AddField("Prioridad del mensaje", new TextEdit());
            IndexradioGroup = AddField("Enviar", new RadioGroup(), 30);
            ProjectIdspinEdit = AddSpinField("Proyecto", int.MaxValue);
            PriorityspinEdit = AddSpinField("Prioridad de los destinatarios", int.MaxValue);
            UsermemoEdit = AddField("Usuarios (uno por línea)", new MemoEdit(), 60);
            // Three columns place the three modes side by side. They are added in the same 0, 1, 2
            // order as the Index values that ReadTaskInfo stores.
            IndexradioGroup.Properties.Columns = 3;
            IndexradioGroup.Properties.Items.AddRange(new RadioGroupItem[] {
                new RadioGroupItem(0, "Por filtro"), new RadioGroupItem(1, "Por prioridad"), new RadioGroupItem(2, "Por usuario") });
            ClientSize = new System.Drawing.Size(520, 560);
        }

        protected override void ShowTaskInfo()
        {
            AuthorizationtextEdit.Text = TaskInfo.Authorization;
            AppIdtextEdit.Text = TaskInfo.AppId;
            TitletextEdit.Text = TaskInfo.Title;
            MessagetextEdit.Text = TaskInfo.Message;
            DescriptionmemoEdit.Text = TaskInfo.Description;
            ParameterstextEdit.Text = TaskInfo.Parameters;
            // An Index outside 0..2, such as 5 or -1, falls back to mode 0 (Por filtro). The group
            // therefore always opens with a selection.
            IndexradioGroup.SelectedIndex = TaskInfo.Index >= 0 && TaskInfo.Index <= 2 ? TaskInfo.Index : 0;
            ProjectIdspinEdit.Value = TaskInfo.ProjectId;
            PriorityspinEdit.Value = TaskInfo.Priority;
            UsermemoEdit.Text = TaskInfo.User;
        }

        protected override void CheckTaskFields()
        {
            Required(AuthorizationtextEdit, "Indique la autorización del servicio de notificaciones.");
            Required(AppIdtextEdit, "Indique el Id de la aplicación.");
            Required(MessagetextEdit, "Indique el mensaje.");
            // A project is required for modes 0 and 1. For example, Index 1 with project 0 throws
            // here, while Index 2 (by user) skips the check.
            if (IndexradioGroup.SelectedIndex != 2 && ProjectIdspinEdit.Value <= 0)
            {
                ProjectIdspinEdit.Focus();
                throw new Exception("Indique el proyecto.");
            }
            // Users are required for modes 0 and 2, and with Index 1 an empty list passes. Mode 0
            // therefore needs both a project and users.
            if (IndexradioGroup.SelectedIndex != 1)
                Required(UsermemoEdit, "Indique los usuarios.");
        }

        protected override void ReadTaskInfo()
        {
            TaskInfo.Authorization = AuthorizationtextEdit.Text.Trim();
            TaskInfo.AppId = AppIdtextEdit.Text.Trim();
            TaskInfo.Title = TitletextEdit.Text.Trim();
            TaskInfo.Message = MessagetextEdit.Text.Trim();
            TaskInfo.Description = DescriptionmemoEdit.Text.Trim();
            TaskInfo.Parameters = ParameterstextEdit.Text.Trim();
            TaskInfo.Index = IndexradioGroup.SelectedIndex;
            // Project and Priority are saved whatever the mode, so switching the mode later finds
            // them still filled in.
            TaskInfo.ProjectId = (int)ProjectIdspinEdit.Value;
            TaskInfo.Priority = (int)PriorityspinEdit.Value;
            TaskInfo.User = UsermemoEdit.Text.Trim();
        }
    }
}
