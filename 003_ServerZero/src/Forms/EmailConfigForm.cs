/*
 * Dialog that edits one outgoing mail setting held in EmailConfigInfo, which the caller may set
 * before showing it. Load copies the entity into the editors, and CheckFields demands a server and
 * a port above zero. Save copies the editors back and stores the entity through the configuration
 * object. It inserts the entity when it has no Key and updates it otherwise.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;

namespace ServerZero.Forms
{
    /// <summary>
    /// Edits the outgoing mail (SMTP) settings; a new setting is inserted, an existing one updated.
    /// </summary>
    public class EmailConfigForm : BaseForms.xDefaultDialogForm
    {
        private CLS_Configuration_BAL ConfigurationBal;
        public CLS_EmailConfig_Info EmailConfigInfo { get; set; }

        private TextEdit ServertextEdit;
        private SpinEdit PortspinEdit;
        private TextEdit LogintextEdit;
        private TextEdit PasswordtextEdit;
        private CheckEdit EnableSSLcheckEdit;

        public EmailConfigForm(CLS_Configuration_BAL ConfigurationBal)
        {
            Name = "EmailConfigForm";
            Text = "Correo de salida";
            FormNamebarStaticItem.Caption = Name;
            this.ConfigurationBal = ConfigurationBal;
            ServertextEdit = AddField("Servidor SMTP", new TextEdit());
            PortspinEdit = AddSpinField("Puerto", 65535);
            LogintextEdit = AddField("Usuario", new TextEdit());
            PasswordtextEdit = AddField("Contraseña", new TextEdit());
            EnableSSLcheckEdit = AddField("", new CheckEdit { Text = "Usar SSL" });
            PasswordtextEdit.Properties.PasswordChar = '*';
            Load += EmailConfigForm_Load;
        }

        private void EmailConfigForm_Load(object sender, EventArgs e)
        {
            // With no entity given, a new one starts at port 25 and with an empty Key, which makes
            // Save insert it.
            if (EmailConfigInfo == null)
                EmailConfigInfo = new CLS_EmailConfig_Info { Port = 25 };
            ServertextEdit.Text = EmailConfigInfo.Server;
            PortspinEdit.Value = EmailConfigInfo.Port;
            LogintextEdit.Text = EmailConfigInfo.Login;
            PasswordtextEdit.Text = EmailConfigInfo.Password;
            EnableSSLcheckEdit.Checked = EmailConfigInfo.EnableSSL;
        }

        protected override void CheckFields()
        {
            Required(ServertextEdit, "Indique el servidor de correo.");
            // The port must be above zero; the spin editor already caps it at 65535.
            if (PortspinEdit.Value <= 0)
            {
                PortspinEdit.Focus();
                throw new Exception("Indique el puerto del servidor de correo.");
            }
        }

        protected override void Save()
        {
            EmailConfigInfo.Server = ServertextEdit.Text.Trim();
            EmailConfigInfo.Port = (int)PortspinEdit.Value;
            EmailConfigInfo.Login = LogintextEdit.Text.Trim();
            // The password is kept exactly as typed, while the server and user are trimmed.
            EmailConfigInfo.Password = PasswordtextEdit.Text;
            EmailConfigInfo.EnableSSL = EnableSSLcheckEdit.Checked;
            // The key returned by either call is stored back into the entity, so after an insert
            // the caller sees the new setting's key.
            EmailConfigInfo.Key = string.IsNullOrWhiteSpace(EmailConfigInfo.Key) ? ConfigurationBal.InsertMailConfig(EmailConfigInfo) : ConfigurationBal.UpdateMailConfig(EmailConfigInfo);
        }
    }
}
