/*
 * Dialog that loads the service's general settings from the configuration object, lets them be
 * edited and saves them back. Load fetches the stored entity, or builds one with both ports at
 * 3578 when none exists, and fills the editors from it. CheckFields always requires a service port
 * and the Windows user. It requires the remote server and port only when the service is to be
 * monitored by the remote server. Save copies every editor into the same entity and hands it to
 * SaveGeneralConfig.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;

namespace ServerZero.Forms
{
    /// <summary>
    /// Edits the service settings (CLS_GeneralConfig_Info) and saves them in the configuration.
    /// </summary>
    public class GeneralConfigForm : BaseForms.xDefaultDialogForm
    {
        private CLS_Configuration_BAL ConfigurationBal;
        private CLS_GeneralConfig_Info GeneralConfigInfo;

        private SpinEdit ServicePortspinEdit;
        private TextEdit ClientHostNametextEdit;
        private SpinEdit ClientPortspinEdit;
        private TextEdit ClientAliastextEdit;
        private CheckEdit IsMonitorablecheckEdit;
        private TextEdit WinUsertextEdit;

        public GeneralConfigForm(CLS_Configuration_BAL ConfigurationBal)
        {
            Name = "GeneralConfigForm";
            Text = "Configuración general";
            FormNamebarStaticItem.Caption = Name;
            this.ConfigurationBal = ConfigurationBal;
            ServicePortspinEdit = AddSpinField("Puerto del servicio", 65535);
            ClientHostNametextEdit = AddField("Servidor ServerZero remoto", new TextEdit());
            ClientPortspinEdit = AddSpinField("Puerto remoto", 65535);
            ClientAliastextEdit = AddField("Alias", new TextEdit());
            IsMonitorablecheckEdit = AddField("", new CheckEdit { Text = "Monitoreable por el servidor remoto" });
            WinUsertextEdit = AddField("Usuario de Windows (Dominio\\Usuario)", new TextEdit());
            Load += GeneralConfigForm_Load;
        }

        private void GeneralConfigForm_Load(object sender, EventArgs e)
        {
            try
            {
                // A null result means no settings are stored yet, so defaults are used: both the
                // service port and the remote port start at 3578.
                GeneralConfigInfo = ConfigurationBal.GetEntityGeneralConfig() ?? new CLS_GeneralConfig_Info { ServicePort = 3578, ClientPort = 3578 };
                ServicePortspinEdit.Value = GeneralConfigInfo.ServicePort;
                ClientHostNametextEdit.Text = GeneralConfigInfo.ClientHostName;
                ClientPortspinEdit.Value = GeneralConfigInfo.ClientPort;
                ClientAliastextEdit.Text = GeneralConfigInfo.ClientAlias;
                IsMonitorablecheckEdit.Checked = GeneralConfigInfo.IsMonitorable;
                WinUsertextEdit.Text = GeneralConfigInfo.WinUser;
            }
            catch (Exception ex)
            {
                // A failure while loading is shown here, and the dialog stays open with only the
                // editors that were filled before the error.
                MessageBox.Show(string.Format("GeneralConfigForm_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        protected override void CheckFields()
        {
            if (ServicePortspinEdit.Value <= 0)
            {
                ServicePortspinEdit.Focus();
                throw new Exception("Indique el puerto del servicio.");
            }
            // The remote server and port only matter when the service is monitorable. When the box
            // is unchecked they may stay blank or zero.
            if (IsMonitorablecheckEdit.Checked)
            {
                Required(ClientHostNametextEdit, "Indique el servidor ServerZero remoto.");
                if (ClientPortspinEdit.Value <= 0)
                {
                    ClientPortspinEdit.Focus();
                    throw new Exception("Indique el puerto remoto.");
                }
            }
            // Checked last, so a missing service port or remote server is reported and focused
            // before a blank Windows user.
            Required(WinUsertextEdit, "Indique el usuario de Windows que ejecutará las aplicaciones.");
        }

        protected override void Save()
        {
            GeneralConfigInfo.ServicePort = (int)ServicePortspinEdit.Value;
            GeneralConfigInfo.ClientHostName = ClientHostNametextEdit.Text.Trim();
            // Remote values are saved even when monitoring is off, so they are kept for a later
            // change of the check box.
            GeneralConfigInfo.ClientPort = (int)ClientPortspinEdit.Value;
            GeneralConfigInfo.ClientAlias = ClientAliastextEdit.Text.Trim();
            GeneralConfigInfo.IsMonitorable = IsMonitorablecheckEdit.Checked;
            GeneralConfigInfo.WinUser = WinUsertextEdit.Text.Trim();
            ConfigurationBal.SaveGeneralConfig(GeneralConfigInfo);
        }
    }
}
