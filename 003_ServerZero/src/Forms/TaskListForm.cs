/*
 * Shows the configured tasks in a read-only grid and lets the user add, edit, delete and schedule
 * them from ribbon buttons. The grid is bound on Load to the Task table of the configuration
 * object given to the constructor, and every handler and child form shares that same object.
 * Adding and editing both end in TaskSelector, which picks an editor form by task type and hands
 * it to PerformTaskForm to be positioned, filled and shown modally. Editing, deleting and
 * scheduling find their target through GetSelectedRow. Each button handler clears bEnableEvents
 * while it runs, so another click arriving meanwhile is ignored.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraGrid.Views.Base;
using ServerZero.Forms.BaseForms;
using ServerZero.Forms.Tasks;
using ServerZero.Global;
using ServerZeroCore;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZero.Forms
{
    public class TaskListForm : xDefaulForm
    {
        /// <summary>
        /// Configuration object received from the caller. It supplies the grid rows, loads and
        /// deletes tasks, and is passed into every child form this list opens.
        /// </summary>
        CLS_Configuration_BAL ConfigurationBal;

        private System.ComponentModel.IContainer components = null;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem AgregarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem EditarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem EliminarbarButtonItem;
        private DevExpress.XtraGrid.GridControl TareasgridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView TareasgridView;
        private DevExpress.XtraGrid.Columns.GridColumn TaskKeygridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TaskTypegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TaskDescriptiongridColumn;
        private DevExpress.XtraBars.BarButtonItem ScheduleTaskbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;

        public TaskListForm(CLS_Configuration_BAL ConfigurationBal)
        {
            // If designer setup throws, the error is shown and the form closes itself, so the
            // caller may receive a form that is already closed.
            try
            {
                InitializeComponent();
                FormNamebarStaticItem.Caption = Name;
                this.ConfigurationBal = ConfigurationBal;
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("{0}: {1}", "TaskListForm", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                Close();
            }
        }

        private void TaskListForm_Load(object sender, EventArgs e)
        {
            try
            {
                // The grid shows the Task table directly, so the rows it lists are whatever that
                // table holds when the form loads.
                TareasgridControl.DataSource = ConfigurationBal.Configuration.Task;
                // Gives the TaskType column the editor built by Funciones, so the stored type
                // value is displayed through that editor instead of as a raw value.
                TaskTypegridColumn.ColumnEdit = Funciones.GetTaskTypesrepositoryItemImageComboBox();
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("{0}: {1}", "TaskListForm_Load", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void AgregarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // bEnableEvents acts as a re-entry guard: it is false while a handler is running, and
            // the finally block restores it even when an exception occurs.
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    using (xSZC120010 frmSelector = new xSZC120010())
                    {
                        if (frmSelector.ShowDialog() == DialogResult.OK)
                        {
                            // A null TaskInfo tells PerformTaskForm to leave the editor's TaskInfo
                            // unset, which makes this a new task. The selector is passed as the
                            // parent because it has not been disposed yet inside the using block,
                            // so its position and size are still readable for centering.
                            TaskSelector(frmSelector.TaskTypeSelected, null, frmSelector);
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(String.Format("{0}: {1}", "AgregarbarButtonItem_ItemClick", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void EditarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    DS_Configuration.TaskRow SelectedTaskRow = GetSelectedRow();
                    if (SelectedTaskRow == null)
                    {
                        MessageBox.Show(String.Format("{0}", "Na ha seleccionado una tarea."), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
                    // The data row is converted to an entity by the configuration object before it
                    // reaches the editor form.
                    CLS_Task_Info TaskInfo = ConfigurationBal.GetEntityTask(SelectedTaskRow);
                    // The stored TaskType value is cast straight to eTipoTarea. A value with no
                    // matching case reaches the default branch of TaskSelector and only shows a
                    // message.
                    TaskSelector((eTipoTarea)SelectedTaskRow.TaskType, TaskInfo, this);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(String.Format("{0}: {1}", "EditarbarButtonItem_ItemClick", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void EliminarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    DS_Configuration.TaskRow SelectedTaskRow = GetSelectedRow();
                    if (SelectedTaskRow == null)
                    {
                        MessageBox.Show(String.Format("{0}", "Na ha seleccionado una tarea."), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
                    // Nothing is deleted unless the user answers Yes. DeleteTask receives only the
                    // row's Key.
                    if (MessageBox.Show(String.Format("¿Desea eliminar la tarea <{0}>?", SelectedTaskRow.TaskDescription), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                    {
                        ConfigurationBal.DeleteTask(SelectedTaskRow.Key);
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(String.Format("{0}: {1}", "EliminarbarButtonItem_ItemClick", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void ScheduleTaskbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    // The dialog is created before the selection is checked. The using block still
                    // disposes it when the method returns early because no row is selected.
                    using(ScheduleTaskForm frm = new ScheduleTaskForm(ConfigurationBal))
                    {
                        DS_Configuration.TaskRow SelectedTaskRow = GetSelectedRow();
                        if (SelectedTaskRow == null)
                        {
                            MessageBox.Show(String.Format("{0}", "Na ha seleccionado una tarea."), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            return;
                        }
                        CLS_Task_Info TaskInfo = ConfigurationBal.GetEntityTask(SelectedTaskRow);
                        frm.TaskInfo = TaskInfo;
                        frm.ShowDialog();
                    }
                   
                }
                catch (Exception ex)
                {
                    MessageBox.Show(String.Format("{0}: {1}", "ScheduleTaskbarButtonItem_ItemClick", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void TareasgridView_DoubleClick(object sender, EventArgs e)
        {
            try
            {
                // Funciones.IsRow must approve the view first, so a double-click that it does not
                // treat as a row does nothing. Otherwise the double-click reuses the Edit handler
                // through PerformClick, including its bEnableEvents guard.
                if (Funciones.IsRow(TareasgridView))
                {
                    EditarbarButtonItem.PerformClick();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("{0}: {1}", "TareasgridView_DoubleClick", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Returns the first selected handle that is not a group row, or null when there is none.
        /// For example, a selection of a group row followed by rows 3 and 5 yields row 3. The
        /// result is also null when the grid row is not backed by a DataRowView, or when the
        /// underlying row is not a TaskRow.
        /// </summary>
        DS_Configuration.TaskRow GetSelectedRow()
        {
            TareasgridView.GetSelectedRows();
            List<int> indexes = new List<int>();
            foreach (int selectionRow in TareasgridView.GetSelectedRows())
            {
                if (!TareasgridView.IsGroupRow(selectionRow))
                {
                    indexes.Add(selectionRow);
                    // Only one row is needed, so the loop stops at the first data row.
                    break;
                }
            }
            if (indexes.Count <= 0)
            {
                return null;
            }
            DataRowView rowView = TareasgridView.GetRow(indexes[0]) as DataRowView;
            if (rowView != null)
            {
                return rowView.Row as DS_Configuration.TaskRow;
            }
            return null;
        }

        /// <summary>
        /// Maps each task type to its editor form, all built with the shared configuration object.
        /// The Ninguna type does nothing, which covers a selector that returns no type. Any type
        /// without a case shows a message and opens no form.
        /// </summary>
        void TaskSelector(eTipoTarea TaskType, CLS_Task_Info TaskInfo, Form Parent)
        {
            switch (TaskType)
            {
                case eTipoTarea.EJECUTAR_APLICACION:
                    PerformTaskForm(new xSZC500010(ConfigurationBal), TaskInfo, Parent);
                    break;
                case eTipoTarea.LISTA_DE_TAREAS:
                    PerformTaskForm(new TaskListRunForm(ConfigurationBal), TaskInfo, Parent);
                    break;
                case eTipoTarea.ENVIAR_CORREO:
                    PerformTaskForm(new SendMailTaskForm(ConfigurationBal), TaskInfo, Parent);
                    break;
                case eTipoTarea.ENVIAR_NOTIFICACION_PUSH:
                    PerformTaskForm(new PushNotificationTaskForm(ConfigurationBal), TaskInfo, Parent);
                    break;
                case eTipoTarea.MONITOREAR_APLICACION:
                    PerformTaskForm(new MonitorApplicationForm(ConfigurationBal), TaskInfo, Parent);
                    break;
                case eTipoTarea.MONITOREAR_BASE_DE_DATOS:
                    PerformTaskForm(new DatabaseMonitorForm(ConfigurationBal), TaskInfo, Parent);
                    break;
                case eTipoTarea.MONITOREAR_EQUIPO_EN_RED:
                    PerformTaskForm(new MonitorHostTaskForm(ConfigurationBal), TaskInfo, Parent);
                    break;
                case eTipoTarea.EJECUTAR_PROCESO:
                    PerformTaskForm(new ExecuteProcessForm(ConfigurationBal), TaskInfo, Parent);
                    break;
                case eTipoTarea.SOLICITUD_DE_NOTIFICACION:
                    PerformTaskForm(new AliasNotificationForm(ConfigurationBal), TaskInfo, Parent);
                    break;
                case eTipoTarea.SOLICITUD_DE_NOTIFICACION_POR_WEB_SERVICE:
                    PerformTaskForm(new WebServiceNotificationForm(ConfigurationBal), TaskInfo, Parent);
                    break;
                case eTipoTarea.Ninguna:
                    break;
                default:
                    MessageBox.Show(String.Format("{0}", "Tipo de tarea no implementada."), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    break;
            }
        }

        /// <summary>
        /// Sets Location by hand (StartPosition Manual) so the editor is centered over Parent,
        /// using Parent's current location and size and the editor's own size. TaskInfo is assigned
        /// only when it is non-null, so a new task leaves the form's default in place.
        /// </summary>
        void PerformTaskForm(xDefaultTaskForm frm, CLS_Task_Info TaskInfo, Form Parent)
        {
            try
            {
                frm.StartPosition = FormStartPosition.Manual;
                frm.Location = Funciones.CalculateCenter(Parent.Location, frm.Size, Parent.Size);
                if (TaskInfo != null)
                {
                    frm.TaskInfo = TaskInfo;
                }
                // ShowDialog blocks until the editor closes. Any exception thrown here passes to
                // the calling click handler's catch, after the finally block has run.
                frm.ShowDialog();
            }
            finally
            {
                // The form is disposed here in every case, including when ShowDialog throws. The
                // IsDisposed check avoids disposing a form that has already been disposed.
                if (frm != null && !frm.IsDisposed) { frm.Dispose(); }
            }
        }

        /// <summary>
        /// Releases the designer's component container when disposing explicitly, then lets the
        /// base form release its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the ribbon, the grid and its columns, and wires the Load, double-click and button
        /// click events. The Key column is added to the view but never set Visible, so only the
        /// type and the description columns are displayed.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TaskListForm));
            DevExpress.Utils.SuperToolTip addSuperToolTip = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem addTitleItem = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem addTipItem = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem addFooterItem = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip editSuperToolTip = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem editTitleItem = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem editTipItem = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem editFooterItem = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip deleteSuperToolTip = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem deleteTitleItem = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem deleteTipItem = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem deleteFooterItem = new DevExpress.Utils.ToolTipTitleItem();
            this.AgregarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.EditarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.EliminarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ScheduleTaskbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.TareasgridControl = new DevExpress.XtraGrid.GridControl();
            this.TareasgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.TaskKeygridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TaskTypegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TaskDescriptiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TareasgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TareasgridView)).BeginInit();
            this.SuspendLayout();
            // 
            // ribbonControl1
            // 
            this.ribbonControl1.ExpandCollapseItem.Id = 0;
            this.ribbonControl1.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.AgregarbarButtonItem,
            this.EditarbarButtonItem,
            this.EliminarbarButtonItem,
            this.ScheduleTaskbarButtonItem});
            this.ribbonControl1.MaxItemId = 5;
            this.ribbonControl1.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.ribbonControl1.Size = new System.Drawing.Size(693, 116);
            this.ribbonControl1.Toolbar.ShowCustomizeItem = false;
            // 
            // AgregarbarButtonItem
            // 
            this.AgregarbarButtonItem.Caption = "Agregar";
            this.AgregarbarButtonItem.Id = 1;
            this.AgregarbarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("AgregarbarButtonItem.ImageOptions.Image")));
            this.AgregarbarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("AgregarbarButtonItem.ImageOptions.LargeImage")));
            this.AgregarbarButtonItem.Name = "AgregarbarButtonItem";
            addTitleItem.Text = "Agregar";
            addTipItem.LeftIndent = 6;
            addTipItem.Text = "Agrega una nueva tarea a la lista.";
            addFooterItem.LeftIndent = 6;
            addFooterItem.Text = "RalleNia";
            addSuperToolTip.Items.Add(addTitleItem);
            addSuperToolTip.Items.Add(addTipItem);
            addSuperToolTip.Items.Add(addFooterItem);
            this.AgregarbarButtonItem.SuperTip = addSuperToolTip;
            this.AgregarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AgregarbarButtonItem_ItemClick);
            // 
            // EditarbarButtonItem
            // 
            this.EditarbarButtonItem.Caption = "Editar";
            this.EditarbarButtonItem.Id = 2;
            this.EditarbarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("EditarbarButtonItem.ImageOptions.Image")));
            this.EditarbarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("EditarbarButtonItem.ImageOptions.LargeImage")));
            this.EditarbarButtonItem.Name = "EditarbarButtonItem";
            editTitleItem.Text = "Editar";
            editTipItem.LeftIndent = 6;
            editTipItem.Text = "Mofica la tarea seleccionada.";
            editFooterItem.LeftIndent = 6;
            editFooterItem.Text = "RalleNia";
            editSuperToolTip.Items.Add(editTitleItem);
            editSuperToolTip.Items.Add(editTipItem);
            editSuperToolTip.Items.Add(editFooterItem);
            this.EditarbarButtonItem.SuperTip = editSuperToolTip;
            this.EditarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.EditarbarButtonItem_ItemClick);
            // 
            // EliminarbarButtonItem
            // 
            this.EliminarbarButtonItem.Caption = "Eliminar";
            this.EliminarbarButtonItem.Id = 3;
            this.EliminarbarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("EliminarbarButtonItem.ImageOptions.Image")));
            this.EliminarbarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("EliminarbarButtonItem.ImageOptions.LargeImage")));
            this.EliminarbarButtonItem.Name = "EliminarbarButtonItem";
            deleteTitleItem.Text = "Eliminar";
            deleteTipItem.LeftIndent = 6;
            deleteTipItem.Text = "Elimina la tarea seleccionada.";
            deleteFooterItem.LeftIndent = 6;
            deleteFooterItem.Text = "RalleNia";
            deleteSuperToolTip.Items.Add(deleteTitleItem);
            deleteSuperToolTip.Items.Add(deleteTipItem);
            deleteSuperToolTip.Items.Add(deleteFooterItem);
            this.EliminarbarButtonItem.SuperTip = deleteSuperToolTip;
            this.EliminarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.EliminarbarButtonItem_ItemClick);
            // 
            // ScheduleTaskbarButtonItem
            // 
            this.ScheduleTaskbarButtonItem.Caption = "Programar tarea";
            this.ScheduleTaskbarButtonItem.Id = 4;
            this.ScheduleTaskbarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("ScheduleTaskbarButtonItem.ImageOptions.Image")));
            this.ScheduleTaskbarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("ScheduleTaskbarButtonItem.ImageOptions.LargeImage")));
            this.ScheduleTaskbarButtonItem.Name = "ScheduleTaskbarButtonItem";
            this.ScheduleTaskbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ScheduleTaskbarButtonItem_ItemClick);
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1,
            this.ribbonPageGroup2});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Opciones";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.AgregarbarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.EditarbarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.EliminarbarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "General";
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.ItemLinks.Add(this.ScheduleTaskbarButtonItem);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.Text = "Programar";
            // 
            // TareasgridControl
            // 
            this.TareasgridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.TareasgridControl.Location = new System.Drawing.Point(0, 116);
            this.TareasgridControl.MainView = this.TareasgridView;
            this.TareasgridControl.MenuManager = this.ribbonControl1;
            this.TareasgridControl.Name = "TareasgridControl";
            this.TareasgridControl.Size = new System.Drawing.Size(693, 365);
            this.TareasgridControl.TabIndex = 4;
            this.TareasgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.TareasgridView});
            // 
            // TareasgridView
            // 
            this.TareasgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.TaskKeygridColumn,
            this.TaskTypegridColumn,
            this.TaskDescriptiongridColumn});
            this.TareasgridView.GridControl = this.TareasgridControl;
            this.TareasgridView.Name = "TareasgridView";
            this.TareasgridView.OptionsBehavior.Editable = false;
            this.TareasgridView.OptionsBehavior.ReadOnly = true;
            this.TareasgridView.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.TareasgridView.OptionsView.ShowDetailButtons = false;
            this.TareasgridView.OptionsView.ShowFooter = true;
            this.TareasgridView.OptionsView.ShowGroupPanel = false;
            this.TareasgridView.OptionsView.ShowViewCaption = true;
            this.TareasgridView.ViewCaption = "Lista de tareas";
            this.TareasgridView.DoubleClick += new System.EventHandler(this.TareasgridView_DoubleClick);
            // 
            // TaskKeygridColumn
            // 
            this.TaskKeygridColumn.Caption = "Clave";
            this.TaskKeygridColumn.FieldName = "Key";
            this.TaskKeygridColumn.Name = "TaskKeygridColumn";
            this.TaskKeygridColumn.Width = 286;
            // 
            // TaskTypegridColumn
            // 
            this.TaskTypegridColumn.Caption = "Tipo";
            this.TaskTypegridColumn.FieldName = "TaskType";
            this.TaskTypegridColumn.Name = "TaskTypegridColumn";
            this.TaskTypegridColumn.Visible = true;
            this.TaskTypegridColumn.VisibleIndex = 0;
            this.TaskTypegridColumn.Width = 329;
            // 
            // TaskDescriptiongridColumn
            // 
            this.TaskDescriptiongridColumn.Caption = "Descripción";
            this.TaskDescriptiongridColumn.FieldName = "TaskDescription";
            this.TaskDescriptiongridColumn.Name = "TaskDescriptiongridColumn";
            this.TaskDescriptiongridColumn.Visible = true;
            this.TaskDescriptiongridColumn.VisibleIndex = 1;
            this.TaskDescriptiongridColumn.Width = 1007;
            // 
            // TaskListForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(693, 508);
            this.Controls.Add(this.TareasgridControl);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "TaskListForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Tareas";
            this.Load += new System.EventHandler(this.TaskListForm_Load);
            this.Controls.SetChildIndex(this.ribbonControl1, 0);
            this.Controls.SetChildIndex(this.TareasgridControl, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TareasgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TareasgridView)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
