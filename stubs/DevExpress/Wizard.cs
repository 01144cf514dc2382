// Stand-in for the DevExpress WinForms wizard (DevExpress.XtraWizard): only what the project's forms use,
// written from the callers. Back / Next / Finish / Cancel buttons under the selected page; Next raises the
// page's PageValidating (Valid=false keeps the page) and then PageCommit; Finish and Cancel end the form.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;

namespace DevExpress.XtraWizard
{
    public class WizardPageValidatingEventArgs : EventArgs
    {
        public WizardPageValidatingEventArgs(BaseWizardPage page) { Page = page; }
        public BaseWizardPage Page { get; }
        public bool Valid { get; set; } = true;
    }
    public delegate void WizardPageValidatingEventHandler(object sender, WizardPageValidatingEventArgs e);

    public class BaseWizardPage : Panel
    {
        public event WizardPageValidatingEventHandler PageValidating;
        public event EventHandler PageCommit;
        internal WizardControl Wizard => Parent as WizardControl;
        internal virtual bool Exterior => false;
        internal bool RaiseValidating()
        {
            var e = new WizardPageValidatingEventArgs(this);
            PageValidating?.Invoke(this, e);
            return e.Valid;
        }
        internal void RaiseCommit() => PageCommit?.Invoke(this, EventArgs.Empty);
        public override string Text { get => base.Text; set { base.Text = value; Wizard?.Invalidate(); Invalidate(); } }
    }

    public class WizardPage : BaseWizardPage
    {
        string description = "";
        public string DescriptionText { get => description; set { description = value; Wizard?.Invalidate(); } }
    }

    // A page with the wizard's Image on the left and its texts on the right.
    public abstract class ExteriorWizardPage : BaseWizardPage
    {
        string proceed = "";
        internal override bool Exterior => true;
        protected ExteriorWizardPage() { SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true); }
        public string ProceedText { get => proceed; set { proceed = value; Invalidate(); } }
        protected abstract string BodyText { get; }
        internal const int ImageWidth = 164;
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var w = Wizard;
            var side = new Rectangle(0, 0, ImageWidth, Height);
            using (var b = new SolidBrush(SystemColors.ControlLight)) e.Graphics.FillRectangle(b, side);
            if (w?.Image != null) DrawImage(e.Graphics, w.Image, side, w.ImageLayout);
            int x = ImageWidth + 16, width = Math.Max(0, Width - x - 16);
            using (var title = new Font(Font.FontFamily, 14f, FontStyle.Bold))
            {
                var tr = new Rectangle(x, 16, width, 60);
                TextRenderer.DrawText(e.Graphics, Text, title, tr, ForeColor, TextFormatFlags.WordBreak);
            }
            TextRenderer.DrawText(e.Graphics, BodyText, Font, new Rectangle(x, 84, width, Math.Max(0, Height - 130)), ForeColor, TextFormatFlags.WordBreak);
            TextRenderer.DrawText(e.Graphics, ProceedText, Font, new Rectangle(x, Height - 36, width, 30), ForeColor, TextFormatFlags.WordBreak | TextFormatFlags.Bottom);
        }
        internal static void DrawImage(Graphics g, Image img, Rectangle r, ImageLayout layout)
        {
            if (layout == ImageLayout.Stretch) { g.DrawImage(img, r); return; }
            if (layout == ImageLayout.Zoom || img.Width > r.Width || img.Height > r.Height)
            {
                float k = Math.Min((float)r.Width / img.Width, (float)r.Height / img.Height);
                var s = new Size((int)(img.Width * k), (int)(img.Height * k));
                g.DrawImage(img, new Rectangle(r.Left + (r.Width - s.Width) / 2, r.Top + (r.Height - s.Height) / 2, s.Width, s.Height));
                return;
            }
            g.DrawImage(img, new Rectangle(r.Left + (r.Width - img.Width) / 2, r.Top + (r.Height - img.Height) / 2, img.Width, img.Height));
        }
    }
    public class WelcomeWizardPage : ExteriorWizardPage
    {
        string intro = "";
        public string IntroductionText { get => intro; set { intro = value; Invalidate(); } }
        protected override string BodyText => intro;
    }
    public class CompletionWizardPage : ExteriorWizardPage
    {
        string finish = "";
        public string FinishText { get => finish; set { finish = value; Invalidate(); } }
        protected override string BodyText => finish;
    }

    public class WizardPageCollection : NotifyingCollection<BaseWizardPage> { }

    public class WizardControl : Control, ISupportInitialize
    {
        const int HeaderHeight = 64, ButtonBar = 46;
        readonly Button back = new Button { Text = "< &Back" }, next = new Button(), cancel = new Button { Text = "Cancel" };
        BaseWizardPage selected;
        const string NextText = "&Next >";
        string finishText = "&Finish";

        public WizardControl()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            foreach (var b in new[] { back, next, cancel }) { b.Size = new Size(80, 24); Controls.Add(b); }
            back.Click += (s, e) => Move(-1);
            next.Click += (s, e) => { if (IsLast) Finish(); else Move(+1); };
            cancel.Click += (s, e) => Cancel();
            Pages.Changed += (s, e) => { if (selected == null || !Pages.Contains(selected)) SelectedPage = Pages.FirstOrDefault(); UpdateButtons(); };
        }
        public WizardPageCollection Pages { get; } = new WizardPageCollection();
        public string FinishText { get => finishText; set { finishText = value; UpdateButtons(); } }
        /// <summary>
        /// HelpText is only stored, and no Help button is shown in this stub. In DevExpress, it is
        /// the caption of the wizard's Help button.
        /// </summary>
        public string HelpText { get; set; }
        public Image Image { get; set; }
        public Image HeaderImage { get; set; }
        public Image TitleImage { get; set; }
        public ImageLayout ImageLayout { get; set; }
        public void BeginInit() { }
        public void EndInit() => UpdateButtons();

        public BaseWizardPage SelectedPage
        {
            get => selected;
            set
            {
                if (value == selected) return;
                selected = value;
                foreach (var p in Pages) p.Visible = p == value;
                PerformLayout(); UpdateButtons(); Invalidate();
            }
        }
        bool IsLast => selected == null || Pages.IndexOf(selected) >= Pages.Count - 1 || selected is CompletionWizardPage;

        void Move(int step)
        {
            if (selected == null) return;
            int i = Pages.IndexOf(selected) + step;
            if (i < 0 || i >= Pages.Count) return;
            if (step > 0) { if (!selected.RaiseValidating()) return; selected.RaiseCommit(); }
            SelectedPage = Pages[i];
        }
        void Finish()
        {
            if (selected != null && !selected.RaiseValidating()) return;
            selected?.RaiseCommit();
            End(DialogResult.OK);
        }
        void Cancel() => End(DialogResult.Cancel);
        // A modal form closes by its DialogResult; another form is closed.
        void End(DialogResult result)
        {
            var form = FindForm();
            if (form == null) return;
            if (form.Modal) form.DialogResult = result; else form.Close();
        }
        void UpdateButtons()
        {
            int i = Pages.IndexOf(selected);
            back.Enabled = i > 0;
            next.Text = IsLast ? finishText : NextText;
        }

        Rectangle PageBounds => selected != null && selected.Exterior
            ? new Rectangle(0, 0, Width, Math.Max(0, Height - ButtonBar))
            : new Rectangle(8, HeaderHeight + 8, Math.Max(0, Width - 16), Math.Max(0, Height - HeaderHeight - ButtonBar - 16));
        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            int y = Height - ButtonBar + (ButtonBar - 24) / 2;
            cancel.Location = new Point(Width - 92, y); next.Location = new Point(cancel.Left - 92, y); back.Location = new Point(next.Left - 84, y);
            if (selected != null) selected.Bounds = PageBounds;
        }
        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control is BaseWizardPage p) p.Visible = p == selected;
        }
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var g = e.Graphics;
            g.DrawLine(SystemPens.ControlDark, 0, Height - ButtonBar, Width, Height - ButtonBar);
            if (selected == null || selected.Exterior) return;
            var head = new Rectangle(0, 0, Width, HeaderHeight);
            g.FillRectangle(SystemBrushes.Window, head);
            g.DrawLine(SystemPens.ControlDark, 0, HeaderHeight, Width, HeaderHeight);
            int right = Width - 8;
            if (HeaderImage != null) { var r = new Rectangle(Width - 8 - Math.Min(HeaderImage.Width, 160), 4, Math.Min(HeaderImage.Width, 160), HeaderHeight - 8); ExteriorWizardPage.DrawImage(g, HeaderImage, r, ImageLayout.Zoom); right = r.Left - 8; }
            using (var bold = new Font(Font, FontStyle.Bold))
                TextRenderer.DrawText(g, selected.Text, bold, new Rectangle(16, 10, right - 16, 18), ForeColor, TextFormatFlags.EndEllipsis);
            TextRenderer.DrawText(g, (selected as WizardPage)?.DescriptionText ?? "", Font, new Rectangle(32, 30, right - 32, HeaderHeight - 32), ForeColor, TextFormatFlags.WordBreak);
        }
    }
}
