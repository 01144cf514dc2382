/*
 * Task dialog for running a process: it shows, checks and reads back the path, DLL name,
 * parameters, time limit and the two run options of the TaskInfo entity. The parameter button
 * collects the parameters of every process task already in the configuration and removes
 * duplicates. It offers the result in ParameterSelectionForm, and the choice replaces the
 * Parameters text only when that form closes with OK.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using ServerZeroCore.BusinessLayer;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZero.Forms.Tasks
{
    /// <summary>
    /// Task "Ejecutar proceso": the process library (Path, or the DLL named in Title in its
    /// folder), the option it runs (Parameters), the time limit and whether the process is ended
    /// on time out or run by the remote client. The parameter can be picked among the ones the
    /// other process tasks already use (ParameterSelectionForm).
    /// </summary>
    public class ExecuteProcessForm : xDefaultTaskForm
    {
        protected override eTipoTarea TaskType => eTipoTarea.EJECUTAR_PROCESO;
        private TextEdit PathtextEdit;
        private TextEdit TitletextEdit;
        private TextEdit ParameterstextEdit;
        private SimpleButton ParameterssimpleButton;
        private SpinEdit TimeOutspinEdit;
        private CheckEdit KillOnTimeOutcheckEdit;
        private CheckEdit RemoteExecutioncheckEdit;

        public ExecuteProcessForm(CLS_Configuration_BAL ConfigurationBal) : base(ConfigurationBal)
        {
            PathtextEdit = AddField("Proceso (ruta)", new TextEdit());
            TitletextEdit = AddField("Archivo DLL (opcional)", new TextEdit());
            ParameterstextEdit = AddField("Parámetros", new TextEdit());
            ParameterssimpleButton = AddField("", new SimpleButton { Text = "Seleccionar parámetro..." });
            // The caption gives 0 as no limit; values go up to 100000 minutes.
            TimeOutspinEdit = AddSpinField("Tiempo límite (minutos, 0 = sin límite)", 100000);
            KillOnTimeOutcheckEdit = AddField("", new CheckEdit { Text = "Terminar el proceso al agotarse el tiempo" });
            RemoteExecutioncheckEdit = AddField("", new CheckEdit { Text = "Ejecutar en el equipo remoto" });
            ParameterssimpleButton.Click += ParameterssimpleButton_Click;
            // Taller than the base size so the seven rows fit.
            ClientSize = new System.Drawing.Size(480, 400);
        }

        private void ParameterssimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                // Guards against a second click while the list is being built or the selection
                // dialog is open; reset in finally.
                bEnableEvents = false;
                try
                {
                    DataTable Parameters = new DataTable();
                    Parameters.Columns.Add("Parameter", typeof(string));
                    Parameters.Columns.Add("Description", typeof(string));
                    foreach (ServerZeroCore.DS_Configuration.TaskRow Row in ConfigurationBal.Configuration.Task.Rows)
                    {
                        // Only process tasks with a non-blank Parameters value are offered.
                        if (Row.TaskType != (int)eTipoTarea.EJECUTAR_PROCESO || Row.IsParametersNull() || string.IsNullOrWhiteSpace(Row.Parameters))
                            continue;
                        // A leading "&USR &PASS " (11 characters) is cut off, so "&USR &PASS /x"
                        // is offered as "/x".
                        string Parameter = Row.Parameters.StartsWith("&USR &PASS ") ? Row.Parameters.Substring(11) : Row.Parameters;
                        // A parameter already in the list is skipped, so it keeps the description
                        // of the first task that used it. For example, "/x" used by two tasks
                        // appears only once.
                        if (!Parameters.Rows.Cast<DataRow>().Any(x => x["Parameter"].ToString() == Parameter))
                            Parameters.Rows.Add(Parameter, Row.TaskDescription);
                    }
                    using (var frm = new ParameterSelectionForm() { dtParameters = Parameters })
                    {
                        // Cancel leaves the typed parameters as they were.
                        if (frm.ShowDialog() == DialogResult.OK)
                            ParameterstextEdit.Text = frm.SelectedParam;
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("ParameterssimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        protected override void ShowTaskInfo()
        {
            PathtextEdit.Text = TaskInfo.Path;
            TitletextEdit.Text = TaskInfo.Title;
            ParameterstextEdit.Text = TaskInfo.Parameters;
            TimeOutspinEdit.Value = TaskInfo.TimeOut;
            KillOnTimeOutcheckEdit.Checked = TaskInfo.KillOnTimeOut;
            RemoteExecutioncheckEdit.Checked = TaskInfo.RemoteExecution;
        }

        protected override void CheckTaskFields()
        {
            Required(PathtextEdit, "Indique el proceso a ejecutar.");
            // Parameters are required as well as the path; the DLL name may stay empty.
            Required(ParameterstextEdit, "Indique los parámetros del proceso.");
        }

        protected override void ReadTaskInfo()
        {
            TaskInfo.Path = PathtextEdit.Text.Trim();
            TaskInfo.Title = TitletextEdit.Text.Trim();
            TaskInfo.Parameters = ParameterstextEdit.Text.Trim();
            // The spin value is a whole number of at most 100000, so the int cast keeps it
            // exactly.
            TaskInfo.TimeOut = (int)TimeOutspinEdit.Value;
            TaskInfo.KillOnTimeOut = KillOnTimeOutcheckEdit.Checked;
            TaskInfo.RemoteExecution = RemoteExecutioncheckEdit.Checked;
        }
    }
}
