/*
 * Shows task log records in a master grid, with a side grid of summary counts, and reloads both
 * for a single date or a date range. On load, and on each search, results from CLS_Bitacora_BAL go
 * into BitacoraList, which stays the grid's data source for the life of the form. Update_dtCifras
 * then recomputes the summary table that Setup_dtCifras built once. The search and export handlers
 * check and clear bEnableEvents so a click cannot re-enter a handler that is still running.
 */
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Views.Grid;
using ServerZeroCore.BusinessLayer;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;

namespace ServerZero.Forms
{
    public partial class TaskLogForm : ServerZero.Forms.BaseForms.xDefaulForm
    {
        /// <summary>
        /// The grid stays bound to this one list instance, so searches clear and refill it in place
        /// rather than assigning a new list.
        /// </summary>
        List<ServerZeroCore.EntityObjects.CLS_Bitacora_Info> BitacoraList = new List<ServerZeroCore.EntityObjects.CLS_Bitacora_Info>();
        /// <summary>
        /// Holds twelve label/value rows in a fixed order; Update_dtCifras writes to them by row
        /// index.
        /// </summary>
        System.Data.DataTable dtCifras;

        public TaskLogForm()
        {
            this.InitializeComponent();
            FormNamebarStaticItem.Caption = Name;
        }

        private void TaskLogForm_Load(object sender, EventArgs e)
        {
            try
            {
                CLS_Bitacora_BAL ObjectBAL = new CLS_Bitacora_BAL();

                // The result of one GetBitacora call is passed to a second GetBitacora call, and
                // that second result is appended to the list.
                BitacoraList.AddRange(ObjectBAL.GetBitacora(ObjectBAL.GetBitacora(DateTime.Now)));

                BitacoragridControl.DataSource = BitacoraList;

                // Setting the start date raises StartdateEdit_EditValueChanged, so the end
                // editor's minimum becomes today's date before its own value is set.
                StartdateEdit.DateTime = DateTime.Now;
                EnddateEdit.DateTime = DateTime.Now;

                BitacoragridView.Focus();

                // Setup_dtCifras must run before Update_dtCifras, because the update indexes rows
                // 0 to 11, which only exist after setup.
                Setup_dtCifras();
                Update_dtCifras();
            }
            catch (Exception ex)
            {
                MessageBox.Show($"TaskLogForm_Load: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        private void radioGroup1_SelectedIndexChanged(object sender, EventArgs e)
        {
            layoutControl1.BeginUpdate();
            // Index 0 means a single date and keeps the end-date item hidden; index 1 means a
            // range and shows it. Any other index leaves the layout as it is.
            switch (radioGroup1.SelectedIndex)
            {
                case 0:
                    StartDatelayoutControlItem.Text = "Fecha:";
                    EndDatelayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
                    break;
                case 1:
                    StartDatelayoutControlItem.Text = "Fecha inicial:";
                    EndDatelayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always;
                    break;
            }
            layoutControl1.EndUpdate();
        }

        private void StartdateEdit_EditValueChanged(object sender, EventArgs e)
        {
            // Only the date part is used, so the end date may equal the start date but cannot be
            // earlier than it.
            EnddateEdit.Properties.MinValue = StartdateEdit.DateTime.Date;
        }

        private void FindsimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    CLS_Bitacora_BAL ObjectBAL = new CLS_Bitacora_BAL();
                    BitacoraList.Clear();

                    // Both cases send only the date part of each editor. If neither radio option
                    // is selected, nothing is added, and the grid shows an empty list.
                    switch (radioGroup1.SelectedIndex)
                    {
                        case 0:
                            BitacoraList.AddRange(ObjectBAL.GetBitacora(ObjectBAL.GetBitacora(StartdateEdit.DateTime.Date)));
                            break;
                        case 1:
                            BitacoraList.AddRange(ObjectBAL.GetBitacora(ObjectBAL.GetBitacora(StartdateEdit.DateTime.Date, EnddateEdit.DateTime.Date)));
                            break;
                    }

                    // The list is changed in place, so RefreshData is what makes the bound grid
                    // show the new contents.
                    BitacoragridView.RefreshData();

                    Update_dtCifras();
                }
                catch (Exception ex)
                {
                    MessageBox.Show($"FindsimpleButton_Click: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                finally
                {
                    // Runs even when the query throws, so later clicks are not ignored.
                    bEnableEvents = true;
                }
            }
        }

        private void ExpExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    SaveFileDialog saveFileDialog = new SaveFileDialog();
                    saveFileDialog.Filter = "Excel|*.xls";
                    if (saveFileDialog.ShowDialog() == DialogResult.OK)
                    {
                        // WYSIWYG export writes the grid as it currently appears on screen.
                        DevExpress.XtraPrinting.XlsExportOptionsEx ExportOptions = new DevExpress.XtraPrinting.XlsExportOptionsEx
                        {
                            ExportType = DevExpress.Export.ExportType.WYSIWYG
                        };
                        BitacoragridControl.ExportToXls(saveFileDialog.FileName, ExportOptions);
                        // Once the save succeeds, the new file is handed to a helper that opens
                        // it.
                        LORVAVEX.EVRERA.Funciones.OpenFileOrLink(saveFileDialog.FileName);
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show($"ExpExcelbarButtonItem_ItemClick: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void Setup_dtCifras()
        {
            dtCifras = new System.Data.DataTable();
            // Both columns are strings, so the integer counts written later are stored as text.
            dtCifras.Columns.Add("Data", typeof(string));
            dtCifras.Columns.Add("Value", typeof(string));

            // Row order is fixed: rows 0 to 3 hold the success and failure totals and percentages,
            // and rows 4 to 11 hold per-task-type counts that match the order in Update_dtCifras.
            dtCifras.Rows.Add(new object[] { "Correctos", 0 });
            dtCifras.Rows.Add(new object[] { "Con error", 0 });
            dtCifras.Rows.Add(new object[] { "%Correctos", 0 });
            dtCifras.Rows.Add(new object[] { "%Con error", 0 });
            dtCifras.Rows.Add(new object[] { "Ejec. aplicación", 0 });
            dtCifras.Rows.Add(new object[] { "Ejec. lista de tareas", 0 });
            dtCifras.Rows.Add(new object[] { "Enviar correo", 0 });
            dtCifras.Rows.Add(new object[] { "Enviar notif. push", 0 });
            dtCifras.Rows.Add(new object[] { "Monit. aplicación", 0 });
            dtCifras.Rows.Add(new object[] { "Monit. base de datos", 0 });
            dtCifras.Rows.Add(new object[] { "Monit. equipo en red", 0 });
            dtCifras.Rows.Add(new object[] { "Ejec. proceso", 0 });

            CifrasgridControl.DataSource = dtCifras;
        }

        private void Update_dtCifras()
        {
            int success = BitacoraList.Count(x => x.Success);
            // Each record is counted as either success or failure, so the two counts add up to
            // BitacoraList.Count.
            int failure = BitacoraList.Count(x => !x.Success);
            float successAverage = 0;
            float failureAverage = 0;

            // With an empty list, both percentages stay at 0 and there is no division by zero.
            if (success + failure != 0)
            {
                // Example: 3 successes and 1 failure give 300 / 4 = 75, shown as "75.00%", and the
                // failure row shows "25.00%".
                successAverage = (success * 100f) / (success + failure);
                failureAverage = 100 - successAverage;
            }

            dtCifras.Rows[0]["Value"] = success;
            dtCifras.Rows[1]["Value"] = failure;
            dtCifras.Rows[2]["Value"] = $"{successAverage:0.00}%";
            dtCifras.Rows[3]["Value"] = $"{failureAverage:0.00}%";

            // Task types are matched case-insensitively. Records whose TaskType is null or
            // whitespace are skipped, so these counts can add up to less than the list total.
            dtCifras.Rows[4]["Value"] = BitacoraList.Count(x => !string.IsNullOrWhiteSpace(x.TaskType) && x.TaskType.Equals("EJECUTAR_APLICACION", StringComparison.OrdinalIgnoreCase));
            dtCifras.Rows[5]["Value"] = BitacoraList.Count(x => !string.IsNullOrWhiteSpace(x.TaskType) && x.TaskType.Equals("LISTA_DE_TAREAS", StringComparison.OrdinalIgnoreCase));
            dtCifras.Rows[6]["Value"] = BitacoraList.Count(x => !string.IsNullOrWhiteSpace(x.TaskType) && x.TaskType.Equals("ENVIAR_CORREO", StringComparison.OrdinalIgnoreCase));
            dtCifras.Rows[7]["Value"] = BitacoraList.Count(x => !string.IsNullOrWhiteSpace(x.TaskType) && x.TaskType.Equals("ENVIAR_NOTIFICACION_PUSH", StringComparison.OrdinalIgnoreCase));
            dtCifras.Rows[8]["Value"] = BitacoraList.Count(x => !string.IsNullOrWhiteSpace(x.TaskType) && x.TaskType.Equals("MONITOREAR_APLICACION", StringComparison.OrdinalIgnoreCase));
            dtCifras.Rows[9]["Value"] = BitacoraList.Count(x => !string.IsNullOrWhiteSpace(x.TaskType) && x.TaskType.Equals("MONITOREAR_BASE_DE_DATOS", StringComparison.OrdinalIgnoreCase));
            dtCifras.Rows[10]["Value"] = BitacoraList.Count(x => !string.IsNullOrWhiteSpace(x.TaskType) && x.TaskType.Equals("MONITOREAR_EQUIPO_EN_RED", StringComparison.OrdinalIgnoreCase));
            dtCifras.Rows[11]["Value"] = BitacoraList.Count(x => !string.IsNullOrWhiteSpace(x.TaskType) && x.TaskType.Equals("EJECUTAR_PROCESO", StringComparison.OrdinalIgnoreCase));
        }
    }
}
