/*
 * A task picker for forms: a popup editor that hosts a task grid. Clicking a row in the grid
 * stores that task's description, sets the row's key as the edit value and closes the popup. The
 * edit-value handler then copies the key into SelectedTaskKey and the description into
 * DisplayText, which the editor shows in place of the raw key, and re-raises EditValueChanged to
 * the owner. Call SetDataSource before SetSelectedTaskKey or opening the popup, because both look
 * rows up in the grid's data table.
 */
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraGrid.Views.Grid;
using ServerZeroCore.Global;
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace ServerZero.Controls
{
    public partial class CTRL_Tasks : UserControl
    {
        #region Propiedades

        /// <summary>
        /// The text the editor shows through CustomDisplayText, which is normally the task
        /// description rather than its key.
        /// </summary>
        public string DisplayText { get; set; }
        // Never null: a null could not be written back through the data binding to a schedule's
        // TaskKey, and the failed validation would keep the window from closing.
        public string SelectedTaskKey { get => selectedTaskKey ?? string.Empty; set => selectedTaskKey = value; }
        private string selectedTaskKey;

        #endregion Propiedades

        #region Variables

        /// <summary>
        /// The last description found, either by a row click or by SetSelectedTaskKey. The
        /// edit-value handler copies it into DisplayText, so it must be set before EditValue
        /// changes.
        /// </summary>
        private string SelectedTaskDescription;

        #endregion Variables

        #region Eventos

        public delegate void EditValueChangedHandler(object sender, EventArgs e);

        /// <summary>
        /// Raised only after SelectedTaskKey and DisplayText hold the new value, so subscribers can
        /// read them.
        /// </summary>
        public event EditValueChangedHandler EditValueChanged;

        #endregion Eventos

        #region Constructor

        public CTRL_Tasks()
        {
            InitializeComponent();
        }

        #endregion Constructor

        #region Eventos load

        private void CTRL_Tasks_Load(object sender, EventArgs e)
        {
            ctrL_TasksGrid1.TareasgridView.Click += TareasgridView_Click;
        }

        #endregion Eventos load

        #region Metodos

        private void TareasgridView_Click(object sender, EventArgs e)
        {
            try
            {
                // Returns the handle of whatever lies under the mouse, which may be a header or
                // empty space; IsValidRowHandle skips those.
                var m_rowHandle = Global.Funciones.GetRowHandle(ctrL_TasksGrid1.TareasgridView);
                if (ctrL_TasksGrid1.TareasgridView.IsValidRowHandle(m_rowHandle))
                {
                    // The description is stored before EditValue is assigned, so the change
                    // handler that fires on assignment shows the new text and not the old one.
                    SelectedTaskDescription = (string)ctrL_TasksGrid1.TareasgridView.GetRowCellValue(m_rowHandle, "TaskDescription");
                    TaskpopupContainerEdit.EditValue = (string)ctrL_TasksGrid1.TareasgridView.GetRowCellValue(m_rowHandle, "Key");
                    SelectedTaskKey = TaskpopupContainerEdit.EditValue.ToString();
                    TaskpopupContainerEdit.ClosePopup();
                }
            }
            catch (Exception ex)
            {
                // Errors are shown in a message box rather than thrown out of the click event.
                MessageBox.Show(string.Format("TareasgridView_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        #endregion Metodos

        #region Metodos Public

        public void SetDataSource(ServerZeroCore.DS_Configuration.TaskDataTable Tasks)
        {
            this.ctrL_TasksGrid1.SetDataSource(Tasks);
        }

        public void SetSelectedTaskKey(string TaskKey)
        {
            // If no table is bound yet, or it is empty, the lookup is skipped. EditValue is still
            // set, but the shown text stays whatever SelectedTaskDescription last held.
            var m_teaTable = ctrL_TasksGrid1.TareasgridControl.DataSource as ServerZeroCore.DS_Configuration.TaskDataTable;
            if (m_teaTable != null && m_teaTable.Rows.Count > 0)
            {
                // Single quotes are doubled for the DataTable.Select filter, so key A'B becomes
                // Key='A''B'; a null key filters on ''.
                DataRow[] m_DataRow = m_teaTable.Select(string.Format("{0}='{1}'", "Key", (TaskKey ?? string.Empty).Replace("'", "''")));
                if (m_DataRow != null && m_DataRow.Length > 0)
                {
                    SelectedTaskDescription = m_DataRow[0]["TaskDescription"].ToString();
                    DisplayText = SelectedTaskDescription;
                }
            }
            // Assigned after the description so that the edit-value handler picks up the matching
            // text.
            TaskpopupContainerEdit.EditValue = TaskKey;
        }

        public void ShowPopup()
        {
            TaskpopupContainerEdit.ShowPopup();
        }


        #endregion Metodos Public

        #region Eventos TareasgridView

        /// <summary>
        /// Paints a selected or focused row light blue with black text; HighPriority makes this
        /// appearance win over the view's own. Failures are ignored so that drawing goes on.
        /// </summary>
        private void TareasgridView_RowStyle(object sender, RowStyleEventArgs e)
        {
            try
            {
                GridView View = sender as GridView;
                if (View.IsRowSelected(e.RowHandle) || (View.FocusedRowHandle == e.RowHandle))
                {
                    e.Appearance.BackColor = Color.FromArgb(220, 220, 255);
                    e.Appearance.ForeColor = Color.Black;
                    e.HighPriority = true;
                }
            }
            catch
            {
            }
        }

        #endregion Eventos TareasgridView

        #region Eventos TaskpopupContainerEdit

        private void TaskpopupContainerEdit_EditValueChanged(object sender, EventArgs e)
        {
            if (TaskpopupContainerEdit.EditValue != null)
            {
                SelectedTaskKey = TaskpopupContainerEdit.EditValue.ToString();
            }
            else
            {
                // The getter turns this null into an empty string.
                SelectedTaskKey = null;
            }
            DisplayText = SelectedTaskDescription;

            if (EditValueChanged != null)
            {
                EditValueChanged(sender, e);
            }
        }

        private void TaskpopupContainerEdit_CustomDisplayText(object sender, CustomDisplayTextEventArgs e)
        {
            e.DisplayText = DisplayText;
        }

        private void TaskpopupContainerEdit_Popup(object sender, EventArgs e)
        {
            try
            {
                // Before the popup shows, the grid moves focus to the row of the current key, so
                // the list opens on the chosen task.
                if (TaskpopupContainerEdit.EditValue != null && !string.IsNullOrWhiteSpace(TaskpopupContainerEdit.EditValue.ToString()))
                {
                    var m_teaTable = ctrL_TasksGrid1.TareasgridControl.DataSource as ServerZeroCore.DS_Configuration.TaskDataTable;
                    if (m_teaTable != null && m_teaTable.Rows.Count > 0)
                    {
                        var m_tareaRow = m_teaTable.Select(string.Format("{0}='{1}'", "Key", TaskpopupContainerEdit.EditValue.ToString().Replace("'", "''")));
                        if (m_tareaRow != null && m_tareaRow.Length > 0)
                        {
                            // IndexOf gives the row's position in the table; GetRowHandle turns
                            // that data-source index into the view's handle, which can differ once
                            // the view is sorted.
                            var m_Index = m_teaTable.Rows.IndexOf(m_tareaRow[0]);
                            var m_rowHandle = ctrL_TasksGrid1.TareasgridView.GetRowHandle(m_Index);
                            // Clearing first leaves only the focused row highlighted.
                            ctrL_TasksGrid1.TareasgridView.ClearSelection();
                            if (ctrL_TasksGrid1.TareasgridView.IsValidRowHandle(m_rowHandle))
                            {
                                ctrL_TasksGrid1.TareasgridView.FocusedRowHandle = m_rowHandle;
                            }
                        }
                    }
                }
            }
            catch
            {
            }
        }

        #endregion Eventos TaskpopupContainerEdit
    }
}
