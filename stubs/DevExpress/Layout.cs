// Stand-in for the DevExpress WinForms layout control (DevExpress.XtraLayout, DevExpress.XtraLayout.Utils): only
// what the project's forms use, written from the callers. Each control stays where the designer placed it;
// the layout control draws item captions to the left of their controls, frames and captions of groups, and
// the tab headers of tabbed groups. Visibility=Never, hidden groups and unselected tab pages hide controls.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraLayout.Utils;

namespace DevExpress.XtraLayout.Utils
{
    public enum LayoutVisibility { Always, Never }

    public struct Padding
    {
        public Padding(int all) : this(all, all, all, all) { }
        public Padding(int left, int right, int top, int bottom) { Left = left; Right = right; Top = top; Bottom = bottom; }
        public int Left { get; set; }
        public int Right { get; set; }
        public int Top { get; set; }
        public int Bottom { get; set; }
    }
}

namespace DevExpress.XtraLayout
{
    public enum SizeConstraintsType { Default, Custom }
    public enum TextAlignModeItem { UseParentOptions, CustomSize }

    public class OptionsView
    {
        public bool UseDefaultDragAndDropRendering { get; set; } = true;
        public Color ItemBorderColor { get; set; }
    }

    public abstract class BaseLayoutItem : Component, ISupportInitialize
    {
        string text = ""; LayoutVisibility visibility; bool textVisible = true;
        internal LayoutGroup ParentGroup;
        internal LayoutControl OwnerControl;
        public BaseLayoutItem() { AppearanceItemCaption.Changed += (s, e) => Refresh(); }
        internal LayoutControl Owner => OwnerControl ?? ParentGroup?.Owner;
        internal void Refresh() => Owner?.UpdateItems();
        public string Name { get; set; }
        public string Text { get => text; set { text = value; Refresh(); } }
        public string CustomizationFormText { get; set; }
        /// <summary>
        /// Location, Size, MinSize, MaxSize and SizeConstraintsType are only stored in this stub,
        /// whereas the DevExpress layout control places and sizes each item's control from them;
        /// here a control keeps the bounds it already has.
        /// </summary>
        public Point Location { get; set; }
        public Size Size { get; set; }
        public Size MinSize { get; set; }
        public Size MaxSize { get; set; }
        public SizeConstraintsType SizeConstraintsType { get; set; }
        public Size TextSize { get; set; }
        public bool TextVisible { get => textVisible; set { textVisible = value; Refresh(); } }
        public TextAlignModeItem TextAlignMode { get; set; }
        public int TextToControlDistance { get; set; } = 5;
        /// <summary>
        /// Padding and Spacing are only stored here, while DevExpress applies them as room inside
        /// and around each item.
        /// </summary>
        public Utils.Padding Padding { get; set; }
        public Utils.Padding Spacing { get; set; }
        public bool AllowHotTrack { get; set; }
        public LayoutVisibility Visibility { get => visibility; set { visibility = value; Refresh(); } }
        public AppearanceObject AppearanceItemCaption { get; } = new AppearanceObject();
        public void BeginInit() { }
        public void EndInit() => Refresh();
        internal bool Shown => visibility == LayoutVisibility.Always;
        internal abstract IEnumerable<Control> AllControls();
    }

    public class LayoutControlItem : BaseLayoutItem
    {
        Control control; bool enabled = true;
        public Control Control { get => control; set { control = value; Refresh(); } }
        public bool Enabled { get => enabled; set { enabled = value; if (control != null) control.Enabled = value; } }
        internal override IEnumerable<Control> AllControls() => control == null ? Enumerable.Empty<Control>() : new[] { control };
    }
    public class EmptySpaceItem : BaseLayoutItem
    {
        internal override IEnumerable<Control> AllControls() => Enumerable.Empty<Control>();
    }
    public class SplitterItem : EmptySpaceItem
    {
        /// <summary>
        /// IsCollapsed and IsCollapsible are only stored in this stub, and the splitter draws
        /// nothing and cannot be dragged; the DevExpress splitter item resizes the items beside it
        /// when dragged and can collapse one of them.
        /// </summary>
        public bool IsCollapsed { get; set; }
        public DefaultBoolean IsCollapsible { get; set; }
    }

    public class LayoutGroupItemCollection : NotifyingCollection<BaseLayoutItem> { }

    public abstract class LayoutGroup : BaseLayoutItem
    {
        protected LayoutGroup() { Items.Changed += (s, e) => { foreach (var i in Items) i.ParentGroup = this; Refresh(); }; AppearanceGroup.Changed += (s, e) => Refresh(); }
        public LayoutGroupItemCollection Items { get; } = new LayoutGroupItemCollection();
        public bool GroupBordersVisible { get; set; } = true;
        public DefaultBoolean EnableIndentsWithoutBorders { get; set; }
        /// <summary>
        /// ExpandButtonVisible is only stored: this stub never draws a caption button and cannot
        /// collapse a group, unlike DevExpress, where the button expands and collapses the group.
        /// </summary>
        public bool ExpandButtonVisible { get; set; }
        public AppearanceObject AppearanceGroup { get; } = new AppearanceObject();
        internal override IEnumerable<Control> AllControls() => Items.SelectMany(i => i.AllControls());
        internal virtual IEnumerable<BaseLayoutItem> Children => Items;
    }
    public class LayoutControlGroup : LayoutGroup { }

    public class TabbedGroupAppearance
    {
        public AppearanceObject HeaderActive { get; } = new AppearanceObject();
        public AppearanceObject Header { get; } = new AppearanceObject();
    }

    public class TabbedControlGroup : LayoutGroup
    {
        LayoutControlGroup selected;
        public TabbedControlGroup() { TabPages.Changed += (s, e) => { foreach (var i in TabPages) i.ParentGroup = this; Refresh(); }; }
        public LayoutGroupItemCollection TabPages { get; } = new LayoutGroupItemCollection();
        public TabbedGroupAppearance AppearanceTabPage { get; } = new TabbedGroupAppearance();
        public LayoutControlGroup SelectedTabPage
        {
            get => selected != null && selected.Shown && TabPages.Contains(selected) ? selected : TabPages.OfType<LayoutControlGroup>().FirstOrDefault(p => p.Shown);
            set { selected = value; Refresh(); }
        }
        internal override IEnumerable<Control> AllControls() => TabPages.SelectMany(i => i.AllControls());
        internal override IEnumerable<BaseLayoutItem> Children => TabPages;
    }

    public class HiddenItemCollection : List<BaseLayoutItem> { }

    public class LayoutControl : Panel, ISupportInitialize
    {
        LayoutControlGroup root; int updating;
        readonly List<(Rectangle rect, TabbedControlGroup group, LayoutControlGroup page)> tabHeaders = new List<(Rectangle, TabbedControlGroup, LayoutControlGroup)>();
        public LayoutControl() { SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint, true); }
        public LayoutControlGroup Root { get => root; set { root = value; if (value != null) value.OwnerControl = this; UpdateItems(); } }
        public OptionsView OptionsView { get; } = new OptionsView();
        public HiddenItemCollection HiddenItems { get; } = new HiddenItemCollection();
        public void BeginInit() => updating++;
        public void EndInit() { updating = Math.Max(0, updating - 1); UpdateItems(); }
        public void BeginUpdate() => updating++;
        public void EndUpdate() { updating = Math.Max(0, updating - 1); UpdateItems(); }

        // Shows exactly the controls of items that are shown (with all their groups, and on the selected tab).
        internal void UpdateItems()
        {
            if (updating > 0 || root == null) return;
            foreach (var item in HiddenItems) foreach (var c in item.AllControls()) c.Visible = false;
            Apply(root, true);
            Invalidate();
        }
        void Apply(BaseLayoutItem item, bool visible)
        {
            visible &= item.Shown;
            if (item is LayoutControlItem li && li.Control != null) { li.Control.Visible = visible; if (visible) li.Control.Enabled = li.Enabled; }
            if (item is TabbedControlGroup t) { var sel = t.SelectedTabPage; foreach (var p in t.TabPages) Apply(p, visible && p == sel); }
            else if (item is LayoutGroup g) foreach (var i in g.Items) Apply(i, visible);
        }

        Rectangle Bounds(BaseLayoutItem item)
        {
            if (item is LayoutControlItem li)
            {
                var c = li.Control;
                if (c == null || c.Parent != this) return Rectangle.Empty;
                return CaptionRect(li, c) is Rectangle r ? Rectangle.Union(r, c.Bounds) : c.Bounds;
            }
            if (!(item is LayoutGroup g)) return Rectangle.Empty;
            var rects = g.Children.Select(i => i is LayoutGroup sub ? Frame(sub) : Bounds(i)).Where(r => !r.IsEmpty).ToList();
            return rects.Count == 0 ? Rectangle.Empty : rects.Aggregate(Rectangle.Union);
        }
        Rectangle? CaptionRect(BaseLayoutItem item, Control c)
        {
            if (!(item is LayoutControlItem) || !item.TextVisible || string.IsNullOrEmpty(item.Text)) return null;
            int w = item.TextSize.Width > 0 ? item.TextSize.Width : TextRenderer.MeasureText(item.Text, Font).Width;
            return new Rectangle(c.Left - item.TextToControlDistance - w, c.Top, w, c.Height);
        }
        // A group's frame: its controls and captions, with room for its caption (or tab headers) above.
        Rectangle Frame(LayoutGroup g)
        {
            var r = Bounds(g);
            if (r.IsEmpty) return r;
            if (g is TabbedControlGroup) { r.Inflate(4, 4); r.Y -= 22; r.Height += 22; }
            else if (g.GroupBordersVisible && g.ParentGroup is TabbedControlGroup == false) { r.Inflate(4, 4); if (g.TextVisible) { r.Y -= 18; r.Height += 18; } }
            return r;
        }
        bool IsShown(BaseLayoutItem item)
        {
            for (var i = item; i != null; i = i.ParentGroup)
                if (!i.Shown || (i.ParentGroup is TabbedControlGroup t && t.SelectedTabPage != i)) return false;
            return !HiddenItems.Contains(item);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            tabHeaders.Clear();
            if (root != null) Paint(e.Graphics, root);
        }
        void Paint(Graphics g, BaseLayoutItem item)
        {
            if (!IsShown(item)) return;
            if (item is LayoutControlItem li && li.Control != null && CaptionRect(li, li.Control) is Rectangle cr)
            {
                var a = li.AppearanceItemCaption;
                // No padding: the designer's TextSize is the width of the text alone.
                var flags = TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPadding | (a.Options.UseTextOptions && a.TextOptions.HAlignment == HorzAlignment.Far ? TextFormatFlags.Right : TextFormatFlags.Left);
                TextRenderer.DrawText(g, li.Text, a.Options.UseFont && a.Font != null ? a.Font : Font, cr, a.Options.UseForeColor ? a.ForeColor : ForeColor, flags);
            }
            if (item is TabbedControlGroup tabs)
            {
                var r = Frame(tabs);
                if (r.IsEmpty) return;
                int x = r.Left;
                foreach (var page in tabs.TabPages.OfType<LayoutControlGroup>().Where(p => p.Shown))
                {
                    bool active = page == tabs.SelectedTabPage;
                    var font = active && tabs.AppearanceTabPage.HeaderActive.Options.UseFont && tabs.AppearanceTabPage.HeaderActive.Font != null ? tabs.AppearanceTabPage.HeaderActive.Font : Font;
                    var head = new Rectangle(x, r.Top, TextRenderer.MeasureText(page.Text, font).Width + 16, 22);
                    using (var b = new SolidBrush(active ? SystemColors.Window : SystemColors.ControlLight)) g.FillRectangle(b, head);
                    g.DrawRectangle(SystemPens.ControlDark, head);
                    TextRenderer.DrawText(g, page.Text, font, head, ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
                    tabHeaders.Add((head, tabs, page));
                    x = head.Right;
                }
                g.DrawRectangle(SystemPens.ControlDark, new Rectangle(r.Left, r.Top + 22, Math.Max(r.Width, x - r.Left) - 1, r.Height - 23));
                var sel = tabs.SelectedTabPage;
                if (sel != null) foreach (var i in sel.Items) Paint(g, i);
                return;
            }
            if (item is LayoutGroup group)
            {
                if (group.GroupBordersVisible && group != root && !(group.ParentGroup is TabbedControlGroup))
                {
                    var r = Frame(group);
                    if (!r.IsEmpty)
                    {
                        g.DrawRectangle(SystemPens.ControlDark, new Rectangle(r.Left, r.Top, r.Width - 1, r.Height - 1));
                        if (group.TextVisible)
                        {
                            var head = new Rectangle(r.Left + 1, r.Top + 1, r.Width - 2, 17);
                            using (var b = new SolidBrush(SystemColors.ControlLight)) g.FillRectangle(b, head);
                            var a = group.AppearanceGroup;
                            TextRenderer.DrawText(g, group.Text, a.Options.UseFont && a.Font != null ? a.Font : Font, new Rectangle(head.Left + 4, head.Top, head.Width - 4, head.Height), ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
                        }
                    }
                }
                foreach (var i in group.Items) Paint(g, i);
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            foreach (var (rect, group, page) in tabHeaders)
                if (rect.Contains(e.Location)) { group.SelectedTabPage = page; return; }
        }
        protected override void OnControlAdded(ControlEventArgs e) { base.OnControlAdded(e); e.Control.VisibleChanged += (s, a) => Invalidate(); }
    }
}
