namespace ServerZero.Controls
{
    partial class CTRL_TasksGrid
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.TareasgridControl = new DevExpress.XtraGrid.GridControl();
            this.TareasgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.TaskKeygridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TaskTypegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TaskDescriptiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            ((System.ComponentModel.ISupportInitialize)(this.TareasgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TareasgridView)).BeginInit();
            this.SuspendLayout();
            // 
            // TareasgridControl
            // 
            this.TareasgridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.TareasgridControl.Location = new System.Drawing.Point(0, 0);
            this.TareasgridControl.MainView = this.TareasgridView;
            this.TareasgridControl.Name = "TareasgridControl";
            this.TareasgridControl.Size = new System.Drawing.Size(459, 299);
            this.TareasgridControl.TabIndex = 6;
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
            this.TareasgridView.OptionsView.ShowGroupPanel = false;
            this.TareasgridView.ViewCaption = "Lista de tareas";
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
            // CTRL_TasksGrid
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.TareasgridControl);
            this.Name = "CTRL_TasksGrid";
            this.Size = new System.Drawing.Size(459, 299);
            this.Load += new System.EventHandler(this.CTRL_TasksGrid_Load);
            ((System.ComponentModel.ISupportInitialize)(this.TareasgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TareasgridView)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private DevExpress.XtraGrid.Columns.GridColumn TaskKeygridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TaskTypegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TaskDescriptiongridColumn;
        public DevExpress.XtraGrid.Views.Grid.GridView TareasgridView;
        public DevExpress.XtraGrid.GridControl TareasgridControl;
    }
}
