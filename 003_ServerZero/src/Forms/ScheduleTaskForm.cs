/*
 * Runs a modal dialog that creates or edits one scheduled task. The user picks a task, a
 * periodicity and timing values, and the editors are data-bound straight onto a
 * CLS_ScheduledTask_Info. Conditional tasks live in three DataTables that share one schema:
 * general conditions in one grid, and, for composite tasks, a master list of subtasks whose
 * per-subtask conditions hang off it through the "Condiciones" relation. Load builds the tables,
 * binds the editors and fills the tables from the stored conditional tasks. Accept validates,
 * flattens both condition tables back into the schedule, saves it and writes a fresh execution
 * record. Most handlers are guarded by the bEnableEvents flag, so a second click is ignored while
 * one is still running.
 */
namespace ServerZero.Forms
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Drawing;
    using System.Linq;
    using System.Windows.Forms;
    using DevExpress.Utils;
    using DevExpress.XtraEditors;
    using DevExpress.XtraEditors.Controls;
    using DevExpress.XtraEditors.Repository;
    using DevExpress.XtraEditors.ViewInfo;
    using DevExpress.XtraGrid.Columns;
    using DevExpress.XtraGrid.Views.Base;
    using DevExpress.XtraGrid.Views.Grid;
    using DevExpress.XtraGrid.Views.Grid.ViewInfo;
    using DevExpress.XtraLayout.Utils;
    using ServerZero.Controls;
    using ServerZero.Global;
    using ServerZeroCore.BusinessLayer;
    using ServerZeroCore.EntityObjects;
    using ServerZeroCore.Global;
    using static ServerZero.Global.Funciones;
    using static ServerZeroCore.Global.Enumeradores;

    /// <summary>
    /// Callers may set TaskInfo, ScheduledTaskInfo or both before showing the dialog. A null
    /// ScheduledTaskInfo means a new schedule. DialogResult becomes OK only after a successful
    /// save.
    /// </summary>
    public class ScheduleTaskForm : Forms.BaseForms.xDefaulForm
    {

        #region "Variables"

        /// <summary>
        /// General conditional tasks shown in ConditionalTasksgridControl. Load replaces this
        /// instance and defines its columns, and the other two tables are cloned from it.
        /// </summary>
        DataTable dtConditionalTasks = new();
        /// <summary>
        /// One row per subtask of the selected composite task, rebuilt by AddTasksInConditions. Its
        /// Key column is the parent side of the "Condiciones" relation.
        /// </summary>
        DataTable dtTasks = new();
        /// <summary>
        /// Conditions attached to a single subtask. TaskListItemKey must equal the Key of a dtTasks
        /// row because of the relation's foreign-key constraint.
        /// </summary>
        DataTable dtConditionalTasksByTask = new();
        /// <summary>
        /// Holds dtTasks and dtConditionalTasksByTask so a DataRelation can join them; the
        /// master-detail grid looks that relation up by name.
        /// </summary>
        DataSet dsTaskListConditions = new();
        /// <summary>
        /// Shared by all three task-type columns. SetCellImage also reads its Items and SmallImages
        /// to draw icons in the description cells.
        /// </summary>
        RepositoryItemImageComboBox TaskTypesRepository;

        #endregion

        #region "Propiedades"

        /// <summary>
        /// The main task being scheduled. It is replaced whenever the task selector changes, and
        /// SetConditionalTasks and the add handlers read its TaskType and TasksList.
        /// </summary>
        public CLS_Task_Info TaskInfo { get; set; }
        /// <summary>
        /// The object every editor is bound to and the one passed to SaveScheduledTask, so edits
        /// land on this instance directly.
        /// </summary>
        public CLS_ScheduledTask_Info ScheduledTaskInfo { get; set; }
        public LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient Client { get; set; }
        /// <summary>
        /// Source of task lookups, the task list shown in the selector, and persistence of the
        /// schedule.
        /// </summary>
        private CLS_Configuration_BAL ConfigurationBal;

        #endregion

        #region "Constructores"

        /// <summary>
        /// Shows any construction error in a message box and closes the form instead of throwing to
        /// the caller.
        /// </summary>
        public ScheduleTaskForm(CLS_Configuration_BAL ConfigurationBal)
        {
            try
            {
                InitializeComponent();
                FormNamebarStaticItem.Caption = Name;
                this.ConfigurationBal = ConfigurationBal;
            }
            catch (Exception ae)
            {
                _ = MessageBox.Show($"ScheduleTaskForm: {ae.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                Close();
            }
        }

        /// <summary>
        /// The order matters: the tables and relation must exist before the grids bind, the
        /// selector events must be hooked before a task is selected, and SetConditionalTasks runs
        /// last because it needs TaskInfo and the filled tables.
        /// </summary>
        private void ScheduleTaskForm_Load(object sender, EventArgs e)
        {
            try
            {
                //Preparar la estructura de datos de tareas condicionales
                dtConditionalTasks = new DataTable();
                // Condition and TaskType are stored as int so they can be cast back to the enums
                // in DataRowToConditionalTaskInfo and compared in SetCellImage.
                dtConditionalTasks.Columns.Add("Key", typeof(string));
                dtConditionalTasks.Columns.Add("ScheduledTaskKey", typeof(string));
                dtConditionalTasks.Columns.Add("TaskKey", typeof(string));
                dtConditionalTasks.Columns.Add("TaskType", typeof(int));
                dtConditionalTasks.Columns.Add("TaskDescription", typeof(string));
                dtConditionalTasks.Columns.Add("Condition", typeof(int));
                dtConditionalTasks.Columns.Add("ConditionDescription", typeof(string));
                dtConditionalTasks.Columns.Add("TaskListItemKey", typeof(string));
                // Clone copies only the schema, so all three tables take the same row converters.
                dtTasks = dtConditionalTasks.Clone();
                dtConditionalTasksByTask = dtConditionalTasks.Clone();

                //Asociar las tablas de tareas en conjunto
                dsTaskListConditions.Tables.Add(dtTasks);
                dsTaskListConditions.Tables.Add(dtConditionalTasksByTask);
                // Adding the relation this way also creates constraints: Key must be unique in
                // dtTasks, and every child row needs an existing parent Key.
                dsTaskListConditions.Relations.Add("Condiciones", dtTasks.Columns["Key"], dtConditionalTasksByTask.Columns["TaskListItemKey"]);

                //Asociar los origenes de datos de los grids
                ConditionalTasksgridControl.DataSource = dtConditionalTasks;
                // This grid's level tree in InitializeComponent names the same "Condiciones"
                // relation, which is what makes per-subtask conditions appear as expandable detail
                // rows.
                ConditionalTaskIndgridControl.DataSource = dtTasks;

                // For a new schedule, the periodicity defaults to Monitoreo when the given task is
                // a monitoring task. Otherwise the monitoring option (index 4) is disabled.
                if (ScheduledTaskInfo == null)
                {
                    ScheduledTaskInfo = new CLS_ScheduledTask_Info();
                    if (TaskInfo != null)
                    {
                        ScheduledTaskInfo.TaskKey = TaskInfo.Key;
                        // IsMonitoringTask is the same check TareasctrL_Tasks_EditValueChanged
                        // uses to enable or disable the monitoring option later.
                        if (ServerZeroCore.Global.Funciones.IsMonitoringTask(ConfigurationBal, TaskInfo))
                            ScheduledTaskInfo.Periodicity = ePeriodicidad.Monitoreo;
                        else
                            radioGroup1.Properties.Items[4].Enabled = false;
                    }
                }
                else
                    TareasctrL_Tasks.Enabled = false; //No permitir cambiar de tarea cuando ya se haya programado

                //Asociar controles
                TareasctrL_Tasks.TaskpopupContainerEdit.EditValueChanging += TaskpopupContainerEdit_EditValueChanging;
                // Hooked before SetDataSource and SetSelectedTaskKey so that selecting the initial
                // task goes through the same handlers as a user change.
                TareasctrL_Tasks.EditValueChanged += TareasctrL_Tasks_EditValueChanged;
                TareasctrL_Tasks.SetDataSource(ConfigurationBal.Configuration.Task);

                // When an existing schedule is edited without a TaskInfo, the task is looked up
                // from the schedule's TaskKey; if that lookup returns null, no task is
                // preselected.
                if (TaskInfo == null)
                    TaskInfo = ConfigurationBal.GetEntityTask(ScheduledTaskInfo.TaskKey);

                if (TaskInfo != null)
                    TareasctrL_Tasks.SetSelectedTaskKey(TaskInfo.Key);

                //Mostrar data binding
                TareasctrL_Tasks.DataBindings.Add("SelectedTaskKey", ScheduledTaskInfo, "TaskKey");
                // Each binding maps an editor property onto a same-named property of
                // ScheduledTaskInfo, so no manual copy of these values is needed when saving.
                DatedateEdit.DataBindings.Add("DateTime", ScheduledTaskInfo, "Date");
                TimetimeEdit.DataBindings.Add("Time", ScheduledTaskInfo, "Time");
                FrequencyspinEdit.DataBindings.Add("Value", ScheduledTaskInfo, "Frequency");
                OcurrencesspinEdit.DataBindings.Add("Value", ScheduledTaskInfo, "Ocurrences");
                MonitorTimespinEdit.DataBindings.Add("Value", ScheduledTaskInfo, "MonitorTime");
                RetriesspinEdit.DataBindings.Add("Value", ScheduledTaskInfo, "Retries");
                RetryTimespinEdit.DataBindings.Add("Value", ScheduledTaskInfo, "RetryTime");

                //Valores de periodicidad
                radioGroup1.Properties.Items[0].Value = ePeriodicidad.Una_Vez;
                radioGroup1.Properties.Items[1].Value = ePeriodicidad.Diario;
                radioGroup1.Properties.Items[2].Value = ePeriodicidad.Semanal;
                radioGroup1.Properties.Items[3].Value = ePeriodicidad.Mensual;
                radioGroup1.Properties.Items[4].Value = ePeriodicidad.Monitoreo;

                // Periodicidad
                switch (ScheduledTaskInfo.Periodicity)
                {
                    case ePeriodicidad.Una_Vez:
                        radioGroup1.SelectedIndex = 0;
                        break;
                    case ePeriodicidad.Diario:
                        radioGroup1.SelectedIndex = 1;
                        break;
                    case ePeriodicidad.Semanal:
                        radioGroup1.SelectedIndex = 2;
                        break;
                    case ePeriodicidad.Mensual:
                        radioGroup1.SelectedIndex = 3;
                        break;
                    case ePeriodicidad.Monitoreo:
                        radioGroup1.SelectedIndex = 4;
                        break;
                }
                // Called directly, with null event args, so field visibility matches the
                // periodicity even when setting SelectedIndex raised no change event.
                radioGroup1_SelectedIndexChanged(radioGroup1, null);

                // Columnas
                var iRepository = new RepositoryItemTextEdit();
                aTaskDescriptiongridColumn.ColumnEdit = iRepository;
                bTaskDescriptiongridColumn.ColumnEdit = iRepository;
                cTaskDescriptiongridColumn.ColumnEdit = iRepository;
                TaskTypesRepository = ServerZero.Global.Funciones.GetTaskTypesrepositoryItemImageComboBox();
                aTaskTypegridColumn.ColumnEdit = TaskTypesRepository;
                bTaskTypegridColumn.ColumnEdit = TaskTypesRepository;
                cTaskTypegridColumn.ColumnEdit = TaskTypesRepository;

                // Tareas condicionales
                SetConditionalTasks();

            }
            catch (Exception ae)
            {
                _ = MessageBox.Show($"ScheduleTaskForm_Load: {ae.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        #endregion

        #region "Eventos"

        /// <summary>
        /// Saves the schedule only when FormIsValid passes; otherwise the dialog stays open with
        /// the user's input intact.
        /// </summary>
        private void AceptarsimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    // Moving focus to the button makes the editor being typed in lose focus, so
                    // its value is committed before validation reads it.
                    _ = AceptarsimpleButton.Focus();
                    if (FormIsValid())
                    {
                        // The periodicity is not bound, so it is read from the selected radio
                        // item's Value, as assigned in Load.
                        ScheduledTaskInfo.Periodicity = (ePeriodicidad)radioGroup1.Properties.Items[radioGroup1.SelectedIndex].Value;
                        // The returned Key is stored back so the execution record below refers to
                        // the saved schedule.
                        ScheduledTaskInfo.Key = ConfigurationBal.SaveScheduledTask(ScheduledTaskInfo);
                        CLS_Execution_BAL executionBal = new();
                        // Each accepted save writes an execution record with no last run and
                        // attempt zero, for both new and edited schedules.
                        var executionInfo = new CLS_Execution_Info()
                        {
                            ScheduledTaskKey = ScheduledTaskInfo.Key,
                            LastExecution = DateTime.MinValue,
                            CurrentAttempt = 0
                        };
                        // If this call throws, the schedule has already been saved but the dialog
                        // stays open and shows the error.
                        executionBal.SaveFile(executionInfo);
                        DialogResult = DialogResult.OK;
                    }
                }
                catch (Exception ae)
                {
                    _ = MessageBox.Show($"AceptarsimpleButton_Click: {ae.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Closes without saving anything through ConfigurationBal.
        /// </summary>
        private void CancelarsimpleButton_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// Hides every optional field and then shows those for the chosen periodicity. Una_Vez
        /// shows date, time and frequency. Diario shows time, frequency and occurrences. Monitoreo
        /// shows the interval and hides retry time. Semanal and Mensual keep only the retry fields.
        /// The retries item is never hidden here.
        /// </summary>
        private void radioGroup1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // BeginUpdate/EndUpdate batch the visibility changes into one relayout.
            layoutControl1.BeginUpdate();
            DatelayoutControlItem.Visibility = LayoutVisibility.Never;
            TimelayoutControlItem.Visibility = LayoutVisibility.Never;
            FrequencylayoutControlItem.Visibility = LayoutVisibility.Never;
            OcurrencelayoutControlItem.Visibility = LayoutVisibility.Never;
            MonitorTimelayoutControlItem.Visibility = LayoutVisibility.Never;
            RetryTimelayoutControlItem.Visibility = LayoutVisibility.Always;

            // Item values stay null until Load assigns them, so the cast below is skipped before
            // then.
            if (radioGroup1.Properties.Items[radioGroup1.SelectedIndex].Value != null)
            {
                switch ((ePeriodicidad)radioGroup1.Properties.Items[radioGroup1.SelectedIndex].Value)
                {
                    case ePeriodicidad.Una_Vez:
                        DatelayoutControlItem.Visibility = LayoutVisibility.Always;
                        TimelayoutControlItem.Visibility = LayoutVisibility.Always;
                        FrequencylayoutControlItem.Visibility = LayoutVisibility.Always;
                        break;
                    case ePeriodicidad.Diario:
                        TimelayoutControlItem.Visibility = LayoutVisibility.Always;
                        FrequencylayoutControlItem.Visibility = LayoutVisibility.Always;
                        OcurrencelayoutControlItem.Visibility = LayoutVisibility.Always;
                        break;
                    case ePeriodicidad.Monitoreo:
                        MonitorTimelayoutControlItem.Visibility = LayoutVisibility.Always;
                        RetryTimelayoutControlItem.Visibility = LayoutVisibility.Never;
                        break;
                }
            }
            layoutControl1.EndUpdate();
        }

        /// <summary>
        /// Runs when the main task changes: reloads TaskInfo, enables the monitoring option only
        /// for monitoring tasks, shows the "Por tarea" tab only for composite tasks, and rebuilds
        /// the subtask list.
        /// </summary>
        private void TareasctrL_Tasks_EditValueChanged(object sender, EventArgs e)
        {
            if (!string.IsNullOrWhiteSpace(TareasctrL_Tasks.SelectedTaskKey))
            {
                TaskInfo = ConfigurationBal.GetEntityTask(TareasctrL_Tasks.SelectedTaskKey);
                if (TaskInfo != null)
                {
                    bool IsMonitoringType = ServerZeroCore.Global.Funciones.IsMonitoringTask(ConfigurationBal, TaskInfo);
                    radioGroup1.Properties.Items[4].Enabled = IsMonitoringType;
                    // The periodicity is preselected only while the schedule has no Key yet. For
                    // example, choosing a non-monitoring task on a new schedule selects index 1
                    // (Diario).
                    if (ScheduledTaskInfo == null || string.IsNullOrWhiteSpace(ScheduledTaskInfo.Key))
                        radioGroup1.SelectedIndex = IsMonitoringType ? 4 : 1;

                    //Configurar las tareas condicionales si es tipo compuesta
                    if (TaskInfo.TaskType == eTipoTarea.Compuesta)
                        layoutControlGroup5.Visibility = LayoutVisibility.Always;
                    else
                        layoutControlGroup5.Visibility = LayoutVisibility.Never;

                    // Runs for every task type. A task with an empty TasksList leaves dtTasks
                    // empty.
                    AddTasksInConditions();
                }
            }
        }

        /// <summary>
        /// Adds a general conditional task. The dialog receives the main TaskInfo, and the TaskType
        /// it hands back sets the condition description of the new row.
        /// </summary>
        private void AgregarTareaCondsimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    // A task must be chosen first, because the dialog works against TaskInfo; the
                    // selector's popup is opened to prompt the user.
                    if (string.IsNullOrWhiteSpace(TareasctrL_Tasks.SelectedTaskKey))
                    {
                        _ = MessageBox.Show("Primero seleccione una tarea.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        TareasctrL_Tasks.Focus();
                        TareasctrL_Tasks.ShowPopup();
                        return;
                    }

                    using xSZC210010 iForm = new();
                    iForm.ScheduledTaskInfo = ScheduledTaskInfo;
                    iForm.dtTasks = ConfigurationBal.Configuration.Task;
                    iForm.TaskInfo = TaskInfo;
                    if (iForm.ShowDialog() == DialogResult.OK)
                        dtConditionalTasks.Rows.Add(ConditionalTaskInfoToDataRow(iForm.ConditionalTaskinfo, dtConditionalTasks.NewRow(), iForm.TaskInfo.TaskType));
                }
                catch (Exception ae)
                {
                    _ = MessageBox.Show($"AgregarTareaCondsimpleButton_Click: {ae.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Deletes whatever rows are selected in the general grid after confirmation. The rows
        /// leave dtConditionalTasks and so drop out of the next save.
        /// </summary>
        private void QuitarTareaCondsimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    if (MessageBox.Show("¿Quitar tarea condicional seleccionada?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        _ = ConditionalTasksgridView.DeleteSelectedRows();
                }
                catch (Exception ae)
                {
                    _ = MessageBox.Show($"QuitarTareaCondsimpleButton_Click: {ae.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Adds a condition to one subtask of a composite task: takes the first selected non-group
        /// row of the subtask grid, opens the dialog for that subtask, and attaches the result as a
        /// child row.
        /// </summary>
        private void AgregarTareaCondIndsimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    if (string.IsNullOrWhiteSpace(TareasctrL_Tasks.SelectedTaskKey))
                    {
                        _ = MessageBox.Show("Primero seleccione una tarea.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        TareasctrL_Tasks.Focus();
                        TareasctrL_Tasks.ShowPopup();
                        return;
                    }

                    // The loop stops at the first non-group handle, so at most one row is used
                    // even if several are selected.
                    List<int> iHandleRow = new();
                    foreach (var item in TaskgridView.GetSelectedRows())
                    {
                        if (!TaskgridView.IsGroupRow(item))
                        {
                            iHandleRow.Add(item);
                            break;
                        }
                    }

                    if (iHandleRow.Count <= 0)
                    {
                        _ = MessageBox.Show("Primero seleccione una tarea de la lista.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }

                    // Key identifies the task-list item and becomes the child's TaskListItemKey;
                    // TaskKey identifies the subtask itself.
                    string sKey = (string)TaskgridView.GetRowCellValue(iHandleRow[0], "Key");
                    string sTaskKey = (string)TaskgridView.GetRowCellValue(iHandleRow[0], "TaskKey");

                    var iTaskParent = ConfigurationBal.GetEntityTask(sTaskKey);
                    if (iTaskParent == null)
                        throw new Exception("No se encontró la tarea seleccionada.");

                    using xSZC210010 iForm = new();
                    iForm.ScheduledTaskInfo = ScheduledTaskInfo;
                    iForm.dtTasks = ConfigurationBal.Configuration.Task;
                    iForm.TaskInfo = iTaskParent;
                    if (iForm.ShowDialog() == DialogResult.OK)
                    {
                        // Set before the row is built so the child row points at an existing
                        // dtTasks Key and satisfies the relation constraint.
                        iForm.ConditionalTaskinfo.TaskListItemKey = sKey;
                        dtConditionalTasksByTask.Rows.Add(ConditionalTaskInfoToDataRow(iForm.ConditionalTaskinfo, dtConditionalTasksByTask.NewRow(), iForm.TaskInfo.TaskType));
                        // Expanding the master row makes the new detail row visible at once.
                        TaskgridView.ExpandMasterRow(iHandleRow[0]);
                    }
                }
                catch (Exception ae)
                {
                    _ = MessageBox.Show($"AgregarTareaCondsimpleButton_Click: {ae.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    // Refreshes in finally so the master-detail display is redrawn whether or not
                    // the dialog added a row.
                    TaskgridView.RefreshData();
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Deletes the selected condition rows from the detail view of the first selected subtask,
        /// after confirmation.
        /// </summary>
        private void QuitarTareaCondIndsimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    List<int> iHandleRow = new();
                    foreach (var item in TaskgridView.GetSelectedRows())
                    {
                        if (!TaskgridView.IsGroupRow(item))
                        {
                            iHandleRow.Add(item);
                            break;
                        }
                    }
                    if (iHandleRow.Count <= 0)
                        return;

                    // GetDetailView returns null when no detail view is open for that row; in that
                    // case nothing is removed.
                    GridView iChildView = TaskgridView.GetDetailView(iHandleRow[0], 0) as GridView;
                    if (iChildView == null)
                        return;

                    if (MessageBox.Show("¿Quitar tarea condicional seleccionada?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        _ = iChildView.DeleteSelectedRows();

                    // Collapses the master row once its last condition is gone, so no empty detail
                    // stays open.
                    if (iChildView.DataRowCount <= 0) //Si no hay mas hijos, ocultar
                        TaskgridView.CollapseMasterRow(iHandleRow[0]);

                }
                catch (Exception ae)
                {
                    _ = MessageBox.Show($"QuitarTareaCondsimpleButton_Click: {ae.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    TaskgridView.RefreshData();
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Edits a general conditional task in place. The loop keeps the last non-group row among
        /// those selected, and the dialog's result is written back into that same DataRow.
        /// </summary>
        private void ConditionalTasksgridView_DoubleClick(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    int[] iSelectedRows = GetSelectedRows(ConditionalTasksgridView);
                    DataRow iRow = null;

                    if (iSelectedRows != null && iSelectedRows.Length > 0)
                    {
                        foreach (var item in iSelectedRows)
                        {
                            if (!ConditionalTasksgridView.IsGroupRow(item))
                                iRow = ((DataRowView)ConditionalTasksgridView.GetRow(item)).Row;
                        }
                    }

                    if (iRow != null)
                    {
                        using xSZC210010 iForm = new();
                        iForm.ScheduledTaskInfo = ScheduledTaskInfo;
                        // The dialog starts from a copy built from the row, so cancelling leaves
                        // the row untouched.
                        iForm.ConditionalTaskinfo = DataRowToConditionalTaskInfo(iRow);
                        iForm.dtTasks = ConfigurationBal.Configuration.Task;
                        iForm.TaskInfo = TaskInfo;
                        if (iForm.ShowDialog() == DialogResult.OK)
                            _ = ConditionalTaskInfoToDataRow(iForm.ConditionalTaskinfo, iRow, iForm.TaskInfo.TaskType);
                    }
                }
                catch (Exception ae)
                {
                    _ = MessageBox.Show($"ConditionalTasksgridView_DoubleClick: {ae.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Edits a condition in the detail view of the first selected subtask. The parent row's
        /// TaskKey decides which task the dialog works against.
        /// </summary>
        private void ConditionsgridView_DoubleClick(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    List<int> iHandleRow = new();
                    foreach (var item in TaskgridView.GetSelectedRows())
                    {
                        if (!TaskgridView.IsGroupRow(item))
                        {
                            iHandleRow.Add(item);
                            break;
                        }
                    }
                    if (iHandleRow.Count <= 0)
                        return;

                    // Read from the master row, not the child, because the condition must be
                    // judged against the subtask it belongs to.
                    string iTaskKey = (string)TaskgridView.GetRowCellValue(iHandleRow[0], "TaskKey");
                    GridView iChildView = TaskgridView.GetDetailView(iHandleRow[0], 0) as GridView;
                    int[] iChildRows = GetSelectedRows(iChildView);
                    DataRow iRow = null;

                    if (iChildRows != null && iChildRows.Length > 0)
                    {
                        foreach (var item in iChildRows)
                        {
                            if (!iChildView.IsGroupRow(item))
                                iRow = ((DataRowView)iChildView.GetRow(item)).Row;
                        }
                    }

                    if (iRow != null)
                    {
                        var iTask = ConfigurationBal.GetEntityTask(iTaskKey);
                        using xSZC210010 iForm = new();
                        iForm.ScheduledTaskInfo = ScheduledTaskInfo;
                        iForm.ConditionalTaskinfo = DataRowToConditionalTaskInfo(iRow);
                        iForm.dtTasks = ConfigurationBal.Configuration.Task;
                        iForm.TaskInfo = iTask;
                        if (iForm.ShowDialog() == DialogResult.OK)
                            _ = ConditionalTaskInfoToDataRow(iForm.ConditionalTaskinfo, iRow, iForm.TaskInfo.TaskType);
                    }
                }
                catch (Exception ae)
                {
                    _ = MessageBox.Show($"ConditionalTasksgridView_DoubleClick: {ae.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Guards a change of main task. Going from one task type to another while general
        /// conditions exist asks for confirmation: No cancels the change, Yes clears
        /// dtConditionalTasks. Same-type changes and the first selection, with an empty old value,
        /// pass through unchanged.
        /// </summary>
        private void TaskpopupContainerEdit_EditValueChanging(object sender, ChangingEventArgs e)
        {
            try
            {
                if (e.OldValue != null && !string.IsNullOrWhiteSpace(e.OldValue.ToString()))
                {
                    var iTaskOld = ConfigurationBal.GetEntityTask(e.OldValue.ToString());
                    var iTaskNew = ConfigurationBal.GetEntityTask(e.NewValue.ToString());
                    if (iTaskOld.TaskType != iTaskNew.TaskType)
                    {
                        if (dtConditionalTasks.Rows.Count > 0)
                        {
                            if (MessageBox.Show("El tipo de tarea que ha seleccionado no coincide con las tareas condicionales configuradas, si cambia la tarea principal las tareas condicionales serán eliminadas. ¿Desea continuar? ", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) != DialogResult.Yes)
                                e.Cancel = true;
                            else
                                dtConditionalTasks.Rows.Clear();
                        }
                    }
                }

            }
            catch (Exception ae)
            {
                _ = MessageBox.Show($"TasklookUpEdit_EditValueChanging: {ae.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Paints selected or focused rows light blue with black text; HighPriority lets this
        /// appearance override the grid's own row styles. The two handlers below do the same for
        /// the other views.
        /// </summary>
        private void ConditionalTasksgridView_RowStyle(object sender, RowStyleEventArgs e)
        {
            try
            {
                GridView view = sender as GridView;
                if (view.IsRowSelected(e.RowHandle) || view.FocusedRowHandle == e.RowHandle)
                {
                    e.Appearance.BackColor = Color.FromArgb(220, 220, 255);
                    e.Appearance.ForeColor = Color.Black;
                    e.HighPriority = true;
                }
            }
            catch { }
        }

        private void TaskgridView_RowStyle(object sender, RowStyleEventArgs e)
        {
            try
            {
                GridView view = sender as GridView;
                if (view.IsRowSelected(e.RowHandle) || view.FocusedRowHandle == e.RowHandle)
                {
                    e.Appearance.BackColor = Color.FromArgb(220, 220, 255);
                    e.Appearance.ForeColor = Color.Black;
                    e.HighPriority = true;
                }
            }
            catch { }
        }

        private void ConditionsgridView_RowStyle(object sender, RowStyleEventArgs e)
        {
            try
            {
                GridView view = sender as GridView;
                if (view.IsRowSelected(e.RowHandle) || view.FocusedRowHandle == e.RowHandle)
                {
                    e.Appearance.BackColor = Color.FromArgb(220, 220, 255);
                    e.Appearance.ForeColor = Color.Black;
                    e.HighPriority = true;
                }
            }
            catch { }
        }

        /// <summary>
        /// When the type column is hidden, the task-type icon is drawn inside the description cell
        /// instead.
        /// </summary>
        private void ConditionalTasksgridView_CustomDrawCell(object sender, RowCellCustomDrawEventArgs e)
        {
            try
            {
                if (!aTaskTypegridColumn.Visible)
                    SetCellImage(sender as GridView, e, aTaskDescriptiongridColumn.FieldName, aTaskTypegridColumn.FieldName);
            }
            catch (Exception ae)
            {
                Console.WriteLine(ae.Message);
            }
        }

        private void TaskgridView_CustomDrawCell(object sender, RowCellCustomDrawEventArgs e)
        {
            try
            {
                if (!bTaskTypegridColumn.Visible)
                    SetCellImage(sender as GridView, e, bTaskDescriptiongridColumn.FieldName, bTaskTypegridColumn.FieldName);

                if (!bTaskTypegridColumn.Visible)
                    SetCellImage(sender as GridView, e, bTaskDescriptiongridColumn.FieldName, bTaskTypegridColumn.FieldName);

            }
            catch (Exception ae)
            {
                Console.WriteLine(ae.Message);
            }
        }

        private void ConditionsgridView_CustomDrawCell(object sender, RowCellCustomDrawEventArgs e)
        {
            try
            {
                if (!cTaskTypegridColumn.Visible)
                    SetCellImage(sender as GridView, e, cTaskDescriptiongridColumn.FieldName, cTaskTypegridColumn.FieldName);

                if (!cTaskTypegridColumn.Visible)
                    SetCellImage(sender as GridView, e, cTaskDescriptiongridColumn.FieldName, cTaskTypegridColumn.FieldName);

            }
            catch (Exception ae)
            {
                Console.WriteLine(ae.Message);
            }
        }

        #endregion

        #region "Métodos"

        /// <summary>
        /// Returns false and shows the reason when the input is rejected. On success it also clamps
        /// the numeric fields and copies the condition tables into ScheduledTaskInfo, so it must
        /// run before the schedule is saved.
        /// </summary>
        private bool FormIsValid()
        {
            try
            {
                if (string.IsNullOrWhiteSpace(TareasctrL_Tasks.SelectedTaskKey))
                {
                    TareasctrL_Tasks.Focus();
                    throw new Exception("No ha seleccionado una tarea.");
                }

                // Index 0 is Una_Vez, following the mapping set in Load; only a one-time run is
                // checked against the current time.
                if (radioGroup1.SelectedIndex == 0)
                {
                    // The date comes from the date editor and hour, minute and second from the
                    // time editor. For example, today's date with a time one minute ago is
                    // rejected.
                    DateTime iFecha = new(DatedateEdit.DateTime.Date.Year, DatedateEdit.DateTime.Date.Month, DatedateEdit.DateTime.Date.Day,
                                            TimetimeEdit.Time.Hour, TimetimeEdit.Time.Minute, TimetimeEdit.Time.Second);
                    if (iFecha < DateTime.Now)
                    {
                        DatedateEdit.Focus();
                        throw new Exception("La fecha y hora no puede ser menor al día de hoy.");
                    }
                }

                // Out-of-range values are corrected, not rejected: Frequency 0 becomes 1,
                // Ocurrences -2 becomes 0, and Retries below zero becomes 0.
                if (FrequencyspinEdit.Value <= 0)
                    FrequencyspinEdit.Value = 1;

                if (OcurrencesspinEdit.Value < 0)
                    OcurrencesspinEdit.Value = 0;

                if (MonitorTimespinEdit.Value <= 0)
                    MonitorTimespinEdit.Value = 1;

                if (RetriesspinEdit.Value < 0)
                    RetriesspinEdit.Value = 0;

                if (RetryTimespinEdit.Value <= 0)
                    RetryTimespinEdit.Value = 1;

                // Any exception raised here is caught below and turned into a message and a false
                // result.
                GetConditionalTasks();
                return true;
            }
            catch (Exception ae)
            {
                _ = MessageBox.Show(ae.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return false;
            }
        }

        /// <summary>
        /// Rebuilds ScheduledTaskInfo.ConditionalTasks from both tables, general rows first and
        /// then per-subtask rows. Clearing first means a repeated Accept does not duplicate
        /// entries.
        /// </summary>
        private void GetConditionalTasks()
        {
            try
            {
                if (ScheduledTaskInfo.ConditionalTasks == null)
                    ScheduledTaskInfo.ConditionalTasks = new List<CLS_ConditionalTask_Info>();

                ScheduledTaskInfo.ConditionalTasks.Clear();

                foreach (DataRow item in dtConditionalTasks.Rows)
                    ScheduledTaskInfo.ConditionalTasks.Add(DataRowToConditionalTaskInfo(item));

                foreach (DataRow item in dtConditionalTasksByTask.Rows)
                    ScheduledTaskInfo.ConditionalTasks.Add(DataRowToConditionalTaskInfo(item));
            }
            catch (Exception ae)
            {
                throw new Exception($"GetConditionalTasks: {ae.Message}");
            }
        }

        /// <summary>
        /// Sends each stored conditional task to one of two tables. An entry without
        /// TaskListItemKey, or any entry when the main task is not Compuesta, goes to the general
        /// table. An entry whose list item is not found in TaskInfo.TasksList gets no row, so
        /// GetConditionalTasks will not write it back. TaskInfo must be non-null here.
        /// </summary>
        private void SetConditionalTasks()
        {
            try
            {
                if (ScheduledTaskInfo.ConditionalTasks == null)
                    ScheduledTaskInfo.ConditionalTasks = new List<CLS_ConditionalTask_Info>();

                foreach (var iConditionalTaskInfo in ScheduledTaskInfo.ConditionalTasks)
                {
                    if (string.IsNullOrWhiteSpace(iConditionalTaskInfo.TaskListItemKey) || TaskInfo.TaskType != eTipoTarea.Compuesta)
                        dtConditionalTasks.Rows.Add(ConditionalTaskInfoToDataRow(iConditionalTaskInfo, dtConditionalTasks.NewRow(), TaskInfo.TaskType));
                    else
                    {
                        // Matches on the list item's Key, not the task key, because the same task
                        // can appear more than once in a composite list.
                        var iTaskListSearched = TaskInfo.TasksList.Find(x => x.Key == iConditionalTaskInfo.TaskListItemKey);
                        if (iTaskListSearched != null)
                        {
                            var iFoundTask = ConfigurationBal.GetEntityTask(iTaskListSearched.TaskKey);
                            // The subtask's own type is passed so the condition description fits
                            // that subtask.
                            dtConditionalTasksByTask.Rows.Add(ConditionalTaskInfoToDataRow(iConditionalTaskInfo, dtConditionalTasksByTask.NewRow(), iFoundTask.TaskType));

                        }
                    }
                }
            }
            catch (Exception ae)
            {
                throw new Exception($"SetConditionalTasks: {ae.Message}");
            }
        }

        /// <summary>
        /// Fills dtTasks with one row per entry of TaskInfo.TasksList, reusing the conditional-task
        /// row layout. A null TasksList is replaced on TaskInfo itself by an empty list.
        /// </summary>
        private void AddTasksInConditions()
        {
            try
            {
                // Cleared first so that switching tasks does not accumulate subtask rows. The
                // per-subtask conditions are cleared before their parent rows.
                dtConditionalTasksByTask.Rows.Clear();
                dtTasks.Rows.Clear();
                if (TaskInfo.TasksList == null)
                    TaskInfo.TasksList = new List<CLS_Task_Info.CLS_TaskList_Info>();

                foreach (var iTaskInCondition in TaskInfo.TasksList)
                {
                    var iConditionalTaskInfo = new CLS_ConditionalTask_Info();
                    // Key carries the task-list item key that child conditions point to;
                    // ConditionalTaskKey makes the row show the subtask's type and description.
                    iConditionalTaskInfo.Key = iTaskInCondition.Key;
                    iConditionalTaskInfo.ConditionalTaskKey = iTaskInCondition.TaskKey;
                    dtTasks.Rows.Add(ConditionalTaskInfoToDataRow(iConditionalTaskInfo, dtTasks.NewRow(), TaskInfo.TaskType));
                }
            }
            catch (Exception ae)
            {
                throw new Exception($"GetConditionalTasks: {ae.Message}");
            }
        }

        /// <summary>
        /// Writes a conditional task into the given row and returns that same row, so callers can
        /// pass it to Rows.Add or edit an attached row in place. Key and ScheduledTaskKey are
        /// always written; the other columns only when ConditionalTaskKey resolves to a task.
        /// </summary>
        private DataRow ConditionalTaskInfoToDataRow(CLS_ConditionalTask_Info iConditionalTaskInfo, DataRow Row, eTipoTarea TaskType)
        {
            try
            {
                // BeginEdit/EndEdit group the column writes, so a row already bound to a grid is
                // updated once.
                Row.BeginEdit();
                Row["Key"] = iConditionalTaskInfo.Key;
                Row["ScheduledTaskKey"] = iConditionalTaskInfo.ScheduledTaskKey;
                var iTask = ConfigurationBal.GetEntityTask(iConditionalTaskInfo.ConditionalTaskKey);
                if (iTask != null)
                {
                    Row["TaskKey"] = iTask.Key;
                    Row["TaskType"] = (int)iTask.TaskType;
                    Row["TaskDescription"] = iTask.TaskDescription;
                    Row["Condition"] = iConditionalTaskInfo.Condition;
                    // The description is computed from the TaskType argument, which callers take
                    // from the dialog's, parent's or subtask's task, not from the type of the
                    // conditional task itself.
                    Row["ConditionDescription"] = ServerZeroCore.Global.Funciones.GetConditionDescription(iConditionalTaskInfo.Condition, TaskType);
                    Row["TaskListItemKey"] = iConditionalTaskInfo.TaskListItemKey;
                }
                Row.EndEdit();
                return Row;
            }
            catch (Exception ae)
            {
                throw new Exception($"ConditionalTaskInfoToDataRow: {ae.Message}");
            }
        }

        /// <summary>
        /// The reverse of ConditionalTaskInfoToDataRow: the TaskKey column goes back into
        /// ConditionalTaskKey. A row whose Condition is DBNull makes the enum cast throw, and the
        /// exception is rethrown with this method's name.
        /// </summary>
        private CLS_ConditionalTask_Info DataRowToConditionalTaskInfo(DataRow ConditionalTaskRow)
        {
            try
            {
                return new CLS_ConditionalTask_Info()
                {
                    Key = ConditionalTaskRow["Key"].ToString(),
                    ScheduledTaskKey = ConditionalTaskRow["ScheduledTaskKey"].ToString(),
                    ConditionalTaskKey = ConditionalTaskRow["TaskKey"].ToString(),
                    Condition = (eTaskStatus)ConditionalTaskRow["Condition"],
                    TaskListItemKey = ConditionalTaskRow["TaskListItemKey"].ToString()
                };
            }
            catch (Exception ae)
            {
                throw new Exception($"DataRowToConditionalTaskInfo: {ae.Message}");
            }
        }

        /// <summary>
        /// Acts only on cells of the description column. It looks up the row's TaskType among the
        /// repository items, takes the first match's image from SmallImages as the cell's context
        /// image, and recalculates the cell layout. If no item matches, the cell is left as it is.
        /// </summary>
        private void SetCellImage(GridView view, RowCellCustomDrawEventArgs e, string FieldName, string TaskTypeFieldName)
        {
            if (e.Column.FieldName == FieldName)
            {
                // A row with DBNull in the type column makes this cast throw; the calling draw
                // handlers catch it and write the message to the console.
                int TaskType = (int)view.GetRowCellValue(e.RowHandle, TaskTypeFieldName);
                TextEditViewInfo iTextEditViewInfo = (e.Cell as GridCellInfo).ViewInfo as TextEditViewInfo;
                if (iTextEditViewInfo != null)
                {
                    var iRepozitoryItems = TaskTypesRepository.Items.Where(x => (int)x.Value == TaskType).ToArray();
                    if (iRepozitoryItems != null && iRepozitoryItems.Length > 0)
                    {
                        var SmallImagesRepositoryItem = TaskTypesRepository.SmallImages as ImageCollection;
                        iTextEditViewInfo.ContextImage = SmallImagesRepositoryItem.Images[iRepozitoryItems[0].ImageIndex];
                        iTextEditViewInfo.CalcViewInfo();
                    }
                }
            }
        }

        #endregion

        #region "Diseño"

        /// <summary>
        /// Holds components that Dispose releases together with the form.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout. The two condition grids sit at the same position on separate tab
        /// pages, and the "Por tarea" page starts hidden until a composite task is chosen. The grid
        /// level node must keep the relation name "Condiciones" used in Load.
        /// </summary>
        private void InitializeComponent()
        {
            DevExpress.XtraGrid.GridLevelNode gridLevelNode1 = new DevExpress.XtraGrid.GridLevelNode();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ScheduleTaskForm));
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip2 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem3 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem2 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem4 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip3 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem5 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem3 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem6 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip4 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem7 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem4 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip5 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem9 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem5 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem10 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip6 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem11 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem6 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem12 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip7 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem13 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem7 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem14 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip8 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem15 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem8 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem16 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip9 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem17 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem9 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem18 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip10 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem19 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem10 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem20 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip11 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem21 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem11 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem22 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip12 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem23 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem12 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem24 = new DevExpress.Utils.ToolTipTitleItem();
            this.ConditionsgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.cTaskKeygridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.cTaskTypegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.cTaskDescriptiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.cConditiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.cConditionDescriptiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ConditionalTaskIndgridControl = new DevExpress.XtraGrid.GridControl();
            this.TaskgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.bTaskKeygridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.bTaskTypegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.bTaskDescriptiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.TareasctrL_Tasks = new ServerZero.Controls.CTRL_Tasks();
            this.CancelarsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.AceptarsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.RetryTimespinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.RetriesspinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.DatedateEdit = new DevExpress.XtraEditors.DateEdit();
            this.MonitorTimespinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.OcurrencesspinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.FrequencyspinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.TimetimeEdit = new DevExpress.XtraEditors.TimeEdit();
            this.radioGroup1 = new DevExpress.XtraEditors.RadioGroup();
            this.QuitarTareaCondsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.AgregarTareaCondsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.ConditionalTasksgridControl = new DevExpress.XtraGrid.GridControl();
            this.ConditionalTasksgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.aTaskKeygridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.aTaskTypegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.aTaskDescriptiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.aConditiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.aConditionDescriptiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.QuitarTareaCondIndsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.AgregarTareaCondIndsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem12 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlGroup3 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.SemanaltabbedControlGroup = new DevExpress.XtraLayout.TabbedControlGroup();
            this.DiarialayoutControlGroup = new DevExpress.XtraLayout.LayoutControlGroup();
            this.TimelayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.FrequencylayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.OcurrencelayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.MonitorTimelayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.DatelayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.RetrylayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.RetryTimelayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.tabbedControlGroup1 = new DevExpress.XtraLayout.TabbedControlGroup();
            this.layoutControlGroup4 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlGroup5 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem8 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem7 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem4 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.emptySpaceItem3 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem11 = new DevExpress.XtraLayout.LayoutControlItem();
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConditionsgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConditionalTaskIndgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TaskgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.RetryTimespinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RetriesspinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DatedateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DatedateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonitorTimespinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OcurrencesspinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FrequencyspinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimetimeEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.radioGroup1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConditionalTasksgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConditionalTasksgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem12)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SemanaltabbedControlGroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DiarialayoutControlGroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimelayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FrequencylayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OcurrencelayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonitorTimelayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DatelayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RetrylayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RetryTimelayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabbedControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem11)).BeginInit();
            this.SuspendLayout();
            // 
            // ribbonControl1
            // 
            this.ribbonControl1.ExpandCollapseItem.Id = 0;
            this.ribbonControl1.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.ribbonControl1.SearchEditItem.EditWidth = 150;
            this.ribbonControl1.SearchEditItem.Id = -5000;
            this.ribbonControl1.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.ribbonControl1.Size = new System.Drawing.Size(598, 58);
            this.ribbonControl1.Toolbar.ShowCustomizeItem = false;
            // 
            // ConditionsgridView
            // 
            this.ConditionsgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.cTaskKeygridColumn,
            this.cTaskTypegridColumn,
            this.cTaskDescriptiongridColumn,
            this.cConditiongridColumn,
            this.cConditionDescriptiongridColumn});
            this.ConditionsgridView.GridControl = this.ConditionalTaskIndgridControl;
            this.ConditionsgridView.Name = "ConditionsgridView";
            this.ConditionsgridView.OptionsBehavior.Editable = false;
            this.ConditionsgridView.OptionsBehavior.ReadOnly = true;
            this.ConditionsgridView.OptionsView.ShowGroupPanel = false;
            this.ConditionsgridView.CustomDrawCell += new DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventHandler(this.ConditionsgridView_CustomDrawCell);
            this.ConditionsgridView.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.ConditionsgridView_RowStyle);
            this.ConditionsgridView.DoubleClick += new System.EventHandler(this.ConditionsgridView_DoubleClick);
            // 
            // cTaskKeygridColumn
            // 
            this.cTaskKeygridColumn.Caption = "Clave de tarea";
            this.cTaskKeygridColumn.FieldName = "TaskKey";
            this.cTaskKeygridColumn.Name = "cTaskKeygridColumn";
            // 
            // cTaskTypegridColumn
            // 
            this.cTaskTypegridColumn.Caption = "Tipo de tarea";
            this.cTaskTypegridColumn.FieldName = "TaskType";
            this.cTaskTypegridColumn.Name = "cTaskTypegridColumn";
            this.cTaskTypegridColumn.Visible = true;
            this.cTaskTypegridColumn.VisibleIndex = 0;
            this.cTaskTypegridColumn.Width = 45;
            // 
            // cTaskDescriptiongridColumn
            // 
            this.cTaskDescriptiongridColumn.Caption = "Tarea";
            this.cTaskDescriptiongridColumn.FieldName = "TaskDescription";
            this.cTaskDescriptiongridColumn.Name = "cTaskDescriptiongridColumn";
            this.cTaskDescriptiongridColumn.Visible = true;
            this.cTaskDescriptiongridColumn.VisibleIndex = 1;
            this.cTaskDescriptiongridColumn.Width = 227;
            // 
            // cConditiongridColumn
            // 
            this.cConditiongridColumn.Caption = "Clave de condición";
            this.cConditiongridColumn.FieldName = "Condition";
            this.cConditiongridColumn.Name = "cConditiongridColumn";
            // 
            // cConditionDescriptiongridColumn
            // 
            this.cConditionDescriptiongridColumn.Caption = "Condición";
            this.cConditionDescriptiongridColumn.FieldName = "ConditionDescription";
            this.cConditionDescriptiongridColumn.Name = "cConditionDescriptiongridColumn";
            this.cConditionDescriptiongridColumn.Visible = true;
            this.cConditionDescriptiongridColumn.VisibleIndex = 2;
            this.cConditionDescriptiongridColumn.Width = 230;
            // 
            // ConditionalTaskIndgridControl
            // 
            gridLevelNode1.LevelTemplate = this.ConditionsgridView;
            gridLevelNode1.RelationName = "Condiciones";
            this.ConditionalTaskIndgridControl.LevelTree.Nodes.AddRange(new DevExpress.XtraGrid.GridLevelNode[] {
            gridLevelNode1});
            this.ConditionalTaskIndgridControl.Location = new System.Drawing.Point(8, 318);
            this.ConditionalTaskIndgridControl.MainView = this.TaskgridView;
            this.ConditionalTaskIndgridControl.MenuManager = this.ribbonControl1;
            this.ConditionalTaskIndgridControl.Name = "ConditionalTaskIndgridControl";
            this.ConditionalTaskIndgridControl.Size = new System.Drawing.Size(552, 128);
            this.ConditionalTaskIndgridControl.TabIndex = 26;
            this.ConditionalTaskIndgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.TaskgridView,
            this.ConditionsgridView});
            // 
            // TaskgridView
            // 
            this.TaskgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.bTaskKeygridColumn,
            this.bTaskTypegridColumn,
            this.bTaskDescriptiongridColumn});
            this.TaskgridView.GridControl = this.ConditionalTaskIndgridControl;
            this.TaskgridView.Name = "TaskgridView";
            this.TaskgridView.OptionsBehavior.Editable = false;
            this.TaskgridView.OptionsBehavior.ReadOnly = true;
            this.TaskgridView.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.TaskgridView.OptionsSelection.EnableAppearanceFocusedRow = false;
            this.TaskgridView.OptionsView.ShowFooter = true;
            this.TaskgridView.OptionsView.ShowGroupPanel = false;
            this.TaskgridView.CustomDrawCell += new DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventHandler(this.TaskgridView_CustomDrawCell);
            this.TaskgridView.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.TaskgridView_RowStyle);
            // 
            // bTaskKeygridColumn
            // 
            this.bTaskKeygridColumn.Caption = "Clave de tarea";
            this.bTaskKeygridColumn.FieldName = "TaskKey";
            this.bTaskKeygridColumn.Name = "bTaskKeygridColumn";
            // 
            // bTaskTypegridColumn
            // 
            this.bTaskTypegridColumn.Caption = "Tipo de tarea";
            this.bTaskTypegridColumn.FieldName = "TaskType";
            this.bTaskTypegridColumn.Name = "bTaskTypegridColumn";
            this.bTaskTypegridColumn.Visible = true;
            this.bTaskTypegridColumn.VisibleIndex = 0;
            this.bTaskTypegridColumn.Width = 40;
            // 
            // bTaskDescriptiongridColumn
            // 
            this.bTaskDescriptiongridColumn.Caption = "Tarea";
            this.bTaskDescriptiongridColumn.FieldName = "TaskDescription";
            this.bTaskDescriptiongridColumn.Name = "bTaskDescriptiongridColumn";
            this.bTaskDescriptiongridColumn.Visible = true;
            this.bTaskDescriptiongridColumn.VisibleIndex = 1;
            this.bTaskDescriptiongridColumn.Width = 462;
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.TareasctrL_Tasks);
            this.layoutControl1.Controls.Add(this.CancelarsimpleButton);
            this.layoutControl1.Controls.Add(this.AceptarsimpleButton);
            this.layoutControl1.Controls.Add(this.RetryTimespinEdit);
            this.layoutControl1.Controls.Add(this.RetriesspinEdit);
            this.layoutControl1.Controls.Add(this.DatedateEdit);
            this.layoutControl1.Controls.Add(this.MonitorTimespinEdit);
            this.layoutControl1.Controls.Add(this.OcurrencesspinEdit);
            this.layoutControl1.Controls.Add(this.FrequencyspinEdit);
            this.layoutControl1.Controls.Add(this.TimetimeEdit);
            this.layoutControl1.Controls.Add(this.radioGroup1);
            this.layoutControl1.Controls.Add(this.QuitarTareaCondsimpleButton);
            this.layoutControl1.Controls.Add(this.AgregarTareaCondsimpleButton);
            this.layoutControl1.Controls.Add(this.ConditionalTasksgridControl);
            this.layoutControl1.Controls.Add(this.QuitarTareaCondIndsimpleButton);
            this.layoutControl1.Controls.Add(this.AgregarTareaCondIndsimpleButton);
            this.layoutControl1.Controls.Add(this.ConditionalTaskIndgridControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 58);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(598, 497);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // TareasctrL_Tasks
            // 
            this.TareasctrL_Tasks.DisplayText = null;
            this.TareasctrL_Tasks.Location = new System.Drawing.Point(113, 2);
            this.TareasctrL_Tasks.Name = "TareasctrL_Tasks";
            this.TareasctrL_Tasks.SelectedTaskKey = null;
            this.TareasctrL_Tasks.Size = new System.Drawing.Size(483, 20);
            this.TareasctrL_Tasks.TabIndex = 25;
            // 
            // CancelarsimpleButton
            // 
            this.CancelarsimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("CancelarsimpleButton.ImageOptions.Image")));
            this.CancelarsimpleButton.Location = new System.Drawing.Point(480, 473);
            this.CancelarsimpleButton.Name = "CancelarsimpleButton";
            this.CancelarsimpleButton.Size = new System.Drawing.Size(116, 22);
            this.CancelarsimpleButton.StyleController = this.layoutControl1;
            this.CancelarsimpleButton.TabIndex = 17;
            this.CancelarsimpleButton.Text = "Cancelar";
            this.CancelarsimpleButton.Click += new System.EventHandler(this.CancelarsimpleButton_Click);
            // 
            // AceptarsimpleButton
            // 
            this.AceptarsimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("AceptarsimpleButton.ImageOptions.Image")));
            this.AceptarsimpleButton.Location = new System.Drawing.Point(360, 473);
            this.AceptarsimpleButton.Name = "AceptarsimpleButton";
            this.AceptarsimpleButton.Size = new System.Drawing.Size(116, 22);
            this.AceptarsimpleButton.StyleController = this.layoutControl1;
            this.AceptarsimpleButton.TabIndex = 16;
            this.AceptarsimpleButton.Text = "Aceptar";
            this.AceptarsimpleButton.Click += new System.EventHandler(this.AceptarsimpleButton_Click);
            // 
            // RetryTimespinEdit
            // 
            this.RetryTimespinEdit.EditValue = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.RetryTimespinEdit.Location = new System.Drawing.Point(271, 229);
            this.RetryTimespinEdit.Name = "RetryTimespinEdit";
            this.RetryTimespinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.RetryTimespinEdit.Properties.IsFloatValue = false;
            this.RetryTimespinEdit.Properties.Mask.EditMask = "N00";
            this.RetryTimespinEdit.Properties.MaxValue = new decimal(new int[] {
            36000,
            0,
            0,
            0});
            this.RetryTimespinEdit.Properties.MinValue = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.RetryTimespinEdit.Size = new System.Drawing.Size(310, 20);
            this.RetryTimespinEdit.StyleController = this.layoutControl1;
            toolTipTitleItem1.Text = "Reintentar cada (min)";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Tiempo en minutos que debe transcurrir para reintentar la ejecución de la tarea.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.RetryTimespinEdit.SuperTip = superToolTip1;
            this.RetryTimespinEdit.TabIndex = 12;
            // 
            // RetriesspinEdit
            // 
            this.RetriesspinEdit.EditValue = new decimal(new int[] {
            3,
            0,
            0,
            0});
            this.RetriesspinEdit.Location = new System.Drawing.Point(271, 205);
            this.RetriesspinEdit.Name = "RetriesspinEdit";
            this.RetriesspinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.RetriesspinEdit.Properties.IsFloatValue = false;
            this.RetriesspinEdit.Properties.Mask.EditMask = "N00";
            this.RetriesspinEdit.Size = new System.Drawing.Size(310, 20);
            this.RetriesspinEdit.StyleController = this.layoutControl1;
            toolTipTitleItem3.Text = "Reintentos";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Número de reintentos que serán realizados para ejecutar la tarea condicional si la tarea principal no se ejecuta correctamente.";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "RalleNia";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            this.RetriesspinEdit.SuperTip = superToolTip2;
            this.RetriesspinEdit.TabIndex = 11;
            // 
            // DatedateEdit
            // 
            this.DatedateEdit.EditValue = null;
            this.DatedateEdit.Location = new System.Drawing.Point(271, 85);
            this.DatedateEdit.Name = "DatedateEdit";
            this.DatedateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.DatedateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.DatedateEdit.Size = new System.Drawing.Size(310, 20);
            this.DatedateEdit.StyleController = this.layoutControl1;
            toolTipTitleItem5.Text = "Fecha";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Fecha de ejecución de la tarea.";
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "RalleNia";
            superToolTip3.Items.Add(toolTipTitleItem5);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipTitleItem6);
            this.DatedateEdit.SuperTip = superToolTip3;
            this.DatedateEdit.TabIndex = 10;
            // 
            // MonitorTimespinEdit
            // 
            this.MonitorTimespinEdit.EditValue = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.MonitorTimespinEdit.Location = new System.Drawing.Point(271, 181);
            this.MonitorTimespinEdit.Name = "MonitorTimespinEdit";
            this.MonitorTimespinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MonitorTimespinEdit.Properties.IsFloatValue = false;
            this.MonitorTimespinEdit.Properties.Mask.EditMask = "N00";
            this.MonitorTimespinEdit.Properties.MaxValue = new decimal(new int[] {
            36000,
            0,
            0,
            0});
            this.MonitorTimespinEdit.Properties.MinValue = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.MonitorTimespinEdit.Size = new System.Drawing.Size(310, 20);
            this.MonitorTimespinEdit.StyleController = this.layoutControl1;
            toolTipTitleItem7.Text = "Ejecutar cada (min)";
            toolTipItem4.LeftIndent = 6;
            toolTipItem4.Text = "Ejecuta la tarea cada N minutos después de programarla.";
            toolTipTitleItem8.LeftIndent = 6;
            toolTipTitleItem8.Text = "RalleNia";
            superToolTip4.Items.Add(toolTipTitleItem7);
            superToolTip4.Items.Add(toolTipItem4);
            superToolTip4.Items.Add(toolTipTitleItem8);
            this.MonitorTimespinEdit.SuperTip = superToolTip4;
            this.MonitorTimespinEdit.TabIndex = 9;
            // 
            // OcurrencesspinEdit
            // 
            this.OcurrencesspinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.OcurrencesspinEdit.Location = new System.Drawing.Point(271, 157);
            this.OcurrencesspinEdit.Name = "OcurrencesspinEdit";
            this.OcurrencesspinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.OcurrencesspinEdit.Properties.IsFloatValue = false;
            this.OcurrencesspinEdit.Properties.Mask.EditMask = "N00";
            this.OcurrencesspinEdit.Size = new System.Drawing.Size(310, 20);
            this.OcurrencesspinEdit.StyleController = this.layoutControl1;
            toolTipTitleItem9.Text = "Ocurrencias";
            toolTipItem5.LeftIndent = 6;
            toolTipItem5.Text = resources.GetString("toolTipItem5.Text");
            toolTipTitleItem10.LeftIndent = 6;
            toolTipTitleItem10.Text = "RalleNia";
            superToolTip5.Items.Add(toolTipTitleItem9);
            superToolTip5.Items.Add(toolTipItem5);
            superToolTip5.Items.Add(toolTipTitleItem10);
            this.OcurrencesspinEdit.SuperTip = superToolTip5;
            this.OcurrencesspinEdit.TabIndex = 8;
            // 
            // FrequencyspinEdit
            // 
            this.FrequencyspinEdit.EditValue = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.FrequencyspinEdit.Location = new System.Drawing.Point(271, 133);
            this.FrequencyspinEdit.Name = "FrequencyspinEdit";
            this.FrequencyspinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FrequencyspinEdit.Properties.IsFloatValue = false;
            this.FrequencyspinEdit.Properties.Mask.EditMask = "N00";
            this.FrequencyspinEdit.Size = new System.Drawing.Size(310, 20);
            this.FrequencyspinEdit.StyleController = this.layoutControl1;
            toolTipTitleItem11.Text = "Frecuencia";
            toolTipItem6.LeftIndent = 6;
            toolTipItem6.Text = "Indica la frecuencia de ejecutación de la tarea.\r\nEjemplo: Si es una tarea diaria y asigna 2 como frecuencia, la tarea se ejcutará cada 2 días.";
            toolTipTitleItem12.LeftIndent = 6;
            toolTipTitleItem12.Text = "RalleNia";
            superToolTip6.Items.Add(toolTipTitleItem11);
            superToolTip6.Items.Add(toolTipItem6);
            superToolTip6.Items.Add(toolTipTitleItem12);
            this.FrequencyspinEdit.SuperTip = superToolTip6;
            this.FrequencyspinEdit.TabIndex = 7;
            // 
            // TimetimeEdit
            // 
            this.TimetimeEdit.EditValue = new System.DateTime(2020, 1, 28, 0, 0, 0, 0);
            this.TimetimeEdit.Location = new System.Drawing.Point(271, 109);
            this.TimetimeEdit.Name = "TimetimeEdit";
            this.TimetimeEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.TimetimeEdit.Size = new System.Drawing.Size(310, 20);
            this.TimetimeEdit.StyleController = this.layoutControl1;
            toolTipTitleItem13.Text = "Hora de ejecución";
            toolTipItem7.LeftIndent = 6;
            toolTipItem7.Text = "Hora de ejecución de la tarea.";
            toolTipTitleItem14.LeftIndent = 6;
            toolTipTitleItem14.Text = "RalleNia";
            superToolTip7.Items.Add(toolTipTitleItem13);
            superToolTip7.Items.Add(toolTipItem7);
            superToolTip7.Items.Add(toolTipTitleItem14);
            this.TimetimeEdit.SuperTip = superToolTip7;
            this.TimetimeEdit.TabIndex = 6;
            // 
            // radioGroup1
            // 
            this.radioGroup1.Location = new System.Drawing.Point(5, 50);
            this.radioGroup1.Name = "radioGroup1";
            this.radioGroup1.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Tarea única"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Tarea diaria"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Tarea semanal", false),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Tarea mensual", false),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Monitorear tarea")});
            this.radioGroup1.Size = new System.Drawing.Size(139, 146);
            this.radioGroup1.StyleController = this.layoutControl1;
            toolTipTitleItem15.Text = "Periodicidad";
            toolTipItem8.LeftIndent = 6;
            toolTipItem8.Text = "Periodicidad de ejecución de las tareas.";
            toolTipTitleItem16.LeftIndent = 6;
            toolTipTitleItem16.Text = "RalleNia";
            superToolTip8.Items.Add(toolTipTitleItem15);
            superToolTip8.Items.Add(toolTipItem8);
            superToolTip8.Items.Add(toolTipTitleItem16);
            this.radioGroup1.SuperTip = superToolTip8;
            this.radioGroup1.TabIndex = 5;
            this.radioGroup1.SelectedIndexChanged += new System.EventHandler(this.radioGroup1_SelectedIndexChanged);
            // 
            // QuitarTareaCondsimpleButton
            // 
            this.QuitarTareaCondsimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("QuitarTareaCondsimpleButton.ImageOptions.Image")));
            this.QuitarTareaCondsimpleButton.Location = new System.Drawing.Point(564, 344);
            this.QuitarTareaCondsimpleButton.Name = "QuitarTareaCondsimpleButton";
            this.QuitarTareaCondsimpleButton.Size = new System.Drawing.Size(26, 22);
            this.QuitarTareaCondsimpleButton.StyleController = this.layoutControl1;
            toolTipTitleItem17.Text = "Quitar";
            toolTipItem9.LeftIndent = 6;
            toolTipItem9.Text = "Quita la tarea condicional seleccionada.";
            toolTipTitleItem18.LeftIndent = 6;
            toolTipTitleItem18.Text = "RalleNia";
            superToolTip9.Items.Add(toolTipTitleItem17);
            superToolTip9.Items.Add(toolTipItem9);
            superToolTip9.Items.Add(toolTipTitleItem18);
            this.QuitarTareaCondsimpleButton.SuperTip = superToolTip9;
            this.QuitarTareaCondsimpleButton.TabIndex = 24;
            this.QuitarTareaCondsimpleButton.Click += new System.EventHandler(this.QuitarTareaCondsimpleButton_Click);
            // 
            // AgregarTareaCondsimpleButton
            // 
            this.AgregarTareaCondsimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("AgregarTareaCondsimpleButton.ImageOptions.Image")));
            this.AgregarTareaCondsimpleButton.Location = new System.Drawing.Point(564, 318);
            this.AgregarTareaCondsimpleButton.Name = "AgregarTareaCondsimpleButton";
            this.AgregarTareaCondsimpleButton.Size = new System.Drawing.Size(26, 22);
            this.AgregarTareaCondsimpleButton.StyleController = this.layoutControl1;
            toolTipTitleItem19.Text = "Agregar";
            toolTipItem10.LeftIndent = 6;
            toolTipItem10.Text = "Agrega una tarea condicional";
            toolTipTitleItem20.LeftIndent = 6;
            toolTipTitleItem20.Text = "RalleNia";
            superToolTip10.Items.Add(toolTipTitleItem19);
            superToolTip10.Items.Add(toolTipItem10);
            superToolTip10.Items.Add(toolTipTitleItem20);
            this.AgregarTareaCondsimpleButton.SuperTip = superToolTip10;
            this.AgregarTareaCondsimpleButton.TabIndex = 23;
            this.AgregarTareaCondsimpleButton.Click += new System.EventHandler(this.AgregarTareaCondsimpleButton_Click);
            // 
            // ConditionalTasksgridControl
            // 
            this.ConditionalTasksgridControl.Location = new System.Drawing.Point(8, 318);
            this.ConditionalTasksgridControl.MainView = this.ConditionalTasksgridView;
            this.ConditionalTasksgridControl.MenuManager = this.ribbonControl1;
            this.ConditionalTasksgridControl.Name = "ConditionalTasksgridControl";
            this.ConditionalTasksgridControl.Size = new System.Drawing.Size(552, 128);
            this.ConditionalTasksgridControl.TabIndex = 20;
            this.ConditionalTasksgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ConditionalTasksgridView});
            // 
            // ConditionalTasksgridView
            // 
            this.ConditionalTasksgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.aTaskKeygridColumn,
            this.aTaskTypegridColumn,
            this.aTaskDescriptiongridColumn,
            this.aConditiongridColumn,
            this.aConditionDescriptiongridColumn});
            this.ConditionalTasksgridView.GridControl = this.ConditionalTasksgridControl;
            this.ConditionalTasksgridView.Name = "ConditionalTasksgridView";
            this.ConditionalTasksgridView.OptionsBehavior.Editable = false;
            this.ConditionalTasksgridView.OptionsBehavior.ReadOnly = true;
            this.ConditionalTasksgridView.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.ConditionalTasksgridView.OptionsSelection.EnableAppearanceFocusedRow = false;
            this.ConditionalTasksgridView.OptionsView.ShowFooter = true;
            this.ConditionalTasksgridView.OptionsView.ShowGroupPanel = false;
            this.ConditionalTasksgridView.CustomDrawCell += new DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventHandler(this.ConditionalTasksgridView_CustomDrawCell);
            this.ConditionalTasksgridView.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.ConditionalTasksgridView_RowStyle);
            this.ConditionalTasksgridView.DoubleClick += new System.EventHandler(this.ConditionalTasksgridView_DoubleClick);
            // 
            // aTaskKeygridColumn
            // 
            this.aTaskKeygridColumn.Caption = "Clave de tarea";
            this.aTaskKeygridColumn.FieldName = "TaskKey";
            this.aTaskKeygridColumn.Name = "aTaskKeygridColumn";
            // 
            // aTaskTypegridColumn
            // 
            this.aTaskTypegridColumn.Caption = "Tipo de tarea";
            this.aTaskTypegridColumn.FieldName = "TaskType";
            this.aTaskTypegridColumn.Name = "aTaskTypegridColumn";
            this.aTaskTypegridColumn.Visible = true;
            this.aTaskTypegridColumn.VisibleIndex = 0;
            this.aTaskTypegridColumn.Width = 40;
            // 
            // aTaskDescriptiongridColumn
            // 
            this.aTaskDescriptiongridColumn.Caption = "Tarea";
            this.aTaskDescriptiongridColumn.FieldName = "TaskDescription";
            this.aTaskDescriptiongridColumn.Name = "aTaskDescriptiongridColumn";
            this.aTaskDescriptiongridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "TaskDescription", "{0}")});
            this.aTaskDescriptiongridColumn.Visible = true;
            this.aTaskDescriptiongridColumn.VisibleIndex = 1;
            this.aTaskDescriptiongridColumn.Width = 227;
            // 
            // aConditiongridColumn
            // 
            this.aConditiongridColumn.Caption = "Clave de condición";
            this.aConditiongridColumn.FieldName = "Condition";
            this.aConditiongridColumn.Name = "aConditiongridColumn";
            // 
            // aConditionDescriptiongridColumn
            // 
            this.aConditionDescriptiongridColumn.Caption = "Condición";
            this.aConditionDescriptiongridColumn.FieldName = "ConditionDescription";
            this.aConditionDescriptiongridColumn.Name = "aConditionDescriptiongridColumn";
            this.aConditionDescriptiongridColumn.Visible = true;
            this.aConditionDescriptiongridColumn.VisibleIndex = 2;
            this.aConditionDescriptiongridColumn.Width = 229;
            // 
            // QuitarTareaCondIndsimpleButton
            // 
            this.QuitarTareaCondIndsimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("QuitarTareaCondIndsimpleButton.ImageOptions.Image")));
            this.QuitarTareaCondIndsimpleButton.Location = new System.Drawing.Point(564, 344);
            this.QuitarTareaCondIndsimpleButton.Name = "QuitarTareaCondIndsimpleButton";
            this.QuitarTareaCondIndsimpleButton.Size = new System.Drawing.Size(26, 22);
            this.QuitarTareaCondIndsimpleButton.StyleController = this.layoutControl1;
            toolTipTitleItem21.Text = "Quitar";
            toolTipItem11.LeftIndent = 6;
            toolTipItem11.Text = "Quita la tarea condicional seleccionada.";
            toolTipTitleItem22.LeftIndent = 6;
            toolTipTitleItem22.Text = "RalleNia";
            superToolTip11.Items.Add(toolTipTitleItem21);
            superToolTip11.Items.Add(toolTipItem11);
            superToolTip11.Items.Add(toolTipTitleItem22);
            this.QuitarTareaCondIndsimpleButton.SuperTip = superToolTip11;
            this.QuitarTareaCondIndsimpleButton.TabIndex = 28;
            this.QuitarTareaCondIndsimpleButton.Click += new System.EventHandler(this.QuitarTareaCondIndsimpleButton_Click);
            // 
            // AgregarTareaCondIndsimpleButton
            // 
            this.AgregarTareaCondIndsimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("AgregarTareaCondIndsimpleButton.ImageOptions.Image")));
            this.AgregarTareaCondIndsimpleButton.Location = new System.Drawing.Point(564, 318);
            this.AgregarTareaCondIndsimpleButton.Name = "AgregarTareaCondIndsimpleButton";
            this.AgregarTareaCondIndsimpleButton.Size = new System.Drawing.Size(26, 22);
            this.AgregarTareaCondIndsimpleButton.StyleController = this.layoutControl1;
            toolTipTitleItem23.Text = "Agregar";
            toolTipItem12.LeftIndent = 6;
            toolTipItem12.Text = "Agrega una tarea condicional.";
            toolTipTitleItem24.LeftIndent = 6;
            toolTipTitleItem24.Text = "RalleNia";
            superToolTip12.Items.Add(toolTipTitleItem23);
            superToolTip12.Items.Add(toolTipItem12);
            superToolTip12.Items.Add(toolTipTitleItem24);
            this.AgregarTareaCondIndsimpleButton.SuperTip = superToolTip12;
            this.AgregarTareaCondIndsimpleButton.TabIndex = 27;
            this.AgregarTareaCondIndsimpleButton.Click += new System.EventHandler(this.AgregarTareaCondIndsimpleButton_Click);
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem12,
            this.emptySpaceItem2,
            this.layoutControlGroup3,
            this.layoutControlItem2,
            this.layoutControlGroup2,
            this.emptySpaceItem3,
            this.layoutControlItem11});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Padding = new DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0);
            this.layoutControlGroup1.Size = new System.Drawing.Size(598, 497);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem12
            // 
            this.layoutControlItem12.Control = this.AceptarsimpleButton;
            this.layoutControlItem12.Location = new System.Drawing.Point(358, 471);
            this.layoutControlItem12.MaxSize = new System.Drawing.Size(120, 26);
            this.layoutControlItem12.MinSize = new System.Drawing.Size(120, 26);
            this.layoutControlItem12.Name = "layoutControlItem12";
            this.layoutControlItem12.Size = new System.Drawing.Size(120, 26);
            this.layoutControlItem12.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem12.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem12.TextVisible = false;
            // 
            // emptySpaceItem2
            // 
            this.emptySpaceItem2.AllowHotTrack = false;
            this.emptySpaceItem2.Location = new System.Drawing.Point(0, 471);
            this.emptySpaceItem2.Name = "emptySpaceItem2";
            this.emptySpaceItem2.Size = new System.Drawing.Size(358, 26);
            this.emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlGroup3
            // 
            this.layoutControlGroup3.ExpandButtonVisible = true;
            this.layoutControlGroup3.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.SemanaltabbedControlGroup,
            this.layoutControlItem3});
            this.layoutControlGroup3.Location = new System.Drawing.Point(0, 24);
            this.layoutControlGroup3.Name = "layoutControlGroup3";
            this.layoutControlGroup3.Padding = new DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0);
            this.layoutControlGroup3.Size = new System.Drawing.Size(598, 242);
            this.layoutControlGroup3.Text = "Periodicidad";
            // 
            // SemanaltabbedControlGroup
            // 
            this.SemanaltabbedControlGroup.Location = new System.Drawing.Point(143, 0);
            this.SemanaltabbedControlGroup.Name = "SemanaltabbedControlGroup";
            this.SemanaltabbedControlGroup.SelectedTabPage = this.DiarialayoutControlGroup;
            this.SemanaltabbedControlGroup.Size = new System.Drawing.Size(449, 215);
            this.SemanaltabbedControlGroup.TabPages.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.DiarialayoutControlGroup});
            // 
            // DiarialayoutControlGroup
            // 
            this.DiarialayoutControlGroup.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.TimelayoutControlItem,
            this.FrequencylayoutControlItem,
            this.OcurrencelayoutControlItem,
            this.MonitorTimelayoutControlItem,
            this.DatelayoutControlItem,
            this.RetrylayoutControlItem,
            this.RetryTimelayoutControlItem});
            this.DiarialayoutControlGroup.Location = new System.Drawing.Point(0, 0);
            this.DiarialayoutControlGroup.Name = "DiarialayoutControlGroup";
            this.DiarialayoutControlGroup.Size = new System.Drawing.Size(425, 168);
            this.DiarialayoutControlGroup.Text = "Programar tarea";
            // 
            // TimelayoutControlItem
            // 
            this.TimelayoutControlItem.AppearanceItemCaption.Options.UseTextOptions = true;
            this.TimelayoutControlItem.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.TimelayoutControlItem.Control = this.TimetimeEdit;
            this.TimelayoutControlItem.Location = new System.Drawing.Point(0, 24);
            this.TimelayoutControlItem.Name = "TimelayoutControlItem";
            this.TimelayoutControlItem.Size = new System.Drawing.Size(425, 24);
            this.TimelayoutControlItem.Text = "Hora de ejecución:";
            this.TimelayoutControlItem.TextSize = new System.Drawing.Size(108, 13);
            this.TimelayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // FrequencylayoutControlItem
            // 
            this.FrequencylayoutControlItem.AppearanceItemCaption.Options.UseTextOptions = true;
            this.FrequencylayoutControlItem.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.FrequencylayoutControlItem.Control = this.FrequencyspinEdit;
            this.FrequencylayoutControlItem.Location = new System.Drawing.Point(0, 48);
            this.FrequencylayoutControlItem.Name = "FrequencylayoutControlItem";
            this.FrequencylayoutControlItem.Size = new System.Drawing.Size(425, 24);
            this.FrequencylayoutControlItem.Text = "Frecuencia:";
            this.FrequencylayoutControlItem.TextSize = new System.Drawing.Size(108, 13);
            this.FrequencylayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // OcurrencelayoutControlItem
            // 
            this.OcurrencelayoutControlItem.AppearanceItemCaption.Options.UseTextOptions = true;
            this.OcurrencelayoutControlItem.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.OcurrencelayoutControlItem.Control = this.OcurrencesspinEdit;
            this.OcurrencelayoutControlItem.Location = new System.Drawing.Point(0, 72);
            this.OcurrencelayoutControlItem.Name = "OcurrencelayoutControlItem";
            this.OcurrencelayoutControlItem.Size = new System.Drawing.Size(425, 24);
            this.OcurrencelayoutControlItem.Text = "Ocurrencias:";
            this.OcurrencelayoutControlItem.TextSize = new System.Drawing.Size(108, 13);
            this.OcurrencelayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // MonitorTimelayoutControlItem
            // 
            this.MonitorTimelayoutControlItem.AppearanceItemCaption.Options.UseTextOptions = true;
            this.MonitorTimelayoutControlItem.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.MonitorTimelayoutControlItem.Control = this.MonitorTimespinEdit;
            this.MonitorTimelayoutControlItem.Location = new System.Drawing.Point(0, 96);
            this.MonitorTimelayoutControlItem.Name = "MonitorTimelayoutControlItem";
            this.MonitorTimelayoutControlItem.Size = new System.Drawing.Size(425, 24);
            this.MonitorTimelayoutControlItem.Text = "Ejecutar cada (min):";
            this.MonitorTimelayoutControlItem.TextSize = new System.Drawing.Size(108, 13);
            this.MonitorTimelayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // DatelayoutControlItem
            // 
            this.DatelayoutControlItem.AppearanceItemCaption.Options.UseTextOptions = true;
            this.DatelayoutControlItem.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.DatelayoutControlItem.Control = this.DatedateEdit;
            this.DatelayoutControlItem.Location = new System.Drawing.Point(0, 0);
            this.DatelayoutControlItem.Name = "DatelayoutControlItem";
            this.DatelayoutControlItem.Size = new System.Drawing.Size(425, 24);
            this.DatelayoutControlItem.Text = "Fecha:";
            this.DatelayoutControlItem.TextSize = new System.Drawing.Size(108, 13);
            this.DatelayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // RetrylayoutControlItem
            // 
            this.RetrylayoutControlItem.AppearanceItemCaption.Options.UseTextOptions = true;
            this.RetrylayoutControlItem.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.RetrylayoutControlItem.Control = this.RetriesspinEdit;
            this.RetrylayoutControlItem.Location = new System.Drawing.Point(0, 120);
            this.RetrylayoutControlItem.Name = "RetrylayoutControlItem";
            this.RetrylayoutControlItem.Size = new System.Drawing.Size(425, 24);
            this.RetrylayoutControlItem.Text = "Reintentos:";
            this.RetrylayoutControlItem.TextSize = new System.Drawing.Size(108, 13);
            // 
            // RetryTimelayoutControlItem
            // 
            this.RetryTimelayoutControlItem.AppearanceItemCaption.Options.UseTextOptions = true;
            this.RetryTimelayoutControlItem.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.RetryTimelayoutControlItem.Control = this.RetryTimespinEdit;
            this.RetryTimelayoutControlItem.Location = new System.Drawing.Point(0, 144);
            this.RetryTimelayoutControlItem.Name = "RetryTimelayoutControlItem";
            this.RetryTimelayoutControlItem.Size = new System.Drawing.Size(425, 24);
            this.RetryTimelayoutControlItem.Text = "Reintentar cada (min):";
            this.RetryTimelayoutControlItem.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.radioGroup1;
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem3.MaxSize = new System.Drawing.Size(0, 150);
            this.layoutControlItem3.MinSize = new System.Drawing.Size(54, 150);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(143, 215);
            this.layoutControlItem3.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem3.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem3.TextVisible = false;
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.layoutControlItem2.AppearanceItemCaption.Options.UseForeColor = true;
            this.layoutControlItem2.AppearanceItemCaption.Options.UseTextOptions = true;
            this.layoutControlItem2.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.layoutControlItem2.Control = this.TareasctrL_Tasks;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem2.MaxSize = new System.Drawing.Size(0, 24);
            this.layoutControlItem2.MinSize = new System.Drawing.Size(215, 24);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(598, 24);
            this.layoutControlItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem2.Text = "Tarea a ejecutar:";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlGroup2
            // 
            this.layoutControlGroup2.ExpandButtonVisible = true;
            this.layoutControlGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.tabbedControlGroup1});
            this.layoutControlGroup2.Location = new System.Drawing.Point(0, 266);
            this.layoutControlGroup2.Name = "layoutControlGroup2";
            this.layoutControlGroup2.Padding = new DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0);
            this.layoutControlGroup2.Size = new System.Drawing.Size(598, 188);
            this.layoutControlGroup2.Text = "Tarea condicional";
            // 
            // tabbedControlGroup1
            // 
            this.tabbedControlGroup1.AppearanceTabPage.HeaderActive.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline);
            this.tabbedControlGroup1.AppearanceTabPage.HeaderActive.Options.UseFont = true;
            this.tabbedControlGroup1.Location = new System.Drawing.Point(0, 0);
            this.tabbedControlGroup1.Name = "tabbedControlGroup1";
            this.tabbedControlGroup1.Padding = new DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0);
            this.tabbedControlGroup1.SelectedTabPage = this.layoutControlGroup4;
            this.tabbedControlGroup1.Size = new System.Drawing.Size(592, 161);
            this.tabbedControlGroup1.TabPages.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlGroup4,
            this.layoutControlGroup5});
            this.tabbedControlGroup1.Text = "Tareas condicionales";
            // 
            // layoutControlGroup4
            // 
            this.layoutControlGroup4.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem4,
            this.layoutControlItem5,
            this.layoutControlItem6,
            this.emptySpaceItem1});
            this.layoutControlGroup4.Location = new System.Drawing.Point(0, 0);
            this.layoutControlGroup4.Name = "layoutControlGroup4";
            this.layoutControlGroup4.Size = new System.Drawing.Size(586, 132);
            this.layoutControlGroup4.Text = "General";
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.ConditionalTasksgridControl;
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(556, 132);
            this.layoutControlItem4.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem4.TextVisible = false;
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.AgregarTareaCondsimpleButton;
            this.layoutControlItem5.Location = new System.Drawing.Point(556, 0);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(30, 26);
            this.layoutControlItem5.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem5.TextVisible = false;
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.Control = this.QuitarTareaCondsimpleButton;
            this.layoutControlItem6.Location = new System.Drawing.Point(556, 26);
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Size = new System.Drawing.Size(30, 26);
            this.layoutControlItem6.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem6.TextVisible = false;
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.Location = new System.Drawing.Point(556, 52);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(30, 80);
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlGroup5
            // 
            this.layoutControlGroup5.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem8,
            this.layoutControlItem7,
            this.layoutControlItem1,
            this.emptySpaceItem4});
            this.layoutControlGroup5.Location = new System.Drawing.Point(0, 0);
            this.layoutControlGroup5.Name = "layoutControlGroup5";
            this.layoutControlGroup5.Size = new System.Drawing.Size(586, 132);
            this.layoutControlGroup5.Text = "Por tarea";
            this.layoutControlGroup5.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem8
            // 
            this.layoutControlItem8.Control = this.ConditionalTaskIndgridControl;
            this.layoutControlItem8.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem8.Name = "layoutControlItem8";
            this.layoutControlItem8.Size = new System.Drawing.Size(556, 132);
            this.layoutControlItem8.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem8.TextVisible = false;
            // 
            // layoutControlItem7
            // 
            this.layoutControlItem7.Control = this.AgregarTareaCondIndsimpleButton;
            this.layoutControlItem7.Location = new System.Drawing.Point(556, 0);
            this.layoutControlItem7.Name = "layoutControlItem7";
            this.layoutControlItem7.Size = new System.Drawing.Size(30, 26);
            this.layoutControlItem7.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem7.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.QuitarTareaCondIndsimpleButton;
            this.layoutControlItem1.Location = new System.Drawing.Point(556, 26);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(30, 26);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // emptySpaceItem4
            // 
            this.emptySpaceItem4.AllowHotTrack = false;
            this.emptySpaceItem4.Location = new System.Drawing.Point(556, 52);
            this.emptySpaceItem4.Name = "emptySpaceItem4";
            this.emptySpaceItem4.Size = new System.Drawing.Size(30, 80);
            this.emptySpaceItem4.TextSize = new System.Drawing.Size(0, 0);
            // 
            // emptySpaceItem3
            // 
            this.emptySpaceItem3.AllowHotTrack = false;
            this.emptySpaceItem3.Location = new System.Drawing.Point(0, 454);
            this.emptySpaceItem3.Name = "emptySpaceItem3";
            this.emptySpaceItem3.Size = new System.Drawing.Size(598, 17);
            this.emptySpaceItem3.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem11
            // 
            this.layoutControlItem11.Control = this.CancelarsimpleButton;
            this.layoutControlItem11.Location = new System.Drawing.Point(478, 471);
            this.layoutControlItem11.MaxSize = new System.Drawing.Size(120, 26);
            this.layoutControlItem11.MinSize = new System.Drawing.Size(120, 26);
            this.layoutControlItem11.Name = "layoutControlItem11";
            this.layoutControlItem11.Size = new System.Drawing.Size(120, 26);
            this.layoutControlItem11.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem11.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem11.TextVisible = false;
            // 
            // ScheduleTaskForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(598, 579);
            this.Controls.Add(this.layoutControl1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.IconOptions.ShowIcon = false;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "xSZC130010";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Programar tarea";
            this.Load += new System.EventHandler(this.ScheduleTaskForm_Load);
            this.Controls.SetChildIndex(this.ribbonControl1, 0);
            this.Controls.SetChildIndex(this.layoutControl1, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConditionsgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConditionalTaskIndgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TaskgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.RetryTimespinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RetriesspinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DatedateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DatedateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonitorTimespinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OcurrencesspinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FrequencyspinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimetimeEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.radioGroup1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConditionalTasksgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConditionalTasksgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem12)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SemanaltabbedControlGroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DiarialayoutControlGroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimelayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FrequencylayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OcurrencelayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonitorTimelayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DatelayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RetrylayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RetryTimelayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabbedControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem11)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        /// <summary>
        /// The order of its five items is what Load relies on when it maps indexes to ePeriodicidad
        /// values.
        /// </summary>
        private DevExpress.XtraEditors.RadioGroup radioGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.TabbedControlGroup SemanaltabbedControlGroup;
        private DevExpress.XtraLayout.LayoutControlGroup DiarialayoutControlGroup;
        private DevExpress.XtraEditors.SpinEdit OcurrencesspinEdit;
        private DevExpress.XtraEditors.SpinEdit FrequencyspinEdit;
        private DevExpress.XtraEditors.TimeEdit TimetimeEdit;
        private DevExpress.XtraLayout.LayoutControlItem TimelayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem FrequencylayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem OcurrencelayoutControlItem;
        private DevExpress.XtraEditors.SpinEdit MonitorTimespinEdit;
        private DevExpress.XtraLayout.LayoutControlItem MonitorTimelayoutControlItem;
        private DevExpress.XtraEditors.SpinEdit RetriesspinEdit;
        private DevExpress.XtraEditors.DateEdit DatedateEdit;
        private DevExpress.XtraLayout.LayoutControlItem DatelayoutControlItem;
        /// <summary>
        /// Not touched by radioGroup1_SelectedIndexChanged, so the retries field stays visible for
        /// every periodicity.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControlItem RetrylayoutControlItem;
        private DevExpress.XtraEditors.SpinEdit RetryTimespinEdit;
        /// <summary>
        /// Hidden only when Monitoreo is selected.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControlItem RetryTimelayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup2;
        private DevExpress.XtraEditors.SimpleButton CancelarsimpleButton;
        private DevExpress.XtraEditors.SimpleButton AceptarsimpleButton;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem11;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem12;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup3;
        private DevExpress.XtraGrid.GridControl ConditionalTasksgridControl;
        private DevExpress.XtraEditors.SimpleButton QuitarTareaCondsimpleButton;
        private DevExpress.XtraGrid.Views.Grid.GridView ConditionalTasksgridView;
        private DevExpress.XtraGrid.Columns.GridColumn aTaskKeygridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn aConditiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn aTaskDescriptiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn aConditionDescriptiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn aTaskTypegridColumn;
        /// <summary>
        /// Task selector. Its SelectedTaskKey is bound to ScheduledTaskInfo.TaskKey, and it is
        /// disabled when an existing schedule is being edited.
        /// </summary>
        private ServerZero.Controls.CTRL_Tasks TareasctrL_Tasks;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraEditors.SimpleButton QuitarTareaCondIndsimpleButton;
        private DevExpress.XtraEditors.SimpleButton AgregarTareaCondIndsimpleButton;
        /// <summary>
        /// Master-detail grid: TaskgridView lists the subtasks and ConditionsgridView shows each
        /// subtask's conditions through the "Condiciones" relation.
        /// </summary>
        private DevExpress.XtraGrid.GridControl ConditionalTaskIndgridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView TaskgridView;
        private DevExpress.XtraLayout.TabbedControlGroup tabbedControlGroup1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup4;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        /// <summary>
        /// The "Por tarea" tab, shown only while the selected task's type is Compuesta.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup5;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem7;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem8;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraEditors.SimpleButton AgregarTareaCondsimpleButton;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem4;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem3;
        private DevExpress.XtraGrid.Columns.GridColumn bTaskKeygridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn bTaskTypegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn bTaskDescriptiongridColumn;
        /// <summary>
        /// Detail template created for each expanded subtask row. Handlers receive the actual child
        /// view as sender, which is why the per-row handlers cast sender instead of using this
        /// field.
        /// </summary>
        private DevExpress.XtraGrid.Views.Grid.GridView ConditionsgridView;
        private DevExpress.XtraGrid.Columns.GridColumn cTaskKeygridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn cTaskTypegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn cTaskDescriptiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn cConditiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn cConditionDescriptiongridColumn;

        #endregion

    }
}
