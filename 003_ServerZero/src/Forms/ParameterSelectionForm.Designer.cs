namespace ServerZero.Forms
{
    partial class ParameterSelectionForm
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

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ParameterSelectionForm));
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            this.ParamsgridControl = new DevExpress.XtraGrid.GridControl();
            this.ParamsgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.ParamgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DescriptiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.AceptarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ParamtextEdit = new DevExpress.XtraEditors.TextEdit();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParamsgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParamsgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParamtextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            this.SuspendLayout();
            // 
            // ribbonControl1
            // 
            this.ribbonControl1.ExpandCollapseItem.Id = 0;
            this.ribbonControl1.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.AceptarbarButtonItem});
            this.ribbonControl1.MaxItemId = 5;
            this.ribbonControl1.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.ribbonControl1.Size = new System.Drawing.Size(784, 116);
            this.ribbonControl1.Toolbar.ShowCustomizeItem = false;
            // 
            // ParamsgridControl
            // 
            this.ParamsgridControl.Location = new System.Drawing.Point(12, 12);
            this.ParamsgridControl.MainView = this.ParamsgridView;
            this.ParamsgridControl.MenuManager = this.ribbonControl1;
            this.ParamsgridControl.Name = "ParamsgridControl";
            this.ParamsgridControl.Size = new System.Drawing.Size(760, 370);
            this.ParamsgridControl.TabIndex = 2;
            this.ParamsgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ParamsgridView});
            // 
            // ParamsgridView
            // 
            this.ParamsgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.ParamgridColumn,
            this.DescriptiongridColumn});
            this.ParamsgridView.GridControl = this.ParamsgridControl;
            this.ParamsgridView.Name = "ParamsgridView";
            this.ParamsgridView.OptionsBehavior.Editable = false;
            this.ParamsgridView.OptionsBehavior.ReadOnly = true;
            this.ParamsgridView.OptionsView.ShowFooter = true;
            this.ParamsgridView.OptionsView.ShowGroupPanel = false;
            this.ParamsgridView.OptionsView.ShowViewCaption = true;
            this.ParamsgridView.ViewCaption = "Parámetros";
            this.ParamsgridView.DoubleClick += new System.EventHandler(this.ParamsgridView_DoubleClick);
            // 
            // ParamgridColumn
            // 
            this.ParamgridColumn.Caption = "Parámetro";
            this.ParamgridColumn.FieldName = "Parameter";
            this.ParamgridColumn.Name = "ParamgridColumn";
            this.ParamgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "Parameter", "{0}")});
            this.ParamgridColumn.Visible = true;
            this.ParamgridColumn.VisibleIndex = 0;
            this.ParamgridColumn.Width = 114;
            // 
            // DescriptiongridColumn
            // 
            this.DescriptiongridColumn.Caption = "Descripción";
            this.DescriptiongridColumn.FieldName = "Description";
            this.DescriptiongridColumn.Name = "DescriptiongridColumn";
            this.DescriptiongridColumn.Visible = true;
            this.DescriptiongridColumn.VisibleIndex = 1;
            this.DescriptiongridColumn.Width = 578;
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Opciones";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.AceptarbarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "General";
            // 
            // AceptarbarButtonItem
            // 
            this.AceptarbarButtonItem.Caption = "Aceptar";
            this.AceptarbarButtonItem.Id = 4;
            this.AceptarbarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("AceptarbarButtonItem.ImageOptions.Image")));
            this.AceptarbarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("AceptarbarButtonItem.ImageOptions.LargeImage")));
            this.AceptarbarButtonItem.Name = "AceptarbarButtonItem";
            toolTipTitleItem1.Text = "Aceptar";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Acepta el parámetro seleccionado.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.AceptarbarButtonItem.SuperTip = superToolTip1;
            this.AceptarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AceptarbarButtonItem_ItemClick);
            // 
            // ParamtextEdit
            // 
            this.ParamtextEdit.Location = new System.Drawing.Point(69, 386);
            this.ParamtextEdit.MenuManager = this.ribbonControl1;
            this.ParamtextEdit.Name = "ParamtextEdit";
            this.ParamtextEdit.Size = new System.Drawing.Size(703, 20);
            this.ParamtextEdit.StyleController = this.layoutControl1;
            this.ParamtextEdit.TabIndex = 3;
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.ParamsgridControl);
            this.layoutControl1.Controls.Add(this.ParamtextEdit);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 116);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(784, 418);
            this.layoutControl1.TabIndex = 4;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem2});
            this.layoutControlGroup1.Name = "layoutControlGroup1";
            this.layoutControlGroup1.Size = new System.Drawing.Size(784, 418);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.ParamsgridControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(764, 374);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.ParamtextEdit;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 374);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(764, 24);
            this.layoutControlItem2.Text = "Parámetro:";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(54, 13);
            // 
            // ParameterSelectionForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(784, 561);
            this.Controls.Add(this.layoutControl1);
            this.MinimizeBox = false;
            this.Name = "ParameterSelectionForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Parámetros";
            this.TopMost = true;
            this.Load += new System.EventHandler(this.ParameterSelectionForm_Load);
            this.Controls.SetChildIndex(this.ribbonControl1, 0);
            this.Controls.SetChildIndex(this.layoutControl1, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParamsgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParamsgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParamtextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private DevExpress.XtraBars.BarButtonItem AceptarbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraGrid.GridControl ParamsgridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView ParamsgridView;
        private DevExpress.XtraGrid.Columns.GridColumn ParamgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DescriptiongridColumn;
        private DevExpress.XtraEditors.TextEdit ParamtextEdit;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
    }
}
