namespace ServerZero.Forms
{
    partial class EmailTemplatesForm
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

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EmailTemplatesForm));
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
            this.AgregarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.EditarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.EliminarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ConfigbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.EmailgridControl = new DevExpress.XtraGrid.GridControl();
            this.EmailgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.ClavegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.AsuntogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.NombregridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmailgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmailgridView)).BeginInit();
            this.SuspendLayout();
            // 
            // ribbonControl1
            // 
            this.ribbonControl1.ExpandCollapseItem.Id = 0;
            this.ribbonControl1.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.AgregarbarButtonItem,
            this.EditarbarButtonItem,
            this.EliminarbarButtonItem,
            this.ConfigbarButtonItem});
            this.ribbonControl1.MaxItemId = 5;
            this.ribbonControl1.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.ribbonControl1.Size = new System.Drawing.Size(800, 116);
            this.ribbonControl1.Toolbar.ShowCustomizeItem = false;
            // 
            // AgregarbarButtonItem
            // 
            this.AgregarbarButtonItem.Caption = "Agregar";
            this.AgregarbarButtonItem.Id = 1;
            this.AgregarbarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("AgregarbarButtonItem.ImageOptions.Image")));
            this.AgregarbarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("AgregarbarButtonItem.ImageOptions.LargeImage")));
            this.AgregarbarButtonItem.Name = "AgregarbarButtonItem";
            toolTipTitleItem1.Text = "Agregar";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Agrega una plantilla de correo.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.AgregarbarButtonItem.SuperTip = superToolTip1;
            this.AgregarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AgregarbarButtonItem_ItemClick);
            // 
            // EditarbarButtonItem
            // 
            this.EditarbarButtonItem.Caption = "Editar";
            this.EditarbarButtonItem.Id = 2;
            this.EditarbarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("EditarbarButtonItem.ImageOptions.Image")));
            this.EditarbarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("EditarbarButtonItem.ImageOptions.LargeImage")));
            this.EditarbarButtonItem.Name = "EditarbarButtonItem";
            toolTipTitleItem3.Text = "Editar";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Modifica la plantilla de correo seleccionada.";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "RalleNia";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            this.EditarbarButtonItem.SuperTip = superToolTip2;
            this.EditarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.EditarbarButtonItem_ItemClick);
            // 
            // EliminarbarButtonItem
            // 
            this.EliminarbarButtonItem.Caption = "Eliminar";
            this.EliminarbarButtonItem.Id = 3;
            this.EliminarbarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("EliminarbarButtonItem.ImageOptions.Image")));
            this.EliminarbarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("EliminarbarButtonItem.ImageOptions.LargeImage")));
            this.EliminarbarButtonItem.Name = "EliminarbarButtonItem";
            toolTipTitleItem5.Text = "Eliminar";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Elimina la plantilla de correo seleccionada.";
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "RalleNia";
            superToolTip3.Items.Add(toolTipTitleItem5);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipTitleItem6);
            this.EliminarbarButtonItem.SuperTip = superToolTip3;
            this.EliminarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.EliminarbarButtonItem_ItemClick);
            // 
            // ConfigbarButtonItem
            // 
            this.ConfigbarButtonItem.Caption = "Configurar correo de salida";
            this.ConfigbarButtonItem.Id = 4;
            this.ConfigbarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("ConfigbarButtonItem.ImageOptions.Image")));
            this.ConfigbarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("ConfigbarButtonItem.ImageOptions.LargeImage")));
            this.ConfigbarButtonItem.Name = "ConfigbarButtonItem";
            toolTipTitleItem7.Text = "Configurar correo de salida";
            toolTipItem4.LeftIndent = 6;
            toolTipItem4.Text = "Configuración de correo que servirá como emisor, sin esta configuración no es posible el envío de correos.";
            toolTipTitleItem8.LeftIndent = 6;
            toolTipTitleItem8.Text = "RalleNia";
            superToolTip4.Items.Add(toolTipTitleItem7);
            superToolTip4.Items.Add(toolTipItem4);
            superToolTip4.Items.Add(toolTipTitleItem8);
            this.ConfigbarButtonItem.SuperTip = superToolTip4;
            this.ConfigbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ConfigbarButtonItem_ItemClick);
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
            this.ribbonPageGroup1.Text = "Plantillas de correo";
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.ItemLinks.Add(this.ConfigbarButtonItem);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.Text = "Configuración";
            // 
            // EmailgridControl
            // 
            this.EmailgridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.EmailgridControl.Location = new System.Drawing.Point(0, 116);
            this.EmailgridControl.MainView = this.EmailgridView;
            this.EmailgridControl.MenuManager = this.ribbonControl1;
            this.EmailgridControl.Name = "EmailgridControl";
            this.EmailgridControl.Size = new System.Drawing.Size(800, 307);
            this.EmailgridControl.TabIndex = 1;
            this.EmailgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.EmailgridView});
            // 
            // EmailgridView
            // 
            this.EmailgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.ClavegridColumn,
            this.AsuntogridColumn,
            this.NombregridColumn});
            this.EmailgridView.GridControl = this.EmailgridControl;
            this.EmailgridView.Name = "EmailgridView";
            this.EmailgridView.OptionsBehavior.Editable = false;
            this.EmailgridView.OptionsBehavior.ReadOnly = true;
            this.EmailgridView.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.EmailgridView.OptionsView.ShowDetailButtons = false;
            this.EmailgridView.OptionsView.ShowFooter = true;
            this.EmailgridView.OptionsView.ShowGroupPanel = false;
            this.EmailgridView.OptionsView.ShowViewCaption = true;
            this.EmailgridView.ViewCaption = "Plantillas de correo";
            this.EmailgridView.DoubleClick += new System.EventHandler(this.EmailgridView_DoubleClick);
            // 
            // ClavegridColumn
            // 
            this.ClavegridColumn.Caption = "Clave";
            this.ClavegridColumn.FieldName = "Key";
            this.ClavegridColumn.Name = "ClavegridColumn";
            this.ClavegridColumn.Visible = true;
            this.ClavegridColumn.VisibleIndex = 0;
            this.ClavegridColumn.Width = 383;
            // 
            // AsuntogridColumn
            // 
            this.AsuntogridColumn.Caption = "Asunto";
            this.AsuntogridColumn.FieldName = "Subject";
            this.AsuntogridColumn.Name = "AsuntogridColumn";
            this.AsuntogridColumn.Visible = true;
            this.AsuntogridColumn.VisibleIndex = 1;
            this.AsuntogridColumn.Width = 745;
            // 
            // NombregridColumn
            // 
            this.NombregridColumn.Caption = "Receptores";
            this.NombregridColumn.FieldName = "Receivers";
            this.NombregridColumn.Name = "NombregridColumn";
            this.NombregridColumn.Visible = true;
            this.NombregridColumn.VisibleIndex = 2;
            this.NombregridColumn.Width = 494;
            // 
            // EmailTemplatesForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(800, 450);
            this.Controls.Add(this.EmailgridControl);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "EmailTemplatesForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Correos";
            this.Load += new System.EventHandler(this.EmailTemplatesForm_Load);
            this.Controls.SetChildIndex(this.ribbonControl1, 0);
            this.Controls.SetChildIndex(this.EmailgridControl, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmailgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmailgridView)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem AgregarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem EditarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem EliminarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ConfigbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.XtraGrid.GridControl EmailgridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView EmailgridView;
        private DevExpress.XtraGrid.Columns.GridColumn ClavegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn NombregridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AsuntogridColumn;
    }
}
