namespace ServerZero.Controls
{
    partial class CTRL_Tasks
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
            this.TaskpopupContainerEdit = new DevExpress.XtraEditors.PopupContainerEdit();
            this.TaskspopupContainerControl = new DevExpress.XtraEditors.PopupContainerControl();
            this.ctrL_TasksGrid1 = new ServerZero.Controls.CTRL_TasksGrid();
            ((System.ComponentModel.ISupportInitialize)(this.TaskpopupContainerEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TaskspopupContainerControl)).BeginInit();
            this.TaskspopupContainerControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // TaskpopupContainerEdit
            // 
            this.TaskpopupContainerEdit.Dock = System.Windows.Forms.DockStyle.Fill;
            this.TaskpopupContainerEdit.EditValue = "";
            this.TaskpopupContainerEdit.Location = new System.Drawing.Point(0, 0);
            this.TaskpopupContainerEdit.Name = "TaskpopupContainerEdit";
            this.TaskpopupContainerEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.TaskpopupContainerEdit.Properties.NullValuePrompt = "Seleccione una tarea";
            this.TaskpopupContainerEdit.Properties.NullValuePromptShowForEmptyValue = true;
            this.TaskpopupContainerEdit.Properties.PopupControl = this.TaskspopupContainerControl;
            this.TaskpopupContainerEdit.Size = new System.Drawing.Size(400, 20);
            this.TaskpopupContainerEdit.TabIndex = 6;
            this.TaskpopupContainerEdit.Popup += new System.EventHandler(this.TaskpopupContainerEdit_Popup);
            this.TaskpopupContainerEdit.EditValueChanged += new System.EventHandler(this.TaskpopupContainerEdit_EditValueChanged);
            this.TaskpopupContainerEdit.CustomDisplayText += new DevExpress.XtraEditors.Controls.CustomDisplayTextEventHandler(this.TaskpopupContainerEdit_CustomDisplayText);
            // 
            // TaskspopupContainerControl
            // 
            this.TaskspopupContainerControl.Controls.Add(this.ctrL_TasksGrid1);
            this.TaskspopupContainerControl.Location = new System.Drawing.Point(0, 26);
            this.TaskspopupContainerControl.Name = "TaskspopupContainerControl";
            this.TaskspopupContainerControl.Size = new System.Drawing.Size(400, 210);
            this.TaskspopupContainerControl.TabIndex = 7;
            // 
            // ctrL_TasksGrid1
            // 
            this.ctrL_TasksGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctrL_TasksGrid1.Location = new System.Drawing.Point(0, 0);
            this.ctrL_TasksGrid1.Name = "ctrL_TasksGrid1";
            this.ctrL_TasksGrid1.Size = new System.Drawing.Size(400, 210);
            this.ctrL_TasksGrid1.TabIndex = 0;
            // 
            // CTRL_Tasks
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.TaskspopupContainerControl);
            this.Controls.Add(this.TaskpopupContainerEdit);
            this.Name = "CTRL_Tasks";
            this.Size = new System.Drawing.Size(400, 243);
            this.Load += new System.EventHandler(this.CTRL_Tasks_Load);
            ((System.ComponentModel.ISupportInitialize)(this.TaskpopupContainerEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TaskspopupContainerControl)).EndInit();
            this.TaskspopupContainerControl.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private DevExpress.XtraEditors.PopupContainerControl TaskspopupContainerControl;
        public DevExpress.XtraEditors.PopupContainerEdit TaskpopupContainerEdit;
        private CTRL_TasksGrid ctrL_TasksGrid1;
    }
}
