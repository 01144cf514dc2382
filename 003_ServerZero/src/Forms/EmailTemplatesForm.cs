/*
 * Shows the configuration's email templates in a read-only grid bound on load, and sends ribbon
 * commands to dialogs that add, edit or delete a template or set the outgoing mail settings. Each
 * ribbon handler shares the inherited bEnableEvents flag: it clears the flag before its work and
 * restores it in finally, so a handler entered while another is running returns without acting.
 * Edit and delete read the "Key" column of the selected grid row and pass it to the configuration
 * business object, and a double-click on a row runs the edit handler.
 */
using System;
using System.Windows.Forms;
using ServerZero.Global;
using ServerZeroCore.BusinessLayer;

namespace ServerZero.Forms
{
    public partial class EmailTemplatesForm : ServerZero.Forms.BaseForms.xDefaulForm
    {
        /// <summary>
        /// Configuration business object supplied by the caller; it feeds the grid and is passed to
        /// every dialog, so templates and mail settings are read and written through this one
        /// instance.
        /// </summary>
        private CLS_Configuration_BAL ConfigurationBal;

        public EmailTemplatesForm(CLS_Configuration_BAL ConfigurationBal)
        {
            try
            {
                InitializeComponent();
                FormNamebarStaticItem.Caption = this.Name;
                this.ConfigurationBal = ConfigurationBal;
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("EmailTemplatesForm: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                this.Close();
            }
        }

        private void EmailTemplatesForm_Load(object sender, EventArgs e)
        {
            // Binds the shared EmailTemplate table; the designer columns read its Key, Subject and
            // Receivers fields.
            this.EmailgridControl.DataSource = ConfigurationBal.Configuration.EmailTemplate;
        }

        private void AgregarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                // The flag is cleared before the try so that the finally restores it on every exit
                // path, including a thrown exception.
                this.bEnableEvents = false;
                try
                {
                    // Unlike the edit path, no MailTemplateInfo is assigned before the dialog is
                    // shown.
                    using(var frm = new MailTemplateForm(ConfigurationBal))
                        frm.ShowDialog();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("AgregarbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    this.bEnableEvents = true;
                }
            }
        }

        private void EditarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                // The early return below, when no row is selected, still passes through finally,
                // so the flag is restored.
                this.bEnableEvents = false;
                try
                {
                    var row = Funciones.GetSelectedRow(EmailgridView);
                    if (row == null)
                    {
                        MessageBox.Show("No ha seleccionado una plantilla de correo.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return;
                    }

                    using (var frm = new MailTemplateForm(ConfigurationBal))
                    {
                        // The template entity is fetched by the row's Key, not built from the
                        // grid's other columns, and is assigned before ShowDialog so the dialog
                        // has it when it opens.
                        frm.MailTemplateInfo = ConfigurationBal.GetEntityEmailTemplate(row["Key"].ToString());
                        frm.ShowDialog();
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("EditarbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    this.bEnableEvents = true;
                }
            }
        }

        private void EliminarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                try
                {
                    var row = Funciones.GetSelectedRow(EmailgridView);
                    if (row == null)
                    {
                        MessageBox.Show("No ha seleccionado una plantilla de correo.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return;
                    }

                    // DeleteEmailTemplate runs only when the user answers Yes; the prompt shows
                    // the key in angle brackets.
                    if(MessageBox.Show(String.Format("¿Eliminar la plantilla de correo con la clave <{0}>?", row["Key"].ToString()), 
                        "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
                    {

                        ConfigurationBal.DeleteEmailTemplate(row["Key"].ToString());
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("EliminarbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    this.bEnableEvents = true;
                }
            }
        }

        private void ConfigbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                try
                {
                    using (var frm = new EmailConfigForm(ConfigurationBal))
                    {
                        // Every link of the chain is checked, so a missing or empty EmailConfig
                        // table leaves EmailConfigInfo unset and the dialog still opens; when rows
                        // exist, only the first row is used.
                        if (ConfigurationBal != null && ConfigurationBal.Configuration != null && ConfigurationBal.Configuration.EmailConfig != null &&
                            ConfigurationBal.Configuration.EmailConfig.Rows.Count > 0)
                        {
                            // The as cast gives null when the first row is not an EmailConfigRow,
                            // and that null is what GetEntityEmailConfig receives.
                            frm.EmailConfigInfo = ConfigurationBal.GetEntityEmailConfig(ConfigurationBal.Configuration.EmailConfig.Rows[0] as ServerZeroCore.DS_Configuration.EmailConfigRow);
                        }

                        frm.ShowDialog();
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("ConfigbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    this.bEnableEvents = true;
                }
            }
        }

        private void EmailgridView_DoubleClick(object sender, EventArgs e)
        {
            // The wait cursor is set before the try and reset in finally, so it returns to default
            // even when an exception is shown.
            this.Cursor = Cursors.WaitCursor;
            try
            {
                // Only a double-click that lands on a row goes on to edit; PerformClick raises the
                // Edit button's ItemClick, so that handler's flag guard and selection check apply.
                if (Funciones.IsRow(this.EmailgridView))
                {
                    this.EditarbarButtonItem.PerformClick();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("EmailgridView_DoubleClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }
        }
    }
}
