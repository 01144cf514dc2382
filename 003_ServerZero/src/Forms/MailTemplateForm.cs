/*
 * Dialog that edits one mail template held in MailTemplateInfo, which the caller may set before
 * showing it. Load fills the editors from that entity, or from a fresh empty one when none was
 * given. CheckFields demands receivers and a subject. Save copies the editors back and stores the
 * template through the configuration object, inserting it when it has no Key and updating it
 * otherwise.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;

namespace ServerZero.Forms
{
    /// <summary>
    /// Edits one mail template (receivers, copies, subject and HTML body); the key is given by
    /// the configuration when the template is inserted.
    /// </summary>
    public class MailTemplateForm : BaseForms.xDefaultDialogForm
    {
        private CLS_Configuration_BAL ConfigurationBal;
        public CLS_EmailTemplate_Info MailTemplateInfo { get; set; }

        private TextEdit KeytextEdit;
        private TextEdit ReceiverstextEdit;
        private TextEdit CCtextEdit;
        private TextEdit SubjecttextEdit;
        private MemoEdit BodymemoEdit;

        public MailTemplateForm(CLS_Configuration_BAL ConfigurationBal)
        {
            Name = "MailTemplateForm";
            Text = "Plantilla de correo";
            FormNamebarStaticItem.Caption = Name;
            this.ConfigurationBal = ConfigurationBal;
            KeytextEdit = AddField("Clave", new TextEdit());
            ReceiverstextEdit = AddField("Destinatarios (separados por ;)", new TextEdit());
            CCtextEdit = AddField("Con copia (separados por ;)", new TextEdit());
            SubjecttextEdit = AddField("Asunto", new TextEdit());
            // The body row gets a fixed height of 200 so the multi-line editor has room; the other
            // rows size to their content.
            BodymemoEdit = AddField("Cuerpo (HTML)", new MemoEdit(), 200);
            // The key is only displayed: it comes from the configuration on insert and is never
            // read back from this editor.
            KeytextEdit.Properties.ReadOnly = true;
            // Set after the base constructor has sized the dialog, so this larger size replaces it
            // and leaves room for the HTML body.
            ClientSize = new System.Drawing.Size(600, 480);
            Load += MailTemplateForm_Load;
        }

        private void MailTemplateForm_Load(object sender, EventArgs e)
        {
            if (MailTemplateInfo == null)
                MailTemplateInfo = new CLS_EmailTemplate_Info();
            KeytextEdit.Text = MailTemplateInfo.Key;
            ReceiverstextEdit.Text = MailTemplateInfo.Receivers;
            CCtextEdit.Text = MailTemplateInfo.CC;
            SubjecttextEdit.Text = MailTemplateInfo.Subject;
            BodymemoEdit.Text = MailTemplateInfo.Body;
        }

        protected override void CheckFields()
        {
            Required(ReceiverstextEdit, "Indique los destinatarios.");
            Required(SubjecttextEdit, "Indique el asunto.");
        }

        protected override void Save()
        {
            MailTemplateInfo.Receivers = ReceiverstextEdit.Text.Trim();
            MailTemplateInfo.CC = CCtextEdit.Text.Trim();
            MailTemplateInfo.Subject = SubjecttextEdit.Text.Trim();
            // The HTML body is stored as typed, without trimming; CC may stay empty.
            MailTemplateInfo.Body = BodymemoEdit.Text;
            MailTemplateInfo.Key = string.IsNullOrWhiteSpace(MailTemplateInfo.Key) ? ConfigurationBal.InsertEmailTemplate(MailTemplateInfo) : ConfigurationBal.UpdateEmailTemplate(MailTemplateInfo);
        }
    }
}
