// Stand-in for the DevExpress WinForms editors (DevExpress.XtraEditors and its Controls, Repository, Mask,
// ViewInfo, DXErrorProvider namespaces, and XtraWaitForm): only what the project's forms use, written from
// the callers. Each editor is the nearest System.Windows.Forms control plus the DevExpress-style members.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Mask;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors.Mask
{
    /// <summary>
    /// Only three mask kinds are declared here. DevExpress also has others, such as Numeric and
    /// Simple.
    /// </summary>
    public enum MaskType { None, DateTime, RegEx }

    public class MaskProperties
    {
        public string EditMask { get; set; } = "";
        public MaskType MaskType { get; set; }

        // A RegEx mask made of character classes and literals ("[0-9A-Z]{4}-..."): one pattern per position,
        // null when the mask has another shape (then typing is not filtered).
        internal List<string> Positions()
        {
            // Even when one of these masks applies, only typing is filtered. Text set in code,
            // pasted or deleted is not checked against the mask, whereas DevExpress keeps the text
            // in the mask's form.
            if (MaskType != MaskType.RegEx || string.IsNullOrEmpty(EditMask) || EditMask.IndexOfAny("()|*+?^$".ToCharArray()) >= 0) return null;
            var list = new List<string>();
            foreach (Match m in Regex.Matches(EditMask, @"(\[[^\]]+\]|\\.|[^\[\\{])(\{(\d+)\})?"))
            {
                if (m.Length == 0) continue;
                int n = m.Groups[3].Success ? int.Parse(m.Groups[3].Value) : 1;
                for (int i = 0; i < n; i++) list.Add(m.Groups[1].Value);
            }
            return string.Concat(Regex.Matches(EditMask, @"(\[[^\]]+\]|\\.|[^\[\\{])(\{(\d+)\})?").Cast<Match>().Select(m => m.Value)) == EditMask ? list : null;
        }
    }
}

namespace DevExpress.XtraEditors.Controls
{
    public enum ButtonPredefines { Glyph, Combo }
    public enum ProgressViewStyle { Broken, Solid }
    public enum PictureStoreMode { Default, Image }
    public enum PictureSizeMode { Clip, Stretch }
    public enum CheckStyles { Standard, UserDefined }
    public enum BorderStyles { Default, Flat }

    public class EditorButton
    {
        public EditorButton() { }
        public EditorButton(ButtonPredefines kind) { Kind = kind; }
        public ButtonPredefines Kind { get; set; }
    }
    public class EditorButtonCollection : List<EditorButton> { }

    public class RadioGroupItem
    {
        object value; string description; bool enabled = true;
        internal RadioGroupItemCollection Owner;
        public RadioGroupItem() { }
        public RadioGroupItem(object value, string description) : this(value, description, true) { }
        public RadioGroupItem(object value, string description, bool enabled) { this.value = value; this.description = description; this.enabled = enabled; }
        public object Value { get => value; set { this.value = value; Owner?.Notify(); } }
        public string Description { get => description; set { description = value; Owner?.Notify(); } }
        public bool Enabled { get => enabled; set { enabled = value; Owner?.Notify(); } }
    }
    public class RadioGroupItemCollection : NotifyingCollection<RadioGroupItem>
    {
        protected override void InsertItem(int index, RadioGroupItem item) { item.Owner = this; base.InsertItem(index, item); }
        public new void AddRange(IEnumerable<RadioGroupItem> items) { foreach (var i in items) i.Owner = this; base.AddRange(items); }
    }

    public class ImageComboBoxItem
    {
        public ImageComboBoxItem() { }
        public ImageComboBoxItem(string description, object value, int imageIndex) { Description = description; Value = value; ImageIndex = imageIndex; }
        public string Description { get; set; }
        public object Value { get; set; }
        public int ImageIndex { get; set; } = -1;
        public override string ToString() => Description;
    }
    public class ImageComboBoxItemCollection : NotifyingCollection<ImageComboBoxItem> { }
    public class ComboBoxItemCollection : NotifyingCollection<object> { }

    public class ChangingEventArgs : CancelEventArgs
    {
        public ChangingEventArgs(object oldValue, object newValue) { OldValue = oldValue; NewValue = newValue; }
        public object OldValue { get; }
        public object NewValue { get; set; }
    }
    public delegate void ChangingEventHandler(object sender, ChangingEventArgs e);

    public class CustomDisplayTextEventArgs : EventArgs
    {
        public CustomDisplayTextEventArgs(object value, string displayText) { Value = value; DisplayText = displayText; }
        public object Value { get; }
        public string DisplayText { get; set; }
    }
    public delegate void CustomDisplayTextEventHandler(object sender, CustomDisplayTextEventArgs e);
}

namespace DevExpress.XtraEditors.Repository
{
    // Editor settings ("Properties"); an editor, a grid column or a bar item is told of each change.
    public class RepositoryItem : Component, ISupportInitialize
    {
        bool readOnly;
        internal event EventHandler Changed;
        public RepositoryItem() { Appearance.Changed += (s, e) => OnChanged(); }
        protected void Set<T>(ref T field, T value) { field = value; OnChanged(); }
        protected internal void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);
        public string Name { get; set; }
        public bool AutoHeight { get; set; } = true;
        public bool ReadOnly { get => readOnly; set => Set(ref readOnly, value); }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public FormatInfo DisplayFormat { get; } = new FormatInfo();
        public FormatInfo EditFormat { get; } = new FormatInfo();
        public void BeginInit() { }
        public void EndInit() => OnChanged();
        // Text for a value in a grid cell.
        public virtual string GetDisplayText(object value) => DisplayFormat.GetDisplayText(value);
    }

    public class RepositoryItemTextEdit : RepositoryItem
    {
        int maxLength; char passwordChar; CharacterCasing casing; string nullValuePrompt;
        public int MaxLength { get => maxLength; set => Set(ref maxLength, value); }
        public char PasswordChar { get => passwordChar; set => Set(ref passwordChar, value); }
        public CharacterCasing CharacterCasing { get => casing; set => Set(ref casing, value); }
        public MaskProperties Mask { get; } = new MaskProperties();
        public string NullValuePrompt { get => nullValuePrompt; set => Set(ref nullValuePrompt, value); }
        public bool NullValuePromptShowForEmptyValue { get; set; }
    }
    public class RepositoryItemMemoEdit : RepositoryItemTextEdit { }
    public class RepositoryItemButtonEdit : RepositoryItemTextEdit
    {
        public EditorButtonCollection Buttons { get; } = new EditorButtonCollection();
    }
    public class RepositoryItemSpinEdit : RepositoryItemButtonEdit
    {
        bool isFloat = true; decimal min, max;
        public bool IsFloatValue { get => isFloat; set => Set(ref isFloat, value); }
        public decimal MinValue { get => min; set => Set(ref min, value); }
        public decimal MaxValue { get => max; set => Set(ref max, value); }
    }
    public class RepositoryItemTimeEdit : RepositoryItemButtonEdit { }
    public class RepositoryItemDateEdit : RepositoryItemButtonEdit
    {
        DateTime min;
        public RepositoryItemTimeEdit CalendarTimeProperties { get; } = new RepositoryItemTimeEdit();
        public DateTime MinValue { get => min; set => Set(ref min, value); }
        public override string GetDisplayText(object value) =>
            string.IsNullOrEmpty(DisplayFormat.FormatString) && value is DateTime d ? d.ToShortDateString() : base.GetDisplayText(value);
    }
    public class RepositoryItemComboBox : RepositoryItemButtonEdit
    {
        public RepositoryItemComboBox() { Items.Changed += (s, e) => OnChanged(); }
        public ComboBoxItemCollection Items { get; } = new ComboBoxItemCollection();
    }
    public class RepositoryItemLookUpEdit : RepositoryItemButtonEdit
    {
        object dataSource; string displayMember = "", valueMember = "", nullText = "";
        public object DataSource { get => dataSource; set => Set(ref dataSource, value); }
        public string DisplayMember { get => displayMember; set => Set(ref displayMember, value); }
        public string ValueMember { get => valueMember; set => Set(ref valueMember, value); }
        public string NullText { get => nullText; set => Set(ref nullText, value); }
    }
    public class RepositoryItemPopupContainerEdit : RepositoryItemButtonEdit
    {
        public PopupContainerControl PopupControl { get; set; }
    }
    public class RepositoryItemImageComboBox : RepositoryItemComboBox
    {
        public new ImageComboBoxItemCollection Items { get; } = new ImageComboBoxItemCollection();
        public object SmallImages { get; set; }
        public object LargeImages { get; set; }
        public ImageComboBoxItem Find(object value) => Items.FirstOrDefault(i => Equals(i.Value, value) || (value != null && i.Value != null && i.Value.ToString() == value.ToString()));
        public override string GetDisplayText(object value) => Find(value)?.Description ?? base.GetDisplayText(value);
        public Image GetImage(object value) { var i = Find(value); return i == null ? null : ImageCollection.Get(SmallImages ?? LargeImages, i.ImageIndex); }
    }
    public class CheckEditImageOptions
    {
        public Image ImageChecked { get; set; }
        public Image ImageUnchecked { get; set; }
        public Image ImageGrayed { get; set; }
    }
    public class RepositoryItemCheckEdit : RepositoryItem
    {
        string caption = "";
        public string Caption { get => caption; set => Set(ref caption, value); }
        public CheckStyles CheckStyle { get; set; }
        public object DisplayValueChecked { get; set; }
        public object DisplayValueUnchecked { get; set; }
        public object DisplayValueGrayed { get; set; }
        public CheckEditImageOptions ImageOptions { get; } = new CheckEditImageOptions();
        public override string GetDisplayText(object value) =>
            (value is bool b ? (b ? DisplayValueChecked : DisplayValueUnchecked) : DisplayValueGrayed)?.ToString() ?? base.GetDisplayText(value);
    }
    public class RepositoryItemRadioGroup : RepositoryItem
    {
        int columns;
        public RepositoryItemRadioGroup() { Items.Changed += (s, e) => OnChanged(); }
        public RadioGroupItemCollection Items { get; } = new RadioGroupItemCollection();
        public int Columns { get => columns; set => Set(ref columns, value); }
    }
    public class RepositoryItemPictureEdit : RepositoryItem
    {
        PictureSizeMode sizeMode;
        public bool ShowMenu { get; set; } = true;
        public PictureSizeMode SizeMode { get => sizeMode; set => Set(ref sizeMode, value); }
        public PictureStoreMode PictureStoreMode { get; set; }
    }
    public class RepositoryItemProgressBar : RepositoryItem
    {
        int min, max = 100, step = 10; bool showTitle;
        public ProgressViewStyle ProgressViewStyle { get; set; }
        public int Minimum { get => min; set => Set(ref min, value); }
        public int Maximum { get => max; set => Set(ref max, value); }
        public int Step { get => step; set => Set(ref step, value); }
        public bool ShowTitle { get => showTitle; set => Set(ref showTitle, value); }
    }
    public class RepositoryItemMarqueeProgressBar : RepositoryItemProgressBar { }
}

namespace DevExpress.XtraEditors.ViewInfo
{
    // What a grid cell is drawn with; ContextImage is drawn before the cell text.
    public class BaseEditViewInfo
    {
        public Rectangle Bounds { get; set; }
        public object EditValue { get; set; }
        public virtual void CalcViewInfo() { }
        public void CalcViewInfo(Graphics g) => CalcViewInfo();
    }
    public class TextEditViewInfo : BaseEditViewInfo
    {
        public Image ContextImage { get; set; }
    }
}

namespace DevExpress.XtraEditors.DXErrorProvider
{
    public class DXErrorProvider : ErrorProvider
    {
        public DXErrorProvider() { }
        public DXErrorProvider(IContainer container) : base(container) { }
    }
}

namespace DevExpress.XtraEditors
{
    public enum LabelAutoSizeMode { Default, None, Horizontal, Vertical }

    public class FormIconOptions
    {
        readonly Form form;
        internal FormIconOptions(Form form) { this.form = form; }
        public bool ShowIcon { get => form.ShowIcon; set => form.ShowIcon = value; }
        public Icon Icon { get => form.Icon; set => form.Icon = value; }
    }

    public class XtraForm : Form
    {
        public XtraForm() { IconOptions = new FormIconOptions(this); }
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        public FormIconOptions IconOptions { get; }
    }

    public class XtraUserControl : UserControl
    {
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
    }

    public class SimpleButtonImageOptions
    {
        readonly SimpleButton owner; Image image; int index = -1; object list;
        internal SimpleButtonImageOptions(SimpleButton owner) { this.owner = owner; }
        public Image Image { get => image; set { image = value; owner.ShowImage(); } }
        public int ImageIndex { get => index; set { index = value; owner.ShowImage(); } }
        public object ImageList { get => list; set { list = value; owner.ShowImage(); } }
        internal Image Current => image ?? ImageCollection.Get(list, index);
    }

    public class SimpleButton : Button
    {
        SuperToolTip superTip;
        public SimpleButton() { ImageOptions = new SimpleButtonImageOptions(this); TextImageRelation = TextImageRelation.ImageBeforeText; }
        public SimpleButtonImageOptions ImageOptions { get; }
        public new Image Image { get => ImageOptions.Image; set => ImageOptions.Image = value; }
        public new int ImageIndex { get => ImageOptions.ImageIndex; set => ImageOptions.ImageIndex = value; }
        public new object ImageList { get => ImageOptions.ImageList; set => ImageOptions.ImageList = value; }
        internal void ShowImage() => base.Image = ImageOptions.Current;
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public object StyleController { get; set; }
        public SuperToolTip SuperTip { get => superTip; set { superTip = value; SuperToolTip.Attach(this, value); } }
    }

    public class LabelControl : Label
    {
        LabelAutoSizeMode mode;
        public LabelControl() { AutoSize = true; Appearance.Changed += (s, e) => ApplyAppearance(); }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public bool ShowToolTips { get; set; }
        public object StyleController { get; set; }
        public LabelAutoSizeMode AutoSizeMode
        {
            get => mode;
            set { mode = value; AutoSize = value == LabelAutoSizeMode.Default || value == LabelAutoSizeMode.Horizontal; FitHeight(); }
        }
        void ApplyAppearance()
        {
            Appearance.ApplyTo(this);
            var t = Appearance.TextOptions;
            if (Appearance.Options.UseTextOptions || t.HAlignment != HorzAlignment.Default || t.VAlignment != VertAlignment.Default) TextAlign = t.ToContentAlignment();
            FitHeight();
        }
        // Vertical: the width stays, the height grows to fit the wrapped text.
        void FitHeight()
        {
            if (mode == LabelAutoSizeMode.Vertical && Width > 0)
                Height = Math.Max(TextRenderer.MeasureText(Text ?? "", Font, new Size(Width, int.MaxValue), TextFormatFlags.WordBreak).Height, Font.Height);
        }
        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); FitHeight(); }
        protected override void OnResize(EventArgs e) { base.OnResize(e); if (mode == LabelAutoSizeMode.Vertical) FitHeight(); }
    }

    public class PanelControl : Panel, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
        public PanelControl() { BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle; Appearance.Changed += (s, e) => Appearance.ApplyTo(this); }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
    }

    public class TextEdit : TextBox
    {
        SuperToolTip superTip;
        bool applying;
        public TextEdit() : this(new RepositoryItemTextEdit()) { }
        protected TextEdit(RepositoryItemTextEdit properties)
        {
            props = properties;
            props.Changed += (s, e) => ApplyProperties();
        }
        readonly RepositoryItemTextEdit props;
        public RepositoryItemTextEdit Properties => props;
        public object StyleController { get; set; }
        public object MenuManager { get; set; }
        public SuperToolTip SuperTip { get => superTip; set { superTip = value; SuperToolTip.Attach(this, value); } }
        public event EventHandler EditValueChanged;
        public event ChangingEventHandler EditValueChanging;

        /// <summary>
        /// EditValue is always the text: setting null or a number is read back as a string, and
        /// null becomes "". In DevExpress, TextEdit keeps the object that was set, so null reads
        /// back as null.
        /// </summary>
        public virtual object EditValue
        {
            get => Text;
            set { if (RaiseChanging(Text, value)) Text = value?.ToString() ?? ""; }
        }
        protected bool RaiseChanging(object oldValue, object newValue)
        {
            if (Equals(oldValue, newValue)) return false;
            var e = new ChangingEventArgs(oldValue, newValue);
            EditValueChanging?.Invoke(this, e);
            return !e.Cancel;
        }
        protected void RaiseEditValueChanged() => EditValueChanged?.Invoke(this, EventArgs.Empty);
        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); if (!applying) RaiseEditValueChanged(); }

        protected virtual void ApplyProperties()
        {
            base.ReadOnly = props.ReadOnly;
            // A MaxLength of 0 or less means no limit in DevExpress. Here it maps to the TextBox
            // default of 32767 characters.
            MaxLength = props.MaxLength > 0 ? props.MaxLength : 32767;
            PasswordChar = props.PasswordChar;
            CharacterCasing = props.CharacterCasing;
            props.Appearance.ApplyTo(this);
        }

        // RegEx mask: typed text must stay a beginning of a text the mask matches; literals are put in by themselves.
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            var positions = props.Mask.Positions();
            if (e.Handled || positions == null || char.IsControl(e.KeyChar) || ReadOnly) return;
            e.Handled = true;
            char c = CharacterCasing == CharacterCasing.Upper ? char.ToUpperInvariant(e.KeyChar) : CharacterCasing == CharacterCasing.Lower ? char.ToLowerInvariant(e.KeyChar) : e.KeyChar;
            string head = Text.Substring(0, SelectionStart), tail = Text.Substring(SelectionStart + SelectionLength);
            while (head.Length < positions.Count && IsLiteral(positions[head.Length]) && !Regex.IsMatch(c.ToString(), "^" + positions[head.Length] + "$"))
                head += Regex.Unescape(positions[head.Length]);
            string candidate = head + c;
            if (candidate.Length > positions.Count || !Regex.IsMatch(c.ToString(), "^" + positions[candidate.Length - 1] + "$")) return;
            while (candidate.Length < positions.Count && IsLiteral(positions[candidate.Length]) && tail.Length == 0)
                candidate += Regex.Unescape(positions[candidate.Length]);
            string text = candidate + tail;
            if (text.Length > positions.Count) text = text.Substring(0, positions.Count);
            Text = text;
            SelectionStart = Math.Min(candidate.Length, text.Length);
        }
        static bool IsLiteral(string p) => !p.StartsWith("[") && !(p.StartsWith("\\") && "dDwWsS".IndexOf(p[1]) >= 0) && p != ".";

        protected void SetTextQuietly(string text) { applying = true; try { Text = text; } finally { applying = false; } }
    }

    public class MemoEdit : TextEdit
    {
        public MemoEdit() : base(new RepositoryItemMemoEdit()) { Multiline = true; ScrollBars = ScrollBars.Vertical; AcceptsReturn = true; }
        public new RepositoryItemMemoEdit Properties => (RepositoryItemMemoEdit)base.Properties;
    }

    public class ButtonEdit : TextEdit
    {
        public ButtonEdit() : this(new RepositoryItemButtonEdit()) { }
        protected ButtonEdit(RepositoryItemButtonEdit properties) : base(properties) { }
        /// <summary>
        /// Properties.Buttons is kept but never drawn, so a ButtonEdit shows as a plain text box
        /// with no buttons. DevExpress draws its editor buttons, by default one ellipsis button.
        /// </summary>
        public new RepositoryItemButtonEdit Properties => (RepositoryItemButtonEdit)base.Properties;
    }

    public class PopupContainerControl : Panel, ISupportInitialize
    {
        public PopupContainerControl() { BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    // Shows its value through CustomDisplayText and opens the PopupControl under itself (button, F4 or Alt+Down).
    public class PopupContainerEdit : ButtonEdit
    {
        object value;
        ToolStripDropDown dropDown;
        readonly Button button = new Button { Dock = DockStyle.Right, Width = 17, Cursor = Cursors.Default, TabStop = false };
        public PopupContainerEdit() : base(new RepositoryItemPopupContainerEdit())
        {
            base.ReadOnly = true; BackColor = SystemColors.Window;
            Controls.Add(button);
            button.Paint += (s, e) => ControlPaint.DrawComboButton(e.Graphics, button.ClientRectangle, Enabled ? ButtonState.Normal : ButtonState.Inactive);
            button.Click += (s, e) => { if (dropDown?.Visible == true) ClosePopup(); else ShowPopup(); };
        }
        public new RepositoryItemPopupContainerEdit Properties => (RepositoryItemPopupContainerEdit)base.Properties;
        public event EventHandler Popup;
        public event CustomDisplayTextEventHandler CustomDisplayText;

        public override object EditValue
        {
            get => value;
            set
            {
                if (!RaiseChanging(this.value, value)) { UpdateDisplayText(); return; }
                this.value = value;
                RaiseEditValueChanged();
                UpdateDisplayText();
            }
        }
        void UpdateDisplayText()
        {
            var e = new CustomDisplayTextEventArgs(value, value?.ToString() ?? "");
            CustomDisplayText?.Invoke(this, e);
            bool empty = string.IsNullOrEmpty(e.DisplayText);
            ForeColor = empty ? SystemColors.GrayText : SystemColors.WindowText;
            SetTextQuietly(empty ? Properties.NullValuePrompt ?? "" : e.DisplayText);
        }
        protected override void ApplyProperties() { base.ApplyProperties(); base.ReadOnly = true; if (Properties.PopupControl != null && dropDown == null) Properties.PopupControl.Visible = false; }
        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); ApplyProperties(); UpdateDisplayText(); }
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.F4 || (e.Alt && e.KeyCode == Keys.Down)) { ShowPopup(); e.Handled = true; }
        }

        public void ShowPopup()
        {
            var popup = Properties.PopupControl;
            if (popup == null) return;
            if (dropDown == null)
            {
                popup.Parent?.Controls.Remove(popup);
                popup.Visible = true;
                dropDown = new ToolStripDropDown { Padding = Padding.Empty, AutoSize = false };
                dropDown.Items.Add(new ToolStripControlHost(popup) { Margin = Padding.Empty, Padding = Padding.Empty, AutoSize = false, Size = popup.Size });
            }
            var size = new Size(Math.Max(Width, popup.Width), popup.Height);
            dropDown.Items[0].Size = size; popup.Size = size;
            dropDown.Size = new Size(size.Width + 2, size.Height + 2);
            dropDown.Show(this, new Point(0, Height));
            Popup?.Invoke(this, EventArgs.Empty);
        }
        public void ClosePopup() => dropDown?.Close();
    }

    public class SpinEdit : NumericUpDown
    {
        SuperToolTip superTip;
        public SpinEdit() { Properties.Changed += (s, e) => ApplyProperties(); ApplyProperties(); }
        public RepositoryItemSpinEdit Properties { get; } = new RepositoryItemSpinEdit();
        public object StyleController { get; set; }
        public object MenuManager { get; set; }
        public SuperToolTip SuperTip { get => superTip; set { superTip = value; SuperToolTip.Attach(this, value); } }
        public event EventHandler EditValueChanged;
        /// <summary>
        /// Null and DBNull become 0, and the getter returns the decimal Value, so null is never
        /// read back. DevExpress SpinEdit can hold a null EditValue.
        /// </summary>
        public object EditValue { get => Value; set => Value = Clamp(value == null || value is DBNull ? 0m : Convert.ToDecimal(value)); }
        decimal Clamp(decimal v) => Math.Max(Minimum, Math.Min(Maximum, v));
        protected override void OnValueChanged(EventArgs e) { base.OnValueChanged(e); EditValueChanged?.Invoke(this, e); }
        // Mono leaves ChangingText set when the text is rewritten unchanged, so the next change typed (one digit) is
        // not taken as the user's and never reaches Value: clear it, as .NET's Text setter does.
        protected override void UpdateEditText() { base.UpdateEditText(); ChangingText = false; }
        void ApplyProperties()
        {
            decimal min = Properties.MinValue, max = Properties.MaxValue;
            // DevExpress leaves the value unlimited when MinValue and MaxValue are both 0. Here
            // that case maps to plus or minus 10^12. For example, MinValue 0 and MaxValue 0 give
            // Minimum -1000000000000 and Maximum 1000000000000, while MinValue 5 and MaxValue 0
            // give Minimum 5 and Maximum 10^12.
            Maximum = max > min ? max : 1000000000000m;
            Minimum = min != 0 || max != 0 ? min : -1000000000000m;
            var m = Regex.Match(Properties.Mask.EditMask ?? "", @"^[Nn](\d+)$");
            DecimalPlaces = m.Success ? int.Parse(m.Groups[1].Value) : Properties.IsFloatValue ? 2 : 0;
            ReadOnly = Properties.ReadOnly;
            Properties.Appearance.ApplyTo(this);
        }
    }

    // A date picker whose EditValue may be null (shown blank); DateTime is DateTime.MinValue then.
    public class DateEdit : DateTimePicker
    {
        SuperToolTip superTip; bool isNull; bool quiet;
        public DateEdit() : this(new RepositoryItemDateEdit()) { SetNull(true); }
        protected DateEdit(RepositoryItemDateEdit properties) { Properties = properties; Properties.Changed += (s, e) => ApplyProperties(); }
        public RepositoryItemDateEdit Properties { get; }
        public object StyleController { get; set; }
        public object MenuManager { get; set; }
        public SuperToolTip SuperTip { get => superTip; set { superTip = value; SuperToolTip.Attach(this, value); } }
        public event EventHandler EditValueChanged;
        public event EventHandler DateTimeChanged;

        public object EditValue
        {
            get => isNull ? null : (object)Value;
            set
            {
                if (value == null || value is DBNull) { SetNull(true); EditValueChanged?.Invoke(this, EventArgs.Empty); }
                else DateTime = Convert.ToDateTime(value);
            }
        }
        public DateTime DateTime
        {
            get => isNull ? DateTime.MinValue : Value;
            set
            {
                if (value < MinDate || value > MaxDate) { EditValue = null; return; }
                bool wasNull = isNull;
                SetNull(false);
                if (Value != value) Value = value;
                else if (wasNull) OnValueChanged(EventArgs.Empty);
            }
        }
        void SetNull(bool value)
        {
            isNull = value;
            quiet = true;
            try { if (value) { Format = DateTimePickerFormat.Custom; CustomFormat = " "; } else ShowFormat(); }
            finally { quiet = false; }
        }
        protected virtual void ShowFormat() => Format = DateTimePickerFormat.Short;
        // Mono's picker keeps a part being typed (a "3" for March, a "7" in TimeEdit) until its LostFocus, which comes
        // after Validating, where the binding reads the value: let it end that edit when focus leaves, before that.
        protected override void OnLeave(EventArgs e) { OnLostFocus(e); base.OnLeave(e); }
        protected override void OnValueChanged(EventArgs e)
        {
            if (quiet) return;
            if (isNull) SetNull(false);
            base.OnValueChanged(e);
            EditValueChanged?.Invoke(this, e);
            DateTimeChanged?.Invoke(this, e);
        }
        void ApplyProperties()
        {
            if (Properties.MinValue > DateTimePicker.MinimumDateTime) MinDate = Properties.MinValue;
            Properties.Appearance.ApplyTo(this);
        }
    }

    public class TimeEdit : DateTimePicker
    {
        SuperToolTip superTip;
        public TimeEdit() { Format = DateTimePickerFormat.Time; ShowUpDown = true; }
        public RepositoryItemTimeEdit Properties { get; } = new RepositoryItemTimeEdit();
        public object StyleController { get; set; }
        public object MenuManager { get; set; }
        public SuperToolTip SuperTip { get => superTip; set { superTip = value; SuperToolTip.Attach(this, value); } }
        public event EventHandler EditValueChanged;
        public event EventHandler TimeChanged;
        public object EditValue { get => Value; set => Time = value == null || value is DBNull ? DateTime.Today : Convert.ToDateTime(value); }
        public DateTime Time { get => Value; set => Value = value < MinDate ? MinDate : value; }
        protected override void OnValueChanged(EventArgs e) { base.OnValueChanged(e); EditValueChanged?.Invoke(this, e); TimeChanged?.Invoke(this, e); }
        protected override void OnLeave(EventArgs e) { OnLostFocus(e); base.OnLeave(e); } // as in DateEdit
    }

    public class CheckEdit : CheckBox
    {
        SuperToolTip superTip;
        public CheckEdit() { Properties.Changed += (s, e) => { if (!string.IsNullOrEmpty(Properties.Caption)) Text = Properties.Caption; AutoCheck = !Properties.ReadOnly; }; }
        public RepositoryItemCheckEdit Properties { get; } = new RepositoryItemCheckEdit();
        public object StyleController { get; set; }
        public object MenuManager { get; set; }
        public SuperToolTip SuperTip { get => superTip; set { superTip = value; SuperToolTip.Attach(this, value); } }
        public event EventHandler EditValueChanged;
        public object EditValue { get => Checked; set => Checked = value is bool b ? b : value != null && !(value is DBNull) && Convert.ToBoolean(value); }
        protected override void OnCheckedChanged(EventArgs e) { base.OnCheckedChanged(e); EditValueChanged?.Invoke(this, e); }
    }

    // One radio button per item, laid out in Properties.Columns columns; SelectedIndex is -1 until one is chosen.
    public class RadioGroup : Panel
    {
        SuperToolTip superTip; int selected = -1; bool building;
        readonly List<RadioButton> buttons = new List<RadioButton>();
        public RadioGroup() { BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle; Properties.Changed += (s, e) => Rebuild(); }
        public RepositoryItemRadioGroup Properties { get; } = new RepositoryItemRadioGroup();
        public object StyleController { get; set; }
        public object MenuManager { get; set; }
        public SuperToolTip SuperTip { get => superTip; set { superTip = value; SuperToolTip.Attach(this, value); } }
        public event EventHandler SelectedIndexChanged;
        public event EventHandler EditValueChanged;

        public int SelectedIndex
        {
            get => selected;
            set
            {
                if (value < -1 || value >= Properties.Items.Count || value == selected) return;
                selected = value;
                building = true;
                for (int i = 0; i < buttons.Count; i++) buttons[i].Checked = i == value;
                building = false;
                SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
                EditValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }
        public object EditValue
        {
            get => selected >= 0 ? Properties.Items[selected].Value : null;
            set { for (int i = 0; i < Properties.Items.Count; i++) if (Equals(Properties.Items[i].Value, value)) { SelectedIndex = i; return; } SelectedIndex = -1; }
        }

        void Rebuild()
        {
            var items = Properties.Items;
            if (buttons.Count != items.Count)
            {
                building = true;
                foreach (var b in buttons) { Controls.Remove(b); b.Dispose(); }
                buttons.Clear();
                // SelectedIndex follows EditValue, which starts as null: an item whose Value is null is the one selected.
                if (selected < 0 || selected >= items.Count) selected = items.IndexOf(items.FirstOrDefault(i => i.Value == null));
                for (int i = 0; i < items.Count; i++)
                {
                    int index = i;
                    var b = new RadioButton { AutoCheck = false, Checked = i == selected };
                    b.Click += (s, e) => { if (!Properties.ReadOnly) SelectedIndex = index; };
                    buttons.Add(b); Controls.Add(b);
                }
                building = false;
            }
            for (int i = 0; i < items.Count; i++) { buttons[i].Text = items[i].Description; buttons[i].Enabled = items[i].Enabled; }
            Properties.Appearance.ApplyTo(this);
            PerformLayout();
        }
        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            int n = buttons.Count;
            if (n == 0) return;
            int cols = Properties.Columns > 0 ? Properties.Columns : (ClientSize.Height >= n * 20 ? 1 : n);
            int rows = (n + cols - 1) / cols;
            int w = Math.Max(1, (ClientSize.Width - 4) / cols), h = Math.Max(1, (ClientSize.Height - 2) / rows);
            for (int i = 0; i < n; i++) buttons[i].SetBounds(4 + (i % cols) * w, 1 + (i / cols) * h, w, Math.Min(h, 24));
        }
    }

    public class ComboBoxEdit : ComboBox
    {
        SuperToolTip superTip;
        public ComboBoxEdit() : this(new RepositoryItemComboBox()) { }
        protected ComboBoxEdit(RepositoryItemComboBox properties)
        {
            Properties = properties;
            Properties.Changed += (s, e) => ApplyProperties();
        }
        public RepositoryItemComboBox Properties { get; }
        public object StyleController { get; set; }
        public object MenuManager { get; set; }
        public SuperToolTip SuperTip { get => superTip; set { superTip = value; SuperToolTip.Attach(this, value); } }
        public event EventHandler EditValueChanged;
        public virtual object EditValue { get => SelectedItem ?? (object)Text; set { if (value != null && Items.Contains(value)) SelectedItem = value; else Text = value?.ToString() ?? ""; } }
        protected override void OnSelectedIndexChanged(EventArgs e) { base.OnSelectedIndexChanged(e); EditValueChanged?.Invoke(this, e); }
        protected virtual void ApplyProperties()
        {
            if (!Properties.Items.SequenceEqual(Items.Cast<object>())) { Items.Clear(); Items.AddRange(Properties.Items.ToArray()); }
            Properties.Appearance.ApplyTo(this);
        }
    }

    // A drop-down list over Properties.DataSource; EditValue is the ValueMember of the chosen row, null until one is chosen.
    public class LookUpEdit : ComboBox
    {
        SuperToolTip superTip; object value; bool binding;
        public LookUpEdit() { DropDownStyle = ComboBoxStyle.DropDownList; Properties.Changed += (s, e) => ApplyProperties(); }
        public RepositoryItemLookUpEdit Properties { get; } = new RepositoryItemLookUpEdit();
        public object StyleController { get; set; }
        public object MenuManager { get; set; }
        public SuperToolTip SuperTip { get => superTip; set { superTip = value; SuperToolTip.Attach(this, value); } }
        public event EventHandler EditValueChanged;
        public object EditValue { get => value; set { this.value = value; ShowValue(); EditValueChanged?.Invoke(this, EventArgs.Empty); } }
        void ShowValue()
        {
            binding = true;
            try { if (value == null || DataSource == null) SelectedIndex = -1; else SelectedValue = value; }
            catch (Exception) { SelectedIndex = -1; }
            finally { binding = false; }
        }
        void ApplyProperties()
        {
            binding = true;
            try
            {
                if (!Equals(DataSource, Properties.DataSource) || DisplayMember != Properties.DisplayMember || ValueMember != Properties.ValueMember)
                {
                    DataSource = null;
                    DisplayMember = Properties.DisplayMember ?? "";
                    ValueMember = Properties.ValueMember ?? "";
                    DataSource = Properties.DataSource;
                }
            }
            finally { binding = false; }
            ShowValue();
        }
        protected override void OnBindingContextChanged(EventArgs e) { base.OnBindingContextChanged(e); ShowValue(); }
        // Only a choice of the user changes the value; the list's own moves are put back to the value.
        protected override void OnSelectionChangeCommitted(EventArgs e)
        {
            base.OnSelectionChangeCommitted(e);
            if (binding) return;
            value = SelectedIndex < 0 ? null : string.IsNullOrEmpty(ValueMember) ? SelectedItem : SelectedValue;
            EditValueChanged?.Invoke(this, e);
        }
    }

    public class PictureEdit : PictureBox
    {
        object value;
        public PictureEdit() { Properties.Changed += (s, e) => ApplyProperties(); }
        public RepositoryItemPictureEdit Properties { get; } = new RepositoryItemPictureEdit();
        public object MenuManager { get; set; }
        public object StyleController { get; set; }
        public event EventHandler EditValueChanged;
        public object EditValue
        {
            get => value;
            set
            {
                this.value = value;
                Image = value as Image ?? (value is byte[] b && b.Length > 0 ? Image.FromStream(new System.IO.MemoryStream(b)) : null);
                EditValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }
        void ApplyProperties()
        {
            var m = Properties.SizeMode;
            SizeMode = m == PictureSizeMode.Stretch ? PictureBoxSizeMode.StretchImage : PictureBoxSizeMode.Normal;
            Properties.Appearance.ApplyTo(this);
        }
    }

    public class ProgressBarControl : ProgressBar
    {
        public ProgressBarControl() : this(new RepositoryItemProgressBar()) { }
        protected ProgressBarControl(RepositoryItemProgressBar properties) { Properties = properties; Properties.Changed += (s, e) => ApplyProperties(); }
        public RepositoryItemProgressBar Properties { get; }
        public bool ShowToolTips { get; set; }
        public object StyleController { get; set; }
        public object MenuManager { get; set; }
        public event EventHandler EditValueChanged;
        public virtual object EditValue
        {
            get => Value;
            set { Value = Math.Max(Minimum, Math.Min(Maximum, value == null || value is DBNull ? 0 : Convert.ToInt32(value))); EditValueChanged?.Invoke(this, EventArgs.Empty); }
        }
        protected virtual void ApplyProperties()
        {
            Minimum = Math.Min(Properties.Minimum, Properties.Maximum);
            Maximum = Properties.Maximum;
            Step = Properties.Step;
        }
    }

    public class MarqueeProgressBarControl : ProgressBarControl
    {
        object text;
        public MarqueeProgressBarControl() : base(new RepositoryItemMarqueeProgressBar()) { Style = ProgressBarStyle.Marquee; }
        public override object EditValue { get => text; set => text = value; }
    }
}

namespace DevExpress.XtraWaitForm
{
    // A wait indicator: a moving bar with the caption and description beside it.
    public class ProgressPanel : Control
    {
        readonly ProgressBar bar = new ProgressBar { Style = ProgressBarStyle.Marquee };
        string caption = "Please Wait", description = "Loading ...";
        public ProgressPanel() { Controls.Add(bar); Appearance.Changed += (s, e) => { Appearance.ApplyTo(this); Invalidate(); }; SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.OptimizedDoubleBuffer, true); }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public bool AutoHeight { get; set; }
        public int BarAnimationElementThickness { get; set; } = 2;
        public bool ShowCaption { get; set; } = true;
        public bool ShowDescription { get; set; } = true;
        public bool ShowToolTips { get; set; }
        public object StyleController { get; set; }
        public string Caption { get => caption; set { caption = value; Invalidate(); } }
        public string Description { get => description; set { description = value; Invalidate(); } }
        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            bool text = ShowCaption || ShowDescription;
            bar.SetBounds(4, Math.Max(0, Height / 2 - 6), text ? Math.Min(48, Width / 4) : Math.Max(8, Width - 8), 12);
        }
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var text = string.Join(Environment.NewLine, new[] { ShowCaption ? caption : null, ShowDescription ? description : null }.Where(s => !string.IsNullOrEmpty(s)));
            var r = new Rectangle(bar.Right + 8, 0, Math.Max(0, Width - bar.Right - 8), Height);
            TextRenderer.DrawText(e.Graphics, text, Font, r, ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.WordBreak);
        }
    }
}
