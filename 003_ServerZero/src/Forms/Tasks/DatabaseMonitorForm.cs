/*
 * Task dialog for monitoring a SQL Server database: it shows, checks and reads back the server,
 * user, password and database name of the TaskInfo entity. The list button asks the server for its
 * databases, using the credentials typed so far. It fills the database combo with the result, so a
 * name can be picked instead of typed.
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
    /// Task "Monitorear base de datos": the SQL Server (Server, User, Password) and the database
    /// whose availability is checked; the server's databases can be listed to pick one.
    /// </summary>
    public class DatabaseMonitorForm : xDefaultTaskForm
    {
        protected override eTipoTarea TaskType => eTipoTarea.MONITOREAR_BASE_DE_DATOS;
        private TextEdit ServertextEdit;
        private TextEdit UsertextEdit;
        private TextEdit PasswordtextEdit;
        private ComboBoxEdit DataBasecomboBoxEdit;
        private SimpleButton DataBasessimpleButton;

        public DatabaseMonitorForm(CLS_Configuration_BAL ConfigurationBal) : base(ConfigurationBal)
        {
            ServertextEdit = AddField("Servidor SQL", new TextEdit());
            UsertextEdit = AddField("Usuario", new TextEdit());
            PasswordtextEdit = AddField("Contraseña", new TextEdit());
            DataBasecomboBoxEdit = AddField("Base de datos", new ComboBoxEdit());
            DataBasessimpleButton = AddField("", new SimpleButton { Text = "Listar bases de datos del servidor" });
            PasswordtextEdit.Properties.PasswordChar = '*';
            DataBasessimpleButton.Click += DataBasessimpleButton_Click;
        }

        private void DataBasessimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                // Blocks a second click while the server is being queried; finally clears the
                // block even after an error.
                bEnableEvents = false;
                try
                {
                    // A blank server throws here, and the catch below shows the message instead of
                    // querying.
                    Required(ServertextEdit, "Indique el servidor SQL.");
                    DataTable DataBases = CLS_SqlConnection_BAL.GetDataBases(ServertextEdit.Text.Trim(), UsertextEdit.Text.Trim(), PasswordtextEdit.Text);
                    // Cleared first so a repeated listing replaces the items instead of adding
                    // duplicates. The first column of each returned row is taken as the database
                    // name.
                    DataBasecomboBoxEdit.Items.Clear();
                    foreach (DataRow Row in DataBases.Rows)
                        DataBasecomboBoxEdit.Items.Add(Row[0].ToString());
                    // The list drops open only when the server returned at least one database.
                    DataBasecomboBoxEdit.DroppedDown = DataBasecomboBoxEdit.Items.Count > 0;
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("DataBasessimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        protected override void ShowTaskInfo()
        {
            ServertextEdit.Text = TaskInfo.Server;
            UsertextEdit.Text = TaskInfo.User;
            PasswordtextEdit.Text = TaskInfo.Password;
            DataBasecomboBoxEdit.Text = TaskInfo.DataBase;
        }

        protected override void CheckTaskFields()
        {
            Required(ServertextEdit, "Indique el servidor SQL.");
            // User and password are not required; only the server and the database must be filled.
            Required(DataBasecomboBoxEdit, "Indique la base de datos.");
        }

        protected override void ReadTaskInfo()
        {
            TaskInfo.Server = ServertextEdit.Text.Trim();
            TaskInfo.User = UsertextEdit.Text.Trim();
            // The password is kept as typed, while the other fields are trimmed.
            TaskInfo.Password = PasswordtextEdit.Text;
            TaskInfo.DataBase = DataBasecomboBoxEdit.Text.Trim();
        }
    }
}
