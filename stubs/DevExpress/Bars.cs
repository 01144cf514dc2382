// Stand-in for the DevExpress WinForms bars and ribbon (DevExpress.XtraBars, DevExpress.XtraBars.Ribbon): only
// what the project's forms use, written from the callers. The ribbon is a strip of page tabs and header items
// over the groups of the selected page; each item is a flat button (or a label / progress bar).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraBars
{
    public enum BarItemVisibility { Always, Never }
    public enum BarItemLinkAlignment { Default, Right }

    public class ItemClickEventArgs : EventArgs
    {
        public ItemClickEventArgs(BarItem item, BarItemLink link) { Item = item; Link = link; }
        public BarItem Item { get; }
        public BarItemLink Link { get; }
    }
    public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);

    public class BarItemImageOptions
    {
        readonly BarItem owner; Image image, large; int index = -1, largeIndex = -1;
        internal BarItemImageOptions(BarItem owner) { this.owner = owner; }
        public Image Image { get => image; set { image = value; owner.OnChanged(); } }
        public Image LargeImage { get => large; set { large = value; owner.OnChanged(); } }
        public int ImageIndex { get => index; set { index = value; owner.OnChanged(); } }
        public int LargeImageIndex { get => largeIndex; set { largeIndex = value; owner.OnChanged(); } }
        public DefaultBoolean AllowGlyphSkinning { get; set; }
    }

    public class BarItem : Component
    {
        string caption = ""; bool enabled = true; BarItemVisibility visibility; SuperToolTip superTip;
        internal event EventHandler Changed;
        public BarItem() { ImageOptions = new BarItemImageOptions(this); }
        internal void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);
        public int Id { get; set; }
        public string Name { get; set; }
        public string Caption { get => caption; set { caption = value; OnChanged(); } }
        public bool Enabled { get => enabled; set { enabled = value; OnChanged(); } }
        public BarItemVisibility Visibility { get => visibility; set { visibility = value; OnChanged(); } }
        public BarItemLinkAlignment Alignment { get; set; }
        public BarItemImageOptions ImageOptions { get; }
        public int ImageIndex { get => ImageOptions.ImageIndex; set => ImageOptions.ImageIndex = value; }
        public int LargeImageIndex { get => ImageOptions.LargeImageIndex; set => ImageOptions.LargeImageIndex = value; }
        public SuperToolTip SuperTip { get => superTip; set { superTip = value; OnChanged(); } }
        public event ItemClickEventHandler ItemClick;
        public void PerformClick() { if (enabled) ItemClick?.Invoke(this, new ItemClickEventArgs(this, null)); }
        internal bool IsVisible => visibility == BarItemVisibility.Always;
    }
    public class BarButtonItem : BarItem { }
    public class BarStaticItem : BarItem { }
    public class BarEditItem : BarItem
    {
        RepositoryItem edit; object value;
        public RepositoryItem Edit { get => edit; set { if (edit != null) edit.Changed -= Relay; edit = value; if (value != null) value.Changed += Relay; OnChanged(); } }
        void Relay(object s, EventArgs e) => OnChanged();
        public object EditValue { get => value; set { this.value = value; OnChanged(); EditValueChanged?.Invoke(this, EventArgs.Empty); } }
        public int EditWidth { get; set; } = 100;
        public event EventHandler EditValueChanged;
    }

    public class BarItemLink
    {
        internal BarItemLink(BarItem item) { Item = item; }
        public BarItem Item { get; }
    }
    public class BarItemLinkCollection : List<BarItemLink>
    {
        internal event EventHandler Changed;
        public BarItemLink Add(BarItem item) { var link = new BarItemLink(item); Add(link); Changed?.Invoke(this, EventArgs.Empty); return link; }
    }
    public class BarItems : NotifyingCollection<BarItem> { }

    // A flat button, label or progress bar showing one item link; it follows the item's changes.
    internal static class BarItemView
    {
        internal static Control Create(BarItem item, RibbonControl ribbon, bool large)
        {
            Control c;
            if (item is BarStaticItem) c = new Label { AutoSize = true, Padding = new System.Windows.Forms.Padding(2, 5, 2, 0) };
            else if (item is BarEditItem edit && edit.Edit is RepositoryItemProgressBar) c = new ProgressBar { Width = edit.EditWidth, Height = 16, Margin = new System.Windows.Forms.Padding(3, 4, 3, 0) };
            else
            {
                // Any other item becomes a flat button showing its caption, including a
                // BarEditItem whose Edit is not a progress bar. DevExpress would show that item's
                // editor instead.
                var b = new Button { FlatStyle = FlatStyle.Flat, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, TextImageRelation = large ? TextImageRelation.ImageAboveText : TextImageRelation.ImageBeforeText, Margin = new System.Windows.Forms.Padding(1), MinimumSize = large ? new Size(48, 0) : Size.Empty };
                b.FlatAppearance.BorderSize = 0;
                b.Click += (s, e) => item.PerformClick();
                c = b;
            }
            EventHandler update = (s, e) => Update(c, item, ribbon, large);
            item.Changed += update;
            c.Disposed += (s, e) => item.Changed -= update;
            Update(c, item, ribbon, large);
            return c;
        }
        static void Update(Control c, BarItem item, RibbonControl ribbon, bool large)
        {
            c.Text = large ? TwoLines(item.Caption) : item.Caption;
            c.Enabled = item.Enabled;
            c.Visible = item.IsVisible;
            if (c is Button b)
            {
                var o = item.ImageOptions;
                b.Image = large ? o.LargeImage ?? ImageCollection.Get(ribbon?.LargeImages, o.LargeImageIndex) ?? o.Image ?? ImageCollection.Get(ribbon?.Images, o.ImageIndex)
                                : o.Image ?? ImageCollection.Get(ribbon?.Images, o.ImageIndex) ?? o.LargeImage;
                if (b.Image != null && (b.Image.Height > (large ? 32 : 16))) b.Image = new Bitmap(b.Image, large ? 32 : 16, large ? 32 : 16);
            }
            if (c is ProgressBar p && item is BarEditItem edit && edit.Edit is RepositoryItemProgressBar rp)
            {
                p.Minimum = Math.Min(rp.Minimum, rp.Maximum); p.Maximum = rp.Maximum;
                try { p.Value = Math.Max(p.Minimum, Math.Min(p.Maximum, Convert.ToInt32(edit.EditValue ?? 0))); } catch (Exception) { }
            }
            SuperToolTip.Attach(c, item.SuperTip);
        }
        // A large item's caption goes on two lines, broken at the space nearest its middle, as in the real ribbon.
        static string TwoLines(string caption)
        {
            int middle = caption.Length / 2, before = caption.LastIndexOf(' ', middle), after = caption.IndexOf(' ', middle);
            int at = before < 0 || (after >= 0 && after - middle < middle - before) ? after : before;
            return at < 0 ? caption : caption.Substring(0, at) + "\n" + caption.Substring(at + 1);
        }
    }
}

namespace DevExpress.XtraBars.Ribbon
{
    public class RibbonPageGroup : Component
    {
        string text = ""; bool visible = true;
        internal event EventHandler Changed;
        public RibbonPageGroup() { ItemLinks.Changed += (s, e) => Changed?.Invoke(this, e); }
        public string Name { get; set; }
        public string Text { get => text; set { text = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public bool Visible { get => visible; set { visible = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public BarItemLinkCollection ItemLinks { get; } = new BarItemLinkCollection();
    }
    public class RibbonPageGroupCollection : NotifyingCollection<RibbonPageGroup> { }

    public class RibbonPage : Component
    {
        string text = ""; bool visible = true;
        internal event EventHandler Changed;
        public RibbonPage() { Groups.Changed += (s, e) => { foreach (var g in Groups) { g.Changed -= Relay; g.Changed += Relay; } Relay(s, e); }; }
        void Relay(object s, EventArgs e) => Changed?.Invoke(this, e);
        public string Name { get; set; }
        public string Text { get => text; set { text = value; Relay(this, EventArgs.Empty); } }
        public bool Visible { get => visible; set { visible = value; Relay(this, EventArgs.Empty); } }
        public RibbonPageGroupCollection Groups { get; } = new RibbonPageGroupCollection();
    }
    public class RibbonPageCollection : NotifyingCollection<RibbonPage> { }

    public class RibbonQuickAccessToolbar
    {
        public bool ShowCustomizeItem { get; set; } = true;
        public BarItemLinkCollection ItemLinks { get; } = new BarItemLinkCollection();
    }

    // Top strip: page tabs on the left, PageHeaderItemLinks on the right; below it the groups of the selected page.
    public class RibbonControl : Control, ISupportInitialize
    {
        readonly FlowLayoutPanel tabs = new FlowLayoutPanel { Dock = DockStyle.Left, AutoSize = true, WrapContents = false };
        readonly FlowLayoutPanel header = new FlowLayoutPanel { Dock = DockStyle.Right, AutoSize = true, WrapContents = false, FlowDirection = FlowDirection.RightToLeft };
        readonly Panel strip = new Panel { Dock = DockStyle.Top, Height = 26 };
        readonly FlowLayoutPanel groups = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false, AutoScroll = false };
        RibbonPage selected; bool dirty = true, initializing;

        public RibbonControl()
        {
            Dock = DockStyle.Top; Height = 116;
            strip.Controls.Add(tabs); strip.Controls.Add(header);
            Controls.Add(groups); Controls.Add(strip);
            BackColor = SystemColors.Control;
            // These two items are created but never placed in any panel, so they are never shown.
            // DevExpress shows the expand/collapse button in the page header.
            ExpandCollapseItem = new BarButtonItem();
            SearchEditItem = new BarEditItem();
            Pages.Changed += (s, e) => { foreach (var p in Pages) { p.Changed -= Rebuild; p.Changed += Rebuild; } Rebuild(s, e); };
            PageHeaderItemLinks.Changed += Rebuild;
            Toolbar.ItemLinks.Changed += Rebuild;
            Rebuild(this, EventArgs.Empty);
        }
        public BarItems Items { get; } = new BarItems();
        public RibbonPageCollection Pages { get; } = new RibbonPageCollection();
        public BarItemLinkCollection PageHeaderItemLinks { get; } = new BarItemLinkCollection();
        public RibbonQuickAccessToolbar Toolbar { get; } = new RibbonQuickAccessToolbar();
        public BarItem ExpandCollapseItem { get; }
        public BarEditItem SearchEditItem { get; }
        public object Images { get; set; }
        public object LargeImages { get; set; }
        public int MaxItemId { get; set; }
        public RibbonPage SelectedPage { get => selected ?? Pages.FirstOrDefault(p => p.Visible); set { selected = value; Rebuild(this, EventArgs.Empty); } }
        public void BeginInit() => initializing = true;
        public void EndInit() { initializing = false; Rebuild(this, EventArgs.Empty); }

        void Rebuild(object sender, EventArgs e)
        {
            dirty = true;
            // With nothing else to show, the real ribbon holds just the RibbonForm's caption, which here is the window's own.
            Visible = Pages.Count > 0 || PageHeaderItemLinks.Count > 0 || Toolbar.ItemLinks.Count > 0;
            if (!initializing && IsHandleCreated) BeginInvoke((Action)Build);
        }
        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); Build(); }

        void Build()
        {
            if (!dirty || IsDisposed) return;
            dirty = false;
            SuspendLayout();
            foreach (var panel in new Control[] { tabs, header, groups })
                foreach (Control c in panel.Controls.Cast<Control>().ToList()) c.Dispose();
            var page = SelectedPage;
            foreach (var p in Pages.Where(p => p.Visible))
            {
                var tab = new Button { Text = p.Text, FlatStyle = FlatStyle.Flat, AutoSize = true, Margin = new System.Windows.Forms.Padding(2, 2, 0, 0), BackColor = p == page ? SystemColors.Window : SystemColors.Control };
                tab.FlatAppearance.BorderSize = p == page ? 1 : 0;
                var target = p;
                tab.Click += (s, a) => SelectedPage = target;
                tabs.Controls.Add(tab);
            }
            // Quick access toolbar links are shown here in the header strip, next to the
            // PageHeaderItemLinks. In DevExpress they sit in a separate toolbar.
            foreach (var link in PageHeaderItemLinks.Concat(Toolbar.ItemLinks)) header.Controls.Add(BarItemView.Create(link.Item, this, false));
            if (page != null)
                foreach (var g in page.Groups.Where(g => g.Visible))
                {
                    var box = new Panel { Height = Math.Max(40, groups.ClientSize.Height - 4), AutoSize = true, AutoSizeMode = AutoSizeMode.GrowOnly, Margin = new System.Windows.Forms.Padding(2), BorderStyle = BorderStyle.FixedSingle };
                    var items = new FlowLayoutPanel { Dock = DockStyle.Fill, AutoSize = true, WrapContents = false };
                    foreach (var link in g.ItemLinks) items.Controls.Add(BarItemView.Create(link.Item, this, true));
                    var caption = new Label { Text = g.Text, Dock = DockStyle.Bottom, Height = 16, TextAlign = ContentAlignment.MiddleCenter, ForeColor = SystemColors.GrayText };
                    box.Controls.Add(items); box.Controls.Add(caption);
                    groups.Controls.Add(box);
                }
            strip.Visible = Pages.Count > 0 || PageHeaderItemLinks.Count > 0 || Toolbar.ItemLinks.Count > 0;
            ResumeLayout(true);
        }
    }

    // Status bar at the bottom of a RibbonForm: the item links left to right (right-aligned items last).
    public class RibbonStatusBar : Control
    {
        readonly FlowLayoutPanel left = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false };
        readonly FlowLayoutPanel right = new FlowLayoutPanel { Dock = DockStyle.Right, AutoSize = true, WrapContents = false, FlowDirection = FlowDirection.RightToLeft };
        public RibbonStatusBar()
        {
            Dock = DockStyle.Bottom; Height = 27;
            Controls.Add(left); Controls.Add(right);
            // Each Changed event adds a control only for the last link, and only Add(BarItem)
            // raises that event. Links added through the inherited List methods, or removed, leave
            // the bar as it was. DevExpress keeps the bar in step with ItemLinks.
            ItemLinks.Changed += (s, e) =>
            {
                var link = ItemLinks.Last();
                (link.Item.Alignment == BarItemLinkAlignment.Right ? right : left).Controls.Add(BarItemView.Create(link.Item, Ribbon, false));
            };
        }
        public RibbonControl Ribbon { get; set; }
        public BarItemLinkCollection ItemLinks { get; } = new BarItemLinkCollection();
    }

    public class RibbonForm : XtraForm
    {
        public RibbonControl Ribbon { get; set; }
        public RibbonStatusBar StatusBar { get; set; }
    }
}
