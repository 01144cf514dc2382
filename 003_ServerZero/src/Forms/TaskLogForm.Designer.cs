namespace ServerZero.Forms
{
    partial class TaskLogForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DevExpress.XtraGrid.GridLevelNode gridLevelNode1 = new DevExpress.XtraGrid.GridLevelNode();
            DevExpress.XtraGrid.GridLevelNode gridLevelNode2 = new DevExpress.XtraGrid.GridLevelNode();
            DevExpress.XtraGrid.GridLevelNode gridLevelNode3 = new DevExpress.XtraGrid.GridLevelNode();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TaskLogForm));
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            this.ReintentosgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.rExecutingModegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.rExecutionDategridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemDateEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.rStatusgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.rMessagegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.rSuccessgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.BitacoragridControl = new DevExpress.XtraGrid.GridControl();
            this.CondicionalgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.cTaskKeygridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.cTaskTypegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.cDescriptiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.cExecutionDategridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.cStatusgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.cMessagegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.cSuccessgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TareasgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.tTaskKeygridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.tTaskTypegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.tDescriptiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.tExecutionDategridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.tStatusgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.tMessagegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.tSuccessgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.tAttemptNogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.BitacoragridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.ScheduledTaskKeygridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TaskKeygridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TaskTypegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DescriptiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PeriodicitygridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ExecutionDategridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.StatusgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SuccessgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ExecutingModegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MessagegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.CifrasgridControl = new DevExpress.XtraGrid.GridControl();
            this.CifrasgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.DatagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ValuegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FindsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.EnddateEdit = new DevExpress.XtraEditors.DateEdit();
            this.StartdateEdit = new DevExpress.XtraEditors.DateEdit();
            this.radioGroup1 = new DevExpress.XtraEditors.RadioGroup();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.StartDatelayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.EndDatelayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.splitterItem1 = new DevExpress.XtraLayout.SplitterItem();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.FinalizadosbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.NoFinalizadosbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ExpExcelbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.rAttemptNogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReintentosgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.BitacoragridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CondicionalgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TareasgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.BitacoragridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.CifrasgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CifrasgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EnddateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EnddateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartdateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartdateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.radioGroup1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartDatelayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EndDatelayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitterItem1)).BeginInit();
            this.SuspendLayout();
            // 
            // ribbonControl1
            // 
            this.ribbonControl1.ExpandCollapseItem.Id = 0;
            this.ribbonControl1.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.FinalizadosbarButtonItem,
            this.NoFinalizadosbarButtonItem,
            this.ExpExcelbarButtonItem});
            this.ribbonControl1.MaxItemId = 5;
            this.ribbonControl1.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.ribbonControl1.Size = new System.Drawing.Size(784, 116);
            this.ribbonControl1.Toolbar.ShowCustomizeItem = false;
            // 
            // ReintentosgridView
            // 
            this.ReintentosgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.rExecutingModegridColumn,
            this.rExecutionDategridColumn,
            this.rStatusgridColumn,
            this.rMessagegridColumn,
            this.rSuccessgridColumn,
            this.rAttemptNogridColumn});
            this.ReintentosgridView.GridControl = this.BitacoragridControl;
            this.ReintentosgridView.Name = "ReintentosgridView";
            this.ReintentosgridView.OptionsBehavior.Editable = false;
            this.ReintentosgridView.OptionsBehavior.ReadOnly = true;
            this.ReintentosgridView.OptionsView.ShowDetailButtons = false;
            this.ReintentosgridView.OptionsView.ShowFooter = true;
            this.ReintentosgridView.OptionsView.ShowGroupPanel = false;
            // 
            // rExecutingModegridColumn
            // 
            this.rExecutingModegridColumn.Caption = "Modo de ejecución";
            this.rExecutingModegridColumn.FieldName = "ExecutingMode";
            this.rExecutingModegridColumn.Name = "rExecutingModegridColumn";
            // 
            // rExecutionDategridColumn
            // 
            this.rExecutionDategridColumn.Caption = "Fecha de ejecución";
            this.rExecutionDategridColumn.ColumnEdit = this.repositoryItemDateEdit1;
            this.rExecutionDategridColumn.FieldName = "ExecutionDate";
            this.rExecutionDategridColumn.Name = "rExecutionDategridColumn";
            this.rExecutionDategridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "ExecutionDate", "{0}")});
            this.rExecutionDategridColumn.Visible = true;
            this.rExecutionDategridColumn.VisibleIndex = 1;
            this.rExecutionDategridColumn.Width = 367;
            // 
            // repositoryItemDateEdit1
            // 
            this.repositoryItemDateEdit1.AutoHeight = false;
            this.repositoryItemDateEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit1.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit1.DisplayFormat.FormatString = "G";
            this.repositoryItemDateEdit1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.repositoryItemDateEdit1.EditFormat.FormatString = "G";
            this.repositoryItemDateEdit1.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.repositoryItemDateEdit1.Mask.EditMask = "G";
            this.repositoryItemDateEdit1.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTime;
            this.repositoryItemDateEdit1.Name = "repositoryItemDateEdit1";
            // 
            // rStatusgridColumn
            // 
            this.rStatusgridColumn.Caption = "Estatus";
            this.rStatusgridColumn.FieldName = "Status";
            this.rStatusgridColumn.Name = "rStatusgridColumn";
            this.rStatusgridColumn.Visible = true;
            this.rStatusgridColumn.VisibleIndex = 2;
            this.rStatusgridColumn.Width = 367;
            // 
            // rMessagegridColumn
            // 
            this.rMessagegridColumn.Caption = "Mensaje";
            this.rMessagegridColumn.FieldName = "Message";
            this.rMessagegridColumn.Name = "rMessagegridColumn";
            this.rMessagegridColumn.Visible = true;
            this.rMessagegridColumn.VisibleIndex = 3;
            this.rMessagegridColumn.Width = 367;
            // 
            // rSuccessgridColumn
            // 
            this.rSuccessgridColumn.Caption = "Ejecutado correctamente?";
            this.rSuccessgridColumn.ColumnEdit = this.repositoryItemCheckEdit1;
            this.rSuccessgridColumn.FieldName = "Success";
            this.rSuccessgridColumn.Name = "rSuccessgridColumn";
            this.rSuccessgridColumn.Visible = true;
            this.rSuccessgridColumn.VisibleIndex = 4;
            this.rSuccessgridColumn.Width = 376;
            // 
            // repositoryItemCheckEdit1
            // 
            this.repositoryItemCheckEdit1.AutoHeight = false;
            this.repositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit1.DisplayValueChecked = "Si";
            this.repositoryItemCheckEdit1.DisplayValueGrayed = "Sin definir";
            this.repositoryItemCheckEdit1.DisplayValueUnchecked = "No";
            this.repositoryItemCheckEdit1.ImageOptions.ImageChecked = ((System.Drawing.Image)(resources.GetObject("repositoryItemCheckEdit1.ImageOptions.ImageChecked")));
            this.repositoryItemCheckEdit1.ImageOptions.ImageGrayed = ((System.Drawing.Image)(resources.GetObject("repositoryItemCheckEdit1.ImageOptions.ImageGrayed")));
            this.repositoryItemCheckEdit1.ImageOptions.ImageUnchecked = ((System.Drawing.Image)(resources.GetObject("repositoryItemCheckEdit1.ImageOptions.ImageUnchecked")));
            this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
            // 
            // BitacoragridControl
            // 
            gridLevelNode1.LevelTemplate = this.ReintentosgridView;
            gridLevelNode1.RelationName = "Reintentos";
            gridLevelNode2.LevelTemplate = this.CondicionalgridView;
            gridLevelNode2.RelationName = "Condicional";
            gridLevelNode3.LevelTemplate = this.TareasgridView;
            gridLevelNode3.RelationName = "Tareas";
            this.BitacoragridControl.LevelTree.Nodes.AddRange(new DevExpress.XtraGrid.GridLevelNode[] {
            gridLevelNode1,
            gridLevelNode2,
            gridLevelNode3});
            this.BitacoragridControl.Location = new System.Drawing.Point(219, 41);
            this.BitacoragridControl.MainView = this.BitacoragridView;
            this.BitacoragridControl.MenuManager = this.ribbonControl1;
            this.BitacoragridControl.Name = "BitacoragridControl";
            this.BitacoragridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemDateEdit1,
            this.repositoryItemCheckEdit1});
            this.BitacoragridControl.Size = new System.Drawing.Size(553, 365);
            this.BitacoragridControl.TabIndex = 1;
            this.BitacoragridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.CondicionalgridView,
            this.TareasgridView,
            this.BitacoragridView,
            this.ReintentosgridView});
            // 
            // CondicionalgridView
            // 
            this.CondicionalgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.cTaskKeygridColumn,
            this.cTaskTypegridColumn,
            this.cDescriptiongridColumn,
            this.cExecutionDategridColumn,
            this.cStatusgridColumn,
            this.cMessagegridColumn,
            this.cSuccessgridColumn});
            this.CondicionalgridView.GridControl = this.BitacoragridControl;
            this.CondicionalgridView.Name = "CondicionalgridView";
            this.CondicionalgridView.OptionsBehavior.Editable = false;
            this.CondicionalgridView.OptionsBehavior.ReadOnly = true;
            this.CondicionalgridView.OptionsView.ShowDetailButtons = false;
            this.CondicionalgridView.OptionsView.ShowFooter = true;
            this.CondicionalgridView.OptionsView.ShowGroupPanel = false;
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
            this.cTaskTypegridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "TaskType", "{0}")});
            this.cTaskTypegridColumn.Visible = true;
            this.cTaskTypegridColumn.VisibleIndex = 0;
            // 
            // cDescriptiongridColumn
            // 
            this.cDescriptiongridColumn.Caption = "Descripción";
            this.cDescriptiongridColumn.FieldName = "Description";
            this.cDescriptiongridColumn.Name = "cDescriptiongridColumn";
            this.cDescriptiongridColumn.Visible = true;
            this.cDescriptiongridColumn.VisibleIndex = 1;
            // 
            // cExecutionDategridColumn
            // 
            this.cExecutionDategridColumn.Caption = "Fecha de ejecución";
            this.cExecutionDategridColumn.ColumnEdit = this.repositoryItemDateEdit1;
            this.cExecutionDategridColumn.FieldName = "ExecutionDate";
            this.cExecutionDategridColumn.Name = "cExecutionDategridColumn";
            this.cExecutionDategridColumn.Visible = true;
            this.cExecutionDategridColumn.VisibleIndex = 2;
            // 
            // cStatusgridColumn
            // 
            this.cStatusgridColumn.Caption = "Estatus";
            this.cStatusgridColumn.FieldName = "Status";
            this.cStatusgridColumn.Name = "cStatusgridColumn";
            this.cStatusgridColumn.Visible = true;
            this.cStatusgridColumn.VisibleIndex = 3;
            // 
            // cMessagegridColumn
            // 
            this.cMessagegridColumn.Caption = "Mensaje";
            this.cMessagegridColumn.FieldName = "Message";
            this.cMessagegridColumn.Name = "cMessagegridColumn";
            this.cMessagegridColumn.Visible = true;
            this.cMessagegridColumn.VisibleIndex = 4;
            // 
            // cSuccessgridColumn
            // 
            this.cSuccessgridColumn.Caption = "Ejecutado correctamente?";
            this.cSuccessgridColumn.ColumnEdit = this.repositoryItemCheckEdit1;
            this.cSuccessgridColumn.FieldName = "Success";
            this.cSuccessgridColumn.Name = "cSuccessgridColumn";
            this.cSuccessgridColumn.Visible = true;
            this.cSuccessgridColumn.VisibleIndex = 5;
            // 
            // TareasgridView
            // 
            this.TareasgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.tTaskKeygridColumn,
            this.tTaskTypegridColumn,
            this.tDescriptiongridColumn,
            this.tExecutionDategridColumn,
            this.tStatusgridColumn,
            this.tMessagegridColumn,
            this.tSuccessgridColumn,
            this.tAttemptNogridColumn});
            this.TareasgridView.GridControl = this.BitacoragridControl;
            this.TareasgridView.GroupCount = 1;
            this.TareasgridView.Name = "TareasgridView";
            this.TareasgridView.OptionsBehavior.Editable = false;
            this.TareasgridView.OptionsBehavior.ReadOnly = true;
            this.TareasgridView.OptionsView.ShowDetailButtons = false;
            this.TareasgridView.OptionsView.ShowFooter = true;
            this.TareasgridView.OptionsView.ShowGroupPanel = false;
            this.TareasgridView.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.tAttemptNogridColumn, DevExpress.Data.ColumnSortOrder.Ascending)});
            // 
            // tTaskKeygridColumn
            // 
            this.tTaskKeygridColumn.Caption = "Clave de tarea";
            this.tTaskKeygridColumn.FieldName = "TaskKey";
            this.tTaskKeygridColumn.Name = "tTaskKeygridColumn";
            // 
            // tTaskTypegridColumn
            // 
            this.tTaskTypegridColumn.Caption = "Tipo de tarea";
            this.tTaskTypegridColumn.FieldName = "TaskType";
            this.tTaskTypegridColumn.Name = "tTaskTypegridColumn";
            this.tTaskTypegridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "TaskType", "{0}")});
            this.tTaskTypegridColumn.Visible = true;
            this.tTaskTypegridColumn.VisibleIndex = 0;
            // 
            // tDescriptiongridColumn
            // 
            this.tDescriptiongridColumn.Caption = "Descripción";
            this.tDescriptiongridColumn.FieldName = "Description";
            this.tDescriptiongridColumn.Name = "tDescriptiongridColumn";
            this.tDescriptiongridColumn.Visible = true;
            this.tDescriptiongridColumn.VisibleIndex = 1;
            // 
            // tExecutionDategridColumn
            // 
            this.tExecutionDategridColumn.Caption = "Fecha de ejecución";
            this.tExecutionDategridColumn.ColumnEdit = this.repositoryItemDateEdit1;
            this.tExecutionDategridColumn.FieldName = "ExecutionDate";
            this.tExecutionDategridColumn.Name = "tExecutionDategridColumn";
            this.tExecutionDategridColumn.Visible = true;
            this.tExecutionDategridColumn.VisibleIndex = 2;
            // 
            // tStatusgridColumn
            // 
            this.tStatusgridColumn.Caption = "Estatus";
            this.tStatusgridColumn.FieldName = "Status";
            this.tStatusgridColumn.Name = "tStatusgridColumn";
            this.tStatusgridColumn.Visible = true;
            this.tStatusgridColumn.VisibleIndex = 3;
            // 
            // tMessagegridColumn
            // 
            this.tMessagegridColumn.Caption = "Mensaje";
            this.tMessagegridColumn.FieldName = "Message";
            this.tMessagegridColumn.Name = "tMessagegridColumn";
            this.tMessagegridColumn.Visible = true;
            this.tMessagegridColumn.VisibleIndex = 4;
            // 
            // tSuccessgridColumn
            // 
            this.tSuccessgridColumn.Caption = "Ejecutado correctamente?";
            this.tSuccessgridColumn.ColumnEdit = this.repositoryItemCheckEdit1;
            this.tSuccessgridColumn.FieldName = "Success";
            this.tSuccessgridColumn.Name = "tSuccessgridColumn";
            this.tSuccessgridColumn.Visible = true;
            this.tSuccessgridColumn.VisibleIndex = 5;
            // 
            // tAttemptNogridColumn
            // 
            this.tAttemptNogridColumn.Caption = "N° de intento";
            this.tAttemptNogridColumn.DisplayFormat.FormatString = "{0:0;-0;N/A}";
            this.tAttemptNogridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.tAttemptNogridColumn.FieldName = "AttemptNumber";
            this.tAttemptNogridColumn.Name = "tAttemptNogridColumn";
            this.tAttemptNogridColumn.Visible = true;
            this.tAttemptNogridColumn.VisibleIndex = 6;
            // 
            // BitacoragridView
            // 
            this.BitacoragridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.ScheduledTaskKeygridColumn,
            this.TaskKeygridColumn,
            this.TaskTypegridColumn,
            this.DescriptiongridColumn,
            this.PeriodicitygridColumn,
            this.ExecutionDategridColumn,
            this.StatusgridColumn,
            this.SuccessgridColumn,
            this.ExecutingModegridColumn,
            this.MessagegridColumn});
            this.BitacoragridView.GridControl = this.BitacoragridControl;
            this.BitacoragridView.Name = "BitacoragridView";
            this.BitacoragridView.OptionsBehavior.Editable = false;
            this.BitacoragridView.OptionsBehavior.ReadOnly = true;
            this.BitacoragridView.OptionsFind.AlwaysVisible = true;
            this.BitacoragridView.OptionsPrint.AutoWidth = false;
            this.BitacoragridView.OptionsView.ShowFooter = true;
            this.BitacoragridView.OptionsView.ShowViewCaption = true;
            this.BitacoragridView.ViewCaption = "Bitácora de tareas";
            // 
            // ScheduledTaskKeygridColumn
            // 
            this.ScheduledTaskKeygridColumn.Caption = "Clave tarea prog.";
            this.ScheduledTaskKeygridColumn.FieldName = "ScheduledTaskKey";
            this.ScheduledTaskKeygridColumn.Name = "ScheduledTaskKeygridColumn";
            this.ScheduledTaskKeygridColumn.Width = 231;
            // 
            // TaskKeygridColumn
            // 
            this.TaskKeygridColumn.Caption = "Clave de tarea";
            this.TaskKeygridColumn.FieldName = "TaskKey";
            this.TaskKeygridColumn.Name = "TaskKeygridColumn";
            // 
            // TaskTypegridColumn
            // 
            this.TaskTypegridColumn.Caption = "Tipo de tarea";
            this.TaskTypegridColumn.FieldName = "TaskType";
            this.TaskTypegridColumn.Name = "TaskTypegridColumn";
            this.TaskTypegridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "TaskType", "{0}")});
            this.TaskTypegridColumn.Visible = true;
            this.TaskTypegridColumn.VisibleIndex = 0;
            this.TaskTypegridColumn.Width = 215;
            // 
            // DescriptiongridColumn
            // 
            this.DescriptiongridColumn.Caption = "Descripción";
            this.DescriptiongridColumn.FieldName = "Description";
            this.DescriptiongridColumn.Name = "DescriptiongridColumn";
            this.DescriptiongridColumn.Visible = true;
            this.DescriptiongridColumn.VisibleIndex = 1;
            this.DescriptiongridColumn.Width = 224;
            // 
            // PeriodicitygridColumn
            // 
            this.PeriodicitygridColumn.Caption = "Periodicidad";
            this.PeriodicitygridColumn.FieldName = "Periodicity";
            this.PeriodicitygridColumn.Name = "PeriodicitygridColumn";
            this.PeriodicitygridColumn.Visible = true;
            this.PeriodicitygridColumn.VisibleIndex = 3;
            this.PeriodicitygridColumn.Width = 238;
            // 
            // ExecutionDategridColumn
            // 
            this.ExecutionDategridColumn.Caption = "Fecha de ejecución";
            this.ExecutionDategridColumn.ColumnEdit = this.repositoryItemDateEdit1;
            this.ExecutionDategridColumn.FieldName = "ExecutionDate";
            this.ExecutionDategridColumn.Name = "ExecutionDategridColumn";
            this.ExecutionDategridColumn.Visible = true;
            this.ExecutionDategridColumn.VisibleIndex = 4;
            this.ExecutionDategridColumn.Width = 216;
            // 
            // StatusgridColumn
            // 
            this.StatusgridColumn.Caption = "Estatus";
            this.StatusgridColumn.FieldName = "Status";
            this.StatusgridColumn.Name = "StatusgridColumn";
            this.StatusgridColumn.Visible = true;
            this.StatusgridColumn.VisibleIndex = 5;
            this.StatusgridColumn.Width = 146;
            // 
            // SuccessgridColumn
            // 
            this.SuccessgridColumn.Caption = "¿Ejecutado correctamente?";
            this.SuccessgridColumn.ColumnEdit = this.repositoryItemCheckEdit1;
            this.SuccessgridColumn.FieldName = "Success";
            this.SuccessgridColumn.Name = "SuccessgridColumn";
            this.SuccessgridColumn.Visible = true;
            this.SuccessgridColumn.VisibleIndex = 7;
            this.SuccessgridColumn.Width = 140;
            // 
            // ExecutingModegridColumn
            // 
            this.ExecutingModegridColumn.Caption = "Modo de ejecución";
            this.ExecutingModegridColumn.FieldName = "ExecutingMode";
            this.ExecutingModegridColumn.Name = "ExecutingModegridColumn";
            this.ExecutingModegridColumn.Visible = true;
            this.ExecutingModegridColumn.VisibleIndex = 2;
            this.ExecutingModegridColumn.Width = 228;
            // 
            // MessagegridColumn
            // 
            this.MessagegridColumn.Caption = "Mensaje";
            this.MessagegridColumn.FieldName = "Message";
            this.MessagegridColumn.Name = "MessagegridColumn";
            this.MessagegridColumn.Visible = true;
            this.MessagegridColumn.VisibleIndex = 6;
            this.MessagegridColumn.Width = 215;
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.CifrasgridControl);
            this.layoutControl1.Controls.Add(this.FindsimpleButton);
            this.layoutControl1.Controls.Add(this.EnddateEdit);
            this.layoutControl1.Controls.Add(this.StartdateEdit);
            this.layoutControl1.Controls.Add(this.radioGroup1);
            this.layoutControl1.Controls.Add(this.BitacoragridControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 116);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(784, 418);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // CifrasgridControl
            // 
            this.CifrasgridControl.Location = new System.Drawing.Point(15, 62);
            this.CifrasgridControl.MainView = this.CifrasgridView;
            this.CifrasgridControl.MenuManager = this.ribbonControl1;
            this.CifrasgridControl.Name = "CifrasgridControl";
            this.CifrasgridControl.Size = new System.Drawing.Size(192, 341);
            this.CifrasgridControl.TabIndex = 5;
            this.CifrasgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.CifrasgridView});
            // 
            // CifrasgridView
            // 
            this.CifrasgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.DatagridColumn,
            this.ValuegridColumn});
            this.CifrasgridView.GridControl = this.CifrasgridControl;
            this.CifrasgridView.Name = "CifrasgridView";
            this.CifrasgridView.OptionsBehavior.AllowGroupExpandAnimation = DevExpress.Utils.DefaultBoolean.False;
            this.CifrasgridView.OptionsBehavior.AutoExpandAllGroups = true;
            this.CifrasgridView.OptionsBehavior.Editable = false;
            this.CifrasgridView.OptionsBehavior.ReadOnly = true;
            this.CifrasgridView.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.CifrasgridView.OptionsSelection.UseIndicatorForSelection = false;
            this.CifrasgridView.OptionsView.ShowColumnHeaders = false;
            this.CifrasgridView.OptionsView.ShowGroupExpandCollapseButtons = false;
            this.CifrasgridView.OptionsView.ShowGroupPanel = false;
            this.CifrasgridView.OptionsView.ShowHorizontalLines = DevExpress.Utils.DefaultBoolean.False;
            this.CifrasgridView.OptionsView.ShowIndicator = false;
            // 
            // DatagridColumn
            // 
            this.DatagridColumn.Caption = "Data";
            this.DatagridColumn.FieldName = "Data";
            this.DatagridColumn.Name = "DatagridColumn";
            this.DatagridColumn.Visible = true;
            this.DatagridColumn.VisibleIndex = 0;
            this.DatagridColumn.Width = 514;
            // 
            // ValuegridColumn
            // 
            this.ValuegridColumn.Caption = "Value";
            this.ValuegridColumn.FieldName = "Value";
            this.ValuegridColumn.Name = "ValuegridColumn";
            this.ValuegridColumn.Visible = true;
            this.ValuegridColumn.VisibleIndex = 1;
            this.ValuegridColumn.Width = 194;
            // 
            // FindsimpleButton
            // 
            this.FindsimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("FindsimpleButton.ImageOptions.Image")));
            this.FindsimpleButton.Location = new System.Drawing.Point(588, 12);
            this.FindsimpleButton.Name = "FindsimpleButton";
            this.FindsimpleButton.Size = new System.Drawing.Size(73, 22);
            this.FindsimpleButton.StyleController = this.layoutControl1;
            this.FindsimpleButton.TabIndex = 0;
            this.FindsimpleButton.Text = "Buscar";
            this.FindsimpleButton.Click += new System.EventHandler(this.FindsimpleButton_Click);
            // 
            // EnddateEdit
            // 
            this.EnddateEdit.EditValue = null;
            this.EnddateEdit.Location = new System.Drawing.Point(496, 12);
            this.EnddateEdit.MenuManager = this.ribbonControl1;
            this.EnddateEdit.Name = "EnddateEdit";
            this.EnddateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.EnddateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.EnddateEdit.Size = new System.Drawing.Size(88, 20);
            this.EnddateEdit.StyleController = this.layoutControl1;
            this.EnddateEdit.TabIndex = 4;
            // 
            // StartdateEdit
            // 
            this.StartdateEdit.EditValue = null;
            this.StartdateEdit.Location = new System.Drawing.Point(336, 12);
            this.StartdateEdit.MenuManager = this.ribbonControl1;
            this.StartdateEdit.Name = "StartdateEdit";
            this.StartdateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.StartdateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.StartdateEdit.Size = new System.Drawing.Size(88, 20);
            this.StartdateEdit.StyleController = this.layoutControl1;
            this.StartdateEdit.TabIndex = 3;
            this.StartdateEdit.EditValueChanged += new System.EventHandler(this.StartdateEdit_EditValueChanged);
            // 
            // radioGroup1
            // 
            this.radioGroup1.Location = new System.Drawing.Point(12, 12);
            this.radioGroup1.MenuManager = this.ribbonControl1;
            this.radioGroup1.Name = "radioGroup1";
            this.radioGroup1.Properties.Columns = 2;
            this.radioGroup1.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Fecha especifica"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Rango de fecha")});
            this.radioGroup1.Size = new System.Drawing.Size(225, 25);
            this.radioGroup1.StyleController = this.layoutControl1;
            this.radioGroup1.TabIndex = 2;
            this.radioGroup1.SelectedIndexChanged += new System.EventHandler(this.radioGroup1_SelectedIndexChanged);
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem2,
            this.StartDatelayoutControlItem,
            this.EndDatelayoutControlItem,
            this.emptySpaceItem1,
            this.layoutControlItem5,
            this.emptySpaceItem2,
            this.layoutControlGroup2,
            this.splitterItem1});
            this.layoutControlGroup1.Name = "layoutControlGroup1";
            this.layoutControlGroup1.Size = new System.Drawing.Size(784, 418);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.BitacoragridControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(207, 29);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(557, 369);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.radioGroup1;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem2.MaxSize = new System.Drawing.Size(229, 0);
            this.layoutControlItem2.MinSize = new System.Drawing.Size(229, 29);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(229, 29);
            this.layoutControlItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem2.TextVisible = false;
            // 
            // StartDatelayoutControlItem
            // 
            this.StartDatelayoutControlItem.AppearanceItemCaption.Options.UseTextOptions = true;
            this.StartDatelayoutControlItem.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.StartDatelayoutControlItem.Control = this.StartdateEdit;
            this.StartDatelayoutControlItem.Location = new System.Drawing.Point(256, 0);
            this.StartDatelayoutControlItem.MaxSize = new System.Drawing.Size(160, 24);
            this.StartDatelayoutControlItem.MinSize = new System.Drawing.Size(160, 24);
            this.StartDatelayoutControlItem.Name = "StartDatelayoutControlItem";
            this.StartDatelayoutControlItem.Size = new System.Drawing.Size(160, 29);
            this.StartDatelayoutControlItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.StartDatelayoutControlItem.Text = "Fecha:";
            this.StartDatelayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize;
            this.StartDatelayoutControlItem.TextSize = new System.Drawing.Size(63, 13);
            this.StartDatelayoutControlItem.TextToControlDistance = 5;
            // 
            // EndDatelayoutControlItem
            // 
            this.EndDatelayoutControlItem.AppearanceItemCaption.Options.UseTextOptions = true;
            this.EndDatelayoutControlItem.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.EndDatelayoutControlItem.Control = this.EnddateEdit;
            this.EndDatelayoutControlItem.Location = new System.Drawing.Point(416, 0);
            this.EndDatelayoutControlItem.MaxSize = new System.Drawing.Size(160, 24);
            this.EndDatelayoutControlItem.MinSize = new System.Drawing.Size(160, 24);
            this.EndDatelayoutControlItem.Name = "EndDatelayoutControlItem";
            this.EndDatelayoutControlItem.Size = new System.Drawing.Size(160, 29);
            this.EndDatelayoutControlItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.EndDatelayoutControlItem.Text = "Fecha final:";
            this.EndDatelayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize;
            this.EndDatelayoutControlItem.TextSize = new System.Drawing.Size(63, 13);
            this.EndDatelayoutControlItem.TextToControlDistance = 5;
            this.EndDatelayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.Location = new System.Drawing.Point(229, 0);
            this.emptySpaceItem1.MaxSize = new System.Drawing.Size(27, 0);
            this.emptySpaceItem1.MinSize = new System.Drawing.Size(27, 10);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(27, 29);
            this.emptySpaceItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.FindsimpleButton;
            this.layoutControlItem5.Location = new System.Drawing.Point(576, 0);
            this.layoutControlItem5.MaxSize = new System.Drawing.Size(77, 26);
            this.layoutControlItem5.MinSize = new System.Drawing.Size(77, 26);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(77, 29);
            this.layoutControlItem5.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem5.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem5.TextVisible = false;
            // 
            // emptySpaceItem2
            // 
            this.emptySpaceItem2.AllowHotTrack = false;
            this.emptySpaceItem2.Location = new System.Drawing.Point(653, 0);
            this.emptySpaceItem2.Name = "emptySpaceItem2";
            this.emptySpaceItem2.Size = new System.Drawing.Size(111, 29);
            this.emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlGroup2
            // 
            this.layoutControlGroup2.AppearanceGroup.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.layoutControlGroup2.AppearanceGroup.Options.UseFont = true;
            this.layoutControlGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem3});
            this.layoutControlGroup2.Location = new System.Drawing.Point(0, 29);
            this.layoutControlGroup2.Name = "layoutControlGroup2";
            this.layoutControlGroup2.Padding = new DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0);
            this.layoutControlGroup2.Size = new System.Drawing.Size(202, 369);
            this.layoutControlGroup2.Text = "Cifras de control";
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.CifrasgridControl;
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem3.MaxSize = new System.Drawing.Size(196, 0);
            this.layoutControlItem3.MinSize = new System.Drawing.Size(196, 24);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(196, 345);
            this.layoutControlItem3.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem3.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem3.TextVisible = false;
            // 
            // splitterItem1
            // 
            this.splitterItem1.AllowHotTrack = true;
            this.splitterItem1.IsCollapsed = true;
            this.splitterItem1.IsCollapsible = DevExpress.Utils.DefaultBoolean.True;
            this.splitterItem1.Location = new System.Drawing.Point(202, 29);
            this.splitterItem1.Name = "splitterItem1";
            this.splitterItem1.Size = new System.Drawing.Size(5, 369);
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
            this.ribbonPageGroup1.ItemLinks.Add(this.FinalizadosbarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.NoFinalizadosbarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "General";
            this.ribbonPageGroup1.Visible = false;
            // 
            // FinalizadosbarButtonItem
            // 
            this.FinalizadosbarButtonItem.Caption = "Finalizados";
            this.FinalizadosbarButtonItem.Id = 2;
            this.FinalizadosbarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("FinalizadosbarButtonItem.ImageOptions.Image")));
            this.FinalizadosbarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("FinalizadosbarButtonItem.ImageOptions.LargeImage")));
            this.FinalizadosbarButtonItem.Name = "FinalizadosbarButtonItem";
            // 
            // NoFinalizadosbarButtonItem
            // 
            this.NoFinalizadosbarButtonItem.Caption = "No finalizados";
            this.NoFinalizadosbarButtonItem.Id = 3;
            this.NoFinalizadosbarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("NoFinalizadosbarButtonItem.ImageOptions.Image")));
            this.NoFinalizadosbarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("NoFinalizadosbarButtonItem.ImageOptions.LargeImage")));
            this.NoFinalizadosbarButtonItem.Name = "NoFinalizadosbarButtonItem";
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.ItemLinks.Add(this.ExpExcelbarButtonItem);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.Text = "Excel";
            // 
            // ExpExcelbarButtonItem
            // 
            this.ExpExcelbarButtonItem.Caption = "Exportar a Excel";
            this.ExpExcelbarButtonItem.Id = 4;
            this.ExpExcelbarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("ExpExcelbarButtonItem.ImageOptions.LargeImage")));
            this.ExpExcelbarButtonItem.Name = "ExpExcelbarButtonItem";
            toolTipTitleItem1.Text = "Exportar a Excel";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Exporta los registros de la bitácora en un archivo de Excel.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "Northwind Sistemas";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.ExpExcelbarButtonItem.SuperTip = superToolTip1;
            this.ExpExcelbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExpExcelbarButtonItem_ItemClick);
            // 
            // rAttemptNogridColumn
            // 
            this.rAttemptNogridColumn.Caption = "N° de intento";
            this.rAttemptNogridColumn.FieldName = "AttemptNumber";
            this.rAttemptNogridColumn.Name = "rAttemptNogridColumn";
            this.rAttemptNogridColumn.Visible = true;
            this.rAttemptNogridColumn.VisibleIndex = 0;
            this.rAttemptNogridColumn.Width = 145;
            // 
            // TaskLogForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(784, 561);
            this.Controls.Add(this.layoutControl1);
            this.MinimizeBox = false;
            this.Name = "xSZC180010";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Bitácora";
            this.Load += new System.EventHandler(this.TaskLogForm_Load);
            this.Controls.SetChildIndex(this.ribbonControl1, 0);
            this.Controls.SetChildIndex(this.layoutControl1, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ribbonControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReintentosgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.BitacoragridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CondicionalgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TareasgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.BitacoragridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.CifrasgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CifrasgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EnddateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EnddateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartdateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartdateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.radioGroup1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartDatelayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EndDatelayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitterItem1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        private DevExpress.XtraGrid.GridControl BitacoragridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView BitacoragridView;
        private DevExpress.XtraGrid.Columns.GridColumn ScheduledTaskKeygridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TaskKeygridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DescriptiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn PeriodicitygridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ExecutionDategridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn StatusgridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit1;
        private DevExpress.XtraGrid.Columns.GridColumn SuccessgridColumn;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraEditors.SimpleButton FindsimpleButton;
        private DevExpress.XtraEditors.DateEdit EnddateEdit;
        private DevExpress.XtraEditors.DateEdit StartdateEdit;
        private DevExpress.XtraEditors.RadioGroup radioGroup1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.LayoutControlItem StartDatelayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem EndDatelayoutControlItem;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;
        private DevExpress.XtraGrid.Columns.GridColumn TaskTypegridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraBars.BarButtonItem FinalizadosbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem NoFinalizadosbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem ExpExcelbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.XtraGrid.Columns.GridColumn ExecutingModegridColumn;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup2;
        private DevExpress.XtraLayout.SplitterItem splitterItem1;
        private DevExpress.XtraGrid.Columns.GridColumn MessagegridColumn;
        private DevExpress.XtraGrid.Views.Grid.GridView ReintentosgridView;
        private DevExpress.XtraGrid.Columns.GridColumn rExecutingModegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn rExecutionDategridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn rStatusgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn rMessagegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn rSuccessgridColumn;
        private DevExpress.XtraGrid.Views.Grid.GridView CondicionalgridView;
        private DevExpress.XtraGrid.Columns.GridColumn cTaskKeygridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn cTaskTypegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn cDescriptiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn cExecutionDategridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn cStatusgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn cMessagegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn cSuccessgridColumn;
        private DevExpress.XtraGrid.Views.Grid.GridView TareasgridView;
        private DevExpress.XtraGrid.Columns.GridColumn tTaskKeygridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn tTaskTypegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn tDescriptiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn tExecutionDategridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn tStatusgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn tMessagegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn tSuccessgridColumn;
        private DevExpress.XtraGrid.GridControl CifrasgridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView CifrasgridView;
        private DevExpress.XtraGrid.Columns.GridColumn ValuegridColumn;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraGrid.Columns.GridColumn DatagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn tAttemptNogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn rAttemptNogridColumn;
    }
}
