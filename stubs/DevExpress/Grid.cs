// Stand-in for the DevExpress WinForms grid (DevExpress.XtraGrid and its Views/Columns namespaces): only what
// the project's forms use, written from the callers. A GridView is shown by a DataGridView inside the
// GridControl, with a caption line, a footer for the column summaries and a detail area for master-detail.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraEditors.ViewInfo;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;

namespace DevExpress.XtraGrid
{
    public class GridSummaryItem
    {
        public GridSummaryItem() { }
        public GridSummaryItem(SummaryItemType summaryType, string fieldName, string displayFormat) { SummaryType = summaryType; FieldName = fieldName; DisplayFormat = displayFormat; }
        public SummaryItemType SummaryType { get; set; }
        public string FieldName { get; set; }
        public string DisplayFormat { get; set; }

        // The summary over the values of FieldName, formatted with DisplayFormat ("{0:c2}").
        public string GetDisplayText(IEnumerable<object> values)
        {
            var list = values.Where(v => v != null && !(v is DBNull)).ToList();
            // Every summary type other than Count gives the sum here, and a value that does not
            // convert to decimal adds 0, unlike DevExpress, which computes Average, Min, Max and
            // the other summary types as their names say.
            object result = SummaryType == SummaryItemType.Count ? values.Count() : (object)list.Sum(v => { try { return Convert.ToDecimal(v); } catch (Exception) { return 0m; } });
            var format = string.IsNullOrEmpty(DisplayFormat) ? "{0}" : DisplayFormat.Contains("{") ? DisplayFormat : "{0:" + DisplayFormat + "}";
            return string.Format(format, result);
        }
    }
    public class GridColumnSummaryItem : GridSummaryItem
    {
        public GridColumnSummaryItem() { }
        public GridColumnSummaryItem(SummaryItemType summaryType, string fieldName, string displayFormat) : base(summaryType, fieldName, displayFormat) { }
    }
    public class GridColumnSummaryItemCollection : NotifyingCollection<GridSummaryItem>
    {
        public GridColumnSummaryItem Add(SummaryItemType summaryType, string fieldName, string displayFormat)
        {
            var item = new GridColumnSummaryItem(summaryType, fieldName, displayFormat);
            Add(item);
            return item;
        }
    }

    public class GridLevelNode
    {
        public BaseView LevelTemplate { get; set; }
        public string RelationName { get; set; }
        public GridLevelNodeCollection Nodes { get; } = new GridLevelNodeCollection();
    }
    public class GridLevelNodeCollection : List<GridLevelNode> { }
    public class GridLevelTree { public GridLevelNodeCollection Nodes { get; } = new GridLevelNodeCollection(); }

    public class ViewCollection : List<BaseView> { }
    public class RepositoryItemCollection : List<RepositoryItem> { }

    // Shows DataSource through MainView; the levels of LevelTree show the detail rows of the focused master row.
    public class GridControl : UserControl, ISupportInitialize
    {
        object dataSource; BaseView mainView;
        internal readonly GridViewHost MainHost;
        readonly Splitter splitter = new Splitter { Dock = DockStyle.Bottom, Visible = false };
        readonly TabControl details = new TabControl { Dock = DockStyle.Bottom, Height = 150, Visible = false };
        int detailRow = -1, collapsedRow = -1;

        public GridControl()
        {
            MainHost = new GridViewHost(this) { Dock = DockStyle.Fill };
            Controls.Add(MainHost); Controls.Add(splitter); Controls.Add(details);
            BorderStyle = BorderStyle.FixedSingle;
        }
        public BaseView MainView { get => mainView; set { mainView = value; if (value is GridView v) { v.GridControl = this; MainHost.Show(v, dataSource); } } }
        public BaseView DefaultView => MainView ?? (MainView = new GridView(this));
        public ViewCollection ViewCollection { get; } = new ViewCollection();
        public GridLevelTree LevelTree { get; } = new GridLevelTree();
        public RepositoryItemCollection RepositoryItems { get; } = new RepositoryItemCollection();
        public object MenuManager { get; set; }
        public object DataSource { get => dataSource; set { dataSource = value; if (DefaultView is GridView v) MainHost.Show(v, value); UpdateDetails(); } }
        /// <summary>
        /// BeginInit and EndInit do nothing in this stub, so each column or caption change made
        /// between them rebuilds the shown grid at once, unlike DevExpress, where BeginInit holds
        /// back updates until EndInit.
        /// </summary>
        public void BeginInit() { }
        public void EndInit() { }

        public void ExportToXls(string path, XtraPrinting.XlsExportOptions options) => (DefaultView as GridView)?.ExportToXls(path, options);

        internal void ExpandMasterRow(int rowHandle) { collapsedRow = -1; UpdateDetails(rowHandle); }
        internal void CollapseMasterRow(int rowHandle) { collapsedRow = rowHandle; UpdateDetails(); }
        internal BaseView GetDetailView(int rowHandle, int levelIndex) =>
            rowHandle == detailRow && levelIndex >= 0 && levelIndex < LevelTree.Nodes.Count ? LevelTree.Nodes[levelIndex].LevelTemplate : null;

        // Binds each level's view to the children of the focused master row (a DataSet relation or a list property).
        internal void UpdateDetails(int? row = null)
        {
            var master = MainView as GridView;
            int handle = row ?? master?.FocusedRowHandle ?? -1;
            bool any = false;
            details.SuspendLayout();
            for (int i = 0; i < LevelTree.Nodes.Count; i++)
            {
                var node = LevelTree.Nodes[i];
                if (!(node.LevelTemplate is GridView view)) continue;
                if (details.TabPages.Count <= i)
                {
                    var page = new TabPage(string.IsNullOrEmpty(view.ViewCaption) ? node.RelationName : view.ViewCaption);
                    page.Controls.Add(new GridViewHost(this) { Dock = DockStyle.Fill });
                    details.TabPages.Add(page);
                }
                var host = (GridViewHost)details.TabPages[i].Controls[0];
                object children = master != null && master.IsValidRowHandle(handle) ? ChildList(master.GetRow(handle), node.RelationName) : null;
                view.GridControl = this;
                host.Show(view, children);
                any |= children != null && view.DataRowCount > 0;
            }
            details.ResumeLayout();
            detailRow = master != null && master.IsValidRowHandle(handle) ? handle : -1;
            bool show = any && handle != collapsedRow && master?.OptionsView.ShowDetailButtons != false;
            // Below the master rows, or beside them in a grid too low to show both one above the other.
            details.Dock = splitter.Dock = ClientSize.Height < 300 ? DockStyle.Right : DockStyle.Bottom;
            details.Width = ClientSize.Width / 2;
            details.Visible = splitter.Visible = show;
        }
        static object ChildList(object row, string relation)
        {
            if (row == null || string.IsNullOrEmpty(relation)) return null;
            if (row is DataRowView drv) return drv.Row.Table.ChildRelations.Contains(relation) ? drv.CreateChildView(relation) : null;
            return TypeDescriptor.GetProperties(row)[relation]?.GetValue(row);
        }
    }

    // One GridView drawn by a DataGridView, with the view caption above and the summary footer below.
    internal class GridViewHost : Panel
    {
        internal readonly DataGridView Grid = new DataGridView
        {
            Dock = DockStyle.Fill, AutoGenerateColumns = false, AllowUserToAddRows = false, AllowUserToDeleteRows = false,
            SelectionMode = DataGridViewSelectionMode.FullRowSelect, MultiSelect = false, BackgroundColor = SystemColors.Window,
            BorderStyle = BorderStyle.None, AllowUserToResizeRows = false, RowHeadersWidth = 24, EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
        };
        readonly Label caption = new Label { Dock = DockStyle.Top, Height = 20, TextAlign = ContentAlignment.MiddleCenter, Visible = false, BackColor = SystemColors.ControlLight };
        readonly Panel footer = new Panel { Dock = DockStyle.Bottom, Height = 20, Visible = false, BackColor = SystemColors.ControlLight };
        internal readonly BindingSource Binding = new BindingSource();
        internal readonly GridControl Control;
        internal GridView View;
        bool building;

        public GridViewHost(GridControl control)
        {
            Control = control;
            Controls.Add(Grid); Controls.Add(caption); Controls.Add(footer);
            typeof(Control).GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)?.SetValue(Grid, true);
            footer.Paint += PaintFooter;
            Grid.CellFormatting += FormatCell;
            Grid.CellPainting += PaintCell;
            Grid.RowPostPaint += PaintPreview;
            Grid.Click += (s, e) => View?.RaiseClick();
            Grid.DoubleClick += (s, e) => View?.RaiseDoubleClick();
            Grid.DataError += (s, e) => e.ThrowException = false;
            Grid.CurrentCellChanged += (s, e) => { if (!building && View != null && Control.MainView == View) Control.UpdateDetails(); };
            Grid.Scroll += (s, e) => footer.Invalidate();
            Grid.ColumnWidthChanged += (s, e) => footer.Invalidate();
            Grid.DataBindingComplete += (s, e) => footer.Invalidate();
            Grid.SizeChanged += (s, e) => footer.Invalidate();
            Binding.ListChanged += (s, e) => footer.Invalidate();
        }

        // Mono's grid stays bound, emptied, after its form is disposed: a row deleted then makes it throw, and the DataView
        // drops the change for the listeners after it (the grid of that form opened again on the same table). Let go of it.
        protected override void Dispose(bool disposing) { if (disposing) Binding.DataSource = null; base.Dispose(disposing); }

        internal void Show(GridView view, object source)
        {
            if (View != null && View != view && View.Host == this) View.Host = null;
            View = view;
            view.Host = this;
            building = true;
            try
            {
                object list = source is DataTable t ? t.DefaultView : source is DataSet ds && ds.Tables.Count > 0 ? ds.Tables[0].DefaultView : source;
                if (!ReferenceEquals(Binding.DataSource, list)) { Grid.DataSource = null; Binding.DataSource = list ?? new List<object>(); }
                if (list != null && view.Columns.Count == 0 && view.OptionsBehavior.AutoPopulateColumns) view.PopulateColumns(Binding);
                Rebuild();
                if (Grid.DataSource != Binding) Grid.DataSource = Binding;
            }
            finally { building = false; }
            footer.Invalidate();
        }

        // DataGridView columns for the view's visible columns, in VisibleIndex order.
        internal void Rebuild()
        {
            if (View == null) return;
            var o = View.OptionsView;
            caption.Text = View.ViewCaption; caption.Visible = o.ShowViewCaption;
            footer.Visible = o.ShowFooter;
            Grid.RowHeadersVisible = o.ShowIndicator;
            Grid.ColumnHeadersVisible = o.ShowColumnHeaders;
            Grid.ReadOnly = !View.OptionsBehavior.Editable || View.OptionsBehavior.ReadOnly;
            Grid.CellBorderStyle = o.ShowHorizontalLines == DefaultBoolean.False
                ? (o.ShowVerticalLines == DefaultBoolean.False ? DataGridViewCellBorderStyle.None : DataGridViewCellBorderStyle.SingleVertical)
                : (o.ShowVerticalLines == DefaultBoolean.False ? DataGridViewCellBorderStyle.SingleHorizontal : DataGridViewCellBorderStyle.Single);
            Grid.AutoSizeColumnsMode = o.ColumnAutoWidth ? DataGridViewAutoSizeColumnsMode.Fill : DataGridViewAutoSizeColumnsMode.None;
            int line = Font.Height + 9;
            Grid.RowTemplate.Height = o.ShowPreview ? line * 2 : line;
            Grid.DefaultCellStyle.Padding = o.ShowPreview ? new System.Windows.Forms.Padding(0, 0, 0, line) : System.Windows.Forms.Padding.Empty;
            var props = ListBindingHelper.GetListItemProperties(Binding);
            var cols = View.Columns.Where(c => c.Visible).OrderBy(c => c.VisibleIndex).ToList();
            Grid.Columns.Clear();
            foreach (var c in cols)
            {
                var type = props[c.FieldName ?? ""]?.PropertyType;
                DataGridViewColumn dc = c.ColumnEdit is RepositoryItemCheckEdit || type == typeof(bool)
                    ? new DataGridViewCheckBoxColumn { ThreeState = type != typeof(bool) }
                    : (DataGridViewColumn)new DataGridViewTextBoxColumn();
                dc.Name = c.Name ?? c.FieldName; dc.DataPropertyName = c.FieldName; dc.HeaderText = c.GetCaption();
                dc.Tag = c; dc.MinimumWidth = 10;
                dc.ReadOnly = Grid.ReadOnly || c.OptionsColumn.ReadOnly || !c.OptionsColumn.AllowEdit;
                if (o.ColumnAutoWidth) dc.FillWeight = Math.Max(1, c.Width); else dc.Width = Math.Max(10, c.Width);
                Grid.Columns.Add(dc);
            }
            if (o.ShowPreview) Grid.Invalidate();
            footer.Invalidate();
        }

        internal GridColumn ColumnAt(int index) => index >= 0 && index < Grid.Columns.Count ? Grid.Columns[index].Tag as GridColumn : null;

        void FormatCell(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (View == null || e.RowIndex < 0) return;
            var col = ColumnAt(e.ColumnIndex);
            if (col != null && !(Grid.Columns[e.ColumnIndex] is DataGridViewCheckBoxColumn))
            {
                var edit = col.ColumnEdit;
                if (col.DisplayFormat.FormatType != FormatType.None && !string.IsNullOrEmpty(col.DisplayFormat.FormatString)) { e.Value = col.DisplayFormat.GetDisplayText(e.Value); e.FormattingApplied = true; }
                else if (edit != null && !(edit is RepositoryItemTextEdit && edit.GetType() == typeof(RepositoryItemTextEdit))) { e.Value = edit.GetDisplayText(e.Value); e.FormattingApplied = true; }
            }
            var a = View.RaiseRowStyle(e.RowIndex);
            if (a == null) return;
            if (a.Appearance.Options.UseBackColor) { e.CellStyle.BackColor = a.Appearance.BackColor; if (a.HighPriority) e.CellStyle.SelectionBackColor = a.Appearance.BackColor; }
            if (a.Appearance.Options.UseForeColor) { e.CellStyle.ForeColor = a.Appearance.ForeColor; if (a.HighPriority) e.CellStyle.SelectionForeColor = a.Appearance.ForeColor; }
        }

        void PaintCell(object sender, DataGridViewCellPaintingEventArgs e)
        {
            if (View == null || e.RowIndex < 0 || e.ColumnIndex < 0) return;
            var col = ColumnAt(e.ColumnIndex);
            var info = new TextEditViewInfo { Bounds = e.CellBounds, EditValue = e.Value };
            if (col?.ColumnEdit is RepositoryItemImageComboBox combo) info.ContextImage = combo.GetImage(e.Value);
            var args = new RowCellCustomDrawEventArgs(e.Graphics, e.CellBounds, e.RowIndex, col, e.Value, Convert.ToString(e.FormattedValue), new GridCellInfo(e.RowIndex, col, e.CellBounds, info));
            // Changes a handler makes to args.Appearance are never applied here, and a new
            // DisplayText shows only in cells with an image, unlike DevExpress, whose default cell
            // drawing uses both when the handler leaves Handled false.
            View.RaiseCustomDrawCell(args);
            if (args.Handled) { e.Handled = true; return; }
            if (info.ContextImage == null) return;
            // The image goes before the text, as the image editor shows it.
            bool selected = (e.State & DataGridViewElementStates.Selected) != 0;
            var r = e.CellBounds; var img = info.ContextImage;
            using (var back = new SolidBrush(selected ? e.CellStyle.SelectionBackColor : e.CellStyle.BackColor)) e.Graphics.FillRectangle(back, r);
            e.Paint(e.ClipBounds, DataGridViewPaintParts.Border);
            int size = Math.Min(img.Height, r.Height - 2), top = r.Top + (r.Height - Grid.DefaultCellStyle.Padding.Bottom - size) / 2;
            e.Graphics.DrawImage(img, new Rectangle(r.Left + 2, Math.Max(r.Top + 1, top), size * img.Width / Math.Max(1, img.Height), size));
            var textRect = new Rectangle(r.Left + size + 6, r.Top, Math.Max(0, r.Width - size - 8), r.Height - Grid.DefaultCellStyle.Padding.Bottom);
            TextRenderer.DrawText(e.Graphics, args.DisplayText, e.CellStyle.Font, textRect, selected ? e.CellStyle.SelectionForeColor : e.CellStyle.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            e.Handled = true;
        }

        // ShowPreview: the PreviewFieldName text on a second line of each row.
        void PaintPreview(object sender, DataGridViewRowPostPaintEventArgs e)
        {
            if (View == null || !View.OptionsView.ShowPreview || string.IsNullOrEmpty(View.PreviewFieldName)) return;
            int line = Grid.DefaultCellStyle.Padding.Bottom;
            int left = Grid.RowHeadersVisible ? Grid.RowHeadersWidth : 0;
            var r = new Rectangle(e.RowBounds.Left + left + 12, e.RowBounds.Bottom - line, e.RowBounds.Width - left - 14, line - 1);
            TextRenderer.DrawText(e.Graphics, Convert.ToString(View.GetRowCellValue(e.RowIndex, View.PreviewFieldName)), Grid.Font, r, (e.State & DataGridViewElementStates.Selected) != 0 ? Grid.DefaultCellStyle.SelectionForeColor : Color.SteelBlue, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
        }

        void PaintFooter(object sender, PaintEventArgs e)
        {
            if (View == null) return;
            using (var pen = new Pen(SystemColors.ControlDark)) e.Graphics.DrawLine(pen, 0, 0, footer.Width, 0);
            for (int i = 0; i < Grid.Columns.Count; i++)
            {
                var col = ColumnAt(i);
                if (col == null || col.Summary.Count == 0) continue;
                var r = Grid.GetColumnDisplayRectangle(i, false);
                if (r.Width <= 0) continue;
                var text = string.Join(" ", col.Summary.Select(s => s.GetDisplayText(View.Values(s.FieldName ?? col.FieldName))));
                var box = new Rectangle(r.Left + 1, 2, r.Width - 2, footer.Height - 4);
                e.Graphics.DrawRectangle(SystemPens.ControlDark, box);
                TextRenderer.DrawText(e.Graphics, text, Grid.Font, box, SystemColors.ControlText, TextFormatFlags.VerticalCenter | TextFormatFlags.Right | TextFormatFlags.EndEllipsis);
            }
        }
    }
}

namespace DevExpress.XtraGrid.Columns
{
    public class OptionsColumn
    {
        public bool AllowFocus { get; set; } = true;
        public bool AllowEdit { get; set; } = true;
        public bool ReadOnly { get; set; }
    }

    public class GridColumn
    {
        string caption, fieldName; int width = 75, visibleIndex = -1; bool visible; RepositoryItem edit;
        internal GridView View;
        public GridColumn() { Summary.Changed += (s, e) => Changed(); }
        void Changed() => View?.Host?.Rebuild();
        public string Name { get; set; }
        public string Caption { get => caption; set { caption = value; Changed(); } }
        public string FieldName { get => fieldName; set { fieldName = value; Changed(); } }
        public int Width { get => width; set { width = value; Changed(); } }
        public bool Visible
        {
            get => visible;
            set { visible = value; if (value && visibleIndex < 0) visibleIndex = (View?.Columns.Select(c => c.visibleIndex).DefaultIfEmpty(-1).Max() ?? -1) + 1; if (!value) visibleIndex = -1; Changed(); }
        }
        public int VisibleIndex { get => visibleIndex; set { visibleIndex = value; visible = value >= 0; Changed(); } }
        public RepositoryItem ColumnEdit { get => edit; set { edit = value; Changed(); } }
        public FormatInfo DisplayFormat { get; } = new FormatInfo();
        public OptionsColumn OptionsColumn { get; } = new OptionsColumn();
        public GridColumnSummaryItemCollection Summary { get; } = new GridColumnSummaryItemCollection();
        public string GetCaption() => string.IsNullOrEmpty(caption) ? fieldName : caption;

        // Width that fits the caption and every cell text.
        public void BestFit()
        {
            if (View == null) return;
            var font = Control.DefaultFont;
            int w = TextRenderer.MeasureText(GetCaption() ?? "", font).Width;
            for (int i = 0; i < View.DataRowCount; i++)
                w = Math.Max(w, TextRenderer.MeasureText(View.GetDisplayText(i, this), font).Width);
            Width = w + 12;
        }
    }

    public class GridColumnCollection : NotifyingCollection<GridColumn>
    {
        public GridColumn this[string fieldName] => this.FirstOrDefault(c => string.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase));
    }

    public class GridColumnSortInfo
    {
        public GridColumnSortInfo(GridColumn column, ColumnSortOrder sortOrder) { Column = column; SortOrder = sortOrder; }
        public GridColumn Column { get; }
        public ColumnSortOrder SortOrder { get; }
    }
}

namespace DevExpress.XtraGrid.Views.Base
{
    public class BaseView : Component, ISupportInitialize
    {
        public GridControl GridControl { get; set; }
        public string Name { get; set; }
        public event EventHandler Click;
        public event EventHandler DoubleClick;
        internal void RaiseClick() => Click?.Invoke(this, EventArgs.Empty);
        internal void RaiseDoubleClick() => DoubleClick?.Invoke(this, EventArgs.Empty);
        public void BeginInit() { }
        public virtual void EndInit() { }
    }

    public class RowCellCustomDrawEventArgs : EventArgs
    {
        public RowCellCustomDrawEventArgs(Graphics graphics, Rectangle bounds, int rowHandle, GridColumn column, object cellValue, string displayText, object cell)
        { Graphics = graphics; Bounds = bounds; RowHandle = rowHandle; Column = column; CellValue = cellValue; DisplayText = displayText; Cell = cell; }
        public Graphics Graphics { get; }
        public Rectangle Bounds { get; }
        public int RowHandle { get; }
        public GridColumn Column { get; }
        public object CellValue { get; }
        public string DisplayText { get; set; }
        public object Cell { get; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public bool Handled { get; set; }
    }
    public delegate void RowCellCustomDrawEventHandler(object sender, RowCellCustomDrawEventArgs e);
}

namespace DevExpress.XtraGrid.Views.Grid.ViewInfo
{
    public class GridHitInfo
    {
        public bool InRow { get; internal set; }
        public bool InGroupRow { get; internal set; }
        public int RowHandle { get; internal set; } = GridControlConsts.InvalidRowHandle;
        public GridColumn Column { get; internal set; }
    }
    public class GridCellInfo
    {
        public GridCellInfo(int rowHandle, GridColumn column, Rectangle bounds, BaseEditViewInfo viewInfo) { RowHandle = rowHandle; Column = column; Bounds = bounds; ViewInfo = viewInfo; }
        public int RowHandle { get; }
        public GridColumn Column { get; }
        public Rectangle Bounds { get; }
        public BaseEditViewInfo ViewInfo { get; }
    }
    static class GridControlConsts { public const int InvalidRowHandle = -2147483648; }
}

namespace DevExpress.XtraGrid.Views.Grid
{
    public class GridOptionsView
    {
        public bool ShowFooter { get; set; }
        /// <summary>
        /// This stub draws no group panel whatever this value is, unlike DevExpress, which shows
        /// the group panel above the column headers while it is true.
        /// </summary>
        public bool ShowGroupPanel { get; set; } = true;
        public bool ShowPreview { get; set; }
        public DefaultBoolean ShowVerticalLines { get; set; } = DefaultBoolean.Default;
        public DefaultBoolean ShowHorizontalLines { get; set; } = DefaultBoolean.Default;
        public bool ShowViewCaption { get; set; }
        public bool ShowDetailButtons { get; set; } = true;
        public bool ShowColumnHeaders { get; set; } = true;
        public bool ShowGroupExpandCollapseButtons { get; set; } = true;
        public bool ShowIndicator { get; set; } = true;
        public bool ColumnAutoWidth { get; set; } = true;
    }
    public class GridOptionsBehavior
    {
        public bool Editable { get; set; } = true;
        public bool ReadOnly { get; set; }
        public DefaultBoolean AllowGroupExpandAnimation { get; set; }
        public bool AutoExpandAllGroups { get; set; }
        public bool AutoPopulateColumns { get; set; } = true;
    }
    public class GridOptionsSelection
    {
        public bool EnableAppearanceFocusedCell { get; set; } = true;
        public bool EnableAppearanceFocusedRow { get; set; } = true;
        public bool UseIndicatorForSelection { get; set; } = true;
    }
    /// <summary>
    /// AlwaysVisible is only stored here and no find panel is ever shown, unlike DevExpress, which
    /// keeps the find panel open above the rows while it is true.
    /// </summary>
    public class GridOptionsFind { public bool AlwaysVisible { get; set; } }
    public class GridOptionsPrint
    {
        public bool PrintFooter { get; set; } = true;
        public bool UsePrintStyles { get; set; } = true;
        public bool AutoWidth { get; set; } = true;
        public bool ExpandAllDetails { get; set; }
        public bool ExpandAllGroups { get; set; } = true;
        public bool PrintDetails { get; set; }
    }

    public class RowStyleEventArgs : EventArgs
    {
        public RowStyleEventArgs(int rowHandle) { RowHandle = rowHandle; }
        public int RowHandle { get; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public bool HighPriority { get; set; }
    }
    public delegate void RowStyleEventHandler(object sender, RowStyleEventArgs e);

    public class GridView : BaseView
    {
        string viewCaption, previewField;
        internal GridViewHost Host;
        public GridView() { Columns.Changed += (s, e) => { foreach (var c in Columns) c.View = this; Host?.Rebuild(); }; }
        public GridView(GridControl grid) : this() { GridControl = grid; }
        public GridColumnCollection Columns { get; } = new GridColumnCollection();
        public GridOptionsView OptionsView { get; } = new GridOptionsView();
        public GridOptionsBehavior OptionsBehavior { get; } = new GridOptionsBehavior();
        public GridOptionsSelection OptionsSelection { get; } = new GridOptionsSelection();
        public GridOptionsFind OptionsFind { get; } = new GridOptionsFind();
        public GridOptionsPrint OptionsPrint { get; } = new GridOptionsPrint();
        /// <summary>
        /// This stub keeps SortInfo as a plain list that is never applied to the rows, unlike
        /// DevExpress, where entries in SortInfo sort the view.
        /// </summary>
        public List<GridColumnSortInfo> SortInfo { get; } = new List<GridColumnSortInfo>();
        public XtraEditors.Controls.BorderStyles BorderStyle { get; set; }
        public int GroupCount { get; set; }
        public string ViewCaption { get => viewCaption; set { viewCaption = value; Host?.Rebuild(); } }
        public string PreviewFieldName { get => previewField; set { previewField = value; Host?.Grid.Invalidate(); } }
        public event RowStyleEventHandler RowStyle;
        public event RowCellCustomDrawEventHandler CustomDrawCell;
        public override void EndInit() => Host?.Rebuild();

        DataGridView Grid => Host?.Grid;
        internal RowStyleEventArgs RaiseRowStyle(int row)
        {
            if (RowStyle == null) return null;
            var e = new RowStyleEventArgs(row);
            RowStyle(this, e);
            return e;
        }
        internal void RaiseCustomDrawCell(RowCellCustomDrawEventArgs e) => CustomDrawCell?.Invoke(this, e);

        // A column per field of the bound list (list-valued fields are detail levels, not columns).
        internal void PopulateColumns(object list)
        {
            foreach (PropertyDescriptor p in ListBindingHelper.GetListItemProperties(list))
            {
                if (typeof(IList).IsAssignableFrom(p.PropertyType) || p.PropertyType == typeof(byte[])) continue;
                Columns.Add(new GridColumn { FieldName = p.Name, Caption = p.DisplayName, Name = "col" + p.Name, Visible = true, VisibleIndex = Columns.Count });
            }
        }

        public int DataRowCount => Grid?.RowCount ?? 0;
        public int RowCount => DataRowCount;
        public bool IsValidRowHandle(int rowHandle) => rowHandle >= 0 && rowHandle < DataRowCount;
        public bool IsGroupRow(int rowHandle) => rowHandle < 0 && rowHandle != GridControlConsts.InvalidRowHandle;
        public object GetRow(int rowHandle) => IsValidRowHandle(rowHandle) ? Grid.Rows[rowHandle].DataBoundItem : null;
        public DataRow GetDataRow(int rowHandle) => (GetRow(rowHandle) as DataRowView)?.Row;
        public object GetRowCellValue(int rowHandle, GridColumn column) => GetRowCellValue(rowHandle, column?.FieldName);
        public object GetRowCellValue(int rowHandle, string fieldName)
        {
            var row = GetRow(rowHandle);
            if (row == null || string.IsNullOrEmpty(fieldName)) return null;
            if (row is DataRowView drv) return drv.Row.Table.Columns.Contains(fieldName) ? drv[fieldName] : null;
            return TypeDescriptor.GetProperties(row)[fieldName]?.GetValue(row);
        }
        internal string GetDisplayText(int rowHandle, GridColumn column)
        {
            var v = GetRowCellValue(rowHandle, column);
            if (column.DisplayFormat.FormatType != FormatType.None && !string.IsNullOrEmpty(column.DisplayFormat.FormatString)) return column.DisplayFormat.GetDisplayText(v);
            return column.ColumnEdit?.GetDisplayText(v) ?? Convert.ToString(v);
        }
        internal IEnumerable<object> Values(string fieldName) => Enumerable.Range(0, DataRowCount).Select(i => GetRowCellValue(i, fieldName));

        // The handle of the row showing the dataSourceIndex-th item of the bound table or list.
        public int GetRowHandle(int dataSourceIndex)
        {
            if (Host == null || dataSourceIndex < 0) return GridControlConsts.InvalidRowHandle;
            object item = null;
            var list = Host.Binding.List;
            if (list is DataView dv) { if (dataSourceIndex < dv.Table.Rows.Count) item = dv.Table.Rows[dataSourceIndex]; }
            else if (list != null && dataSourceIndex < list.Count) item = list[dataSourceIndex];
            for (int i = 0; i < DataRowCount; i++)
            {
                var bound = Grid.Rows[i].DataBoundItem;
                if (ReferenceEquals(bound, item) || (bound is DataRowView r && ReferenceEquals(r.Row, item))) return i;
            }
            return GridControlConsts.InvalidRowHandle;
        }

        public int FocusedRowHandle
        {
            get => Grid?.CurrentCell != null ? Grid.CurrentCell.RowIndex : GridControlConsts.InvalidRowHandle;
            set
            {
                if (!IsValidRowHandle(value)) return;
                var cell = Grid.Rows[value].Cells.Cast<DataGridViewCell>().FirstOrDefault(c => c.Visible);
                if (cell != null) Grid.CurrentCell = cell;
                Grid.Rows[value].Selected = true;
            }
        }
        public int[] GetSelectedRows()
        {
            if (Grid == null) return new int[0];
            var rows = Grid.SelectedRows.Cast<DataGridViewRow>().Select(r => r.Index).OrderBy(i => i).ToArray();
            return rows.Length > 0 || Grid.CurrentCell == null ? rows : new[] { Grid.CurrentCell.RowIndex };
        }
        public bool IsRowSelected(int rowHandle) => IsValidRowHandle(rowHandle) && Grid.Rows[rowHandle].Selected;
        public void ClearSelection() => Grid?.ClearSelection();
        /// <summary>
        /// This stub returns whether any row was deleted, unlike DevExpress, where
        /// DeleteSelectedRows returns nothing.
        /// </summary>
        public bool DeleteSelectedRows()
        {
            var items = GetSelectedRows().Select(GetRow).Where(r => r != null).ToList();
            foreach (var item in items)
            {
                if (item is DataRowView drv) drv.Delete();
                else Host.Binding.Remove(item);
            }
            RefreshData();
            return items.Count > 0;
        }
        public void RefreshData()
        {
            if (Host == null) return;
            Host.Binding.ResetBindings(false);
            Grid.Invalidate();
            if (GridControl?.MainView == this) GridControl.UpdateDetails();
        }
        public bool Focus() => Grid?.Focus() ?? false;

        // Point in GridControl coordinates (as from GridControl.PointToClient(Control.MousePosition)).
        public GridHitInfo CalcHitInfo(Point pt)
        {
            var info = new GridHitInfo();
            if (Grid == null || GridControl == null || !Grid.IsHandleCreated) return info;
            var p = Grid.PointToClient(GridControl.PointToScreen(pt));
            var hit = Grid.HitTest(p.X, p.Y);
            if ((hit.Type == DataGridViewHitTestType.Cell || hit.Type == DataGridViewHitTestType.RowHeader) && hit.RowIndex >= 0)
            { info.InRow = true; info.RowHandle = hit.RowIndex; }
            if (hit.ColumnIndex >= 0) info.Column = Host.ColumnAt(hit.ColumnIndex);
            return info;
        }

        public void ExpandMasterRow(int rowHandle) => GridControl?.ExpandMasterRow(rowHandle);
        public void CollapseMasterRow(int rowHandle) => GridControl?.CollapseMasterRow(rowHandle);
        public BaseView GetDetailView(int rowHandle, int relationIndex) => GridControl?.GetDetailView(rowHandle, relationIndex);

        public void ExportToXls(string path, XtraPrinting.XlsExportOptions options) => XtraPrinting.GridExporter.Export(this, path, false, options);
        public void ExportToXlsx(string path, XtraPrinting.XlsxExportOptions options) => XtraPrinting.GridExporter.Export(this, path, true, options);
    }
}
