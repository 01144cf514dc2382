// Stand-in for the DevExpress WinForms controls (DevExpress.Utils, .LookAndFeel, .Data, .Export): only what the
// project's forms use, written from the callers and built on System.Windows.Forms / System.Drawing.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public enum DefaultBoolean { Default, True, False }
    public enum HorzAlignment { Default, Far }
    public enum VertAlignment { Default, Top, Center }
    public enum WordWrap { Default, Wrap, NoWrap }
    public enum FormatType { None, Numeric, DateTime, Custom }

    public class FormatInfo
    {
        public FormatType FormatType { get; set; }
        public string FormatString { get; set; } = "";

        // Text the way a grid cell or editor shows the value.
        public string GetDisplayText(object value)
        {
            if (value == null || value is DBNull) return "";
            if (FormatType == FormatType.None || string.IsNullOrEmpty(FormatString)) return Convert.ToString(value);
            if (FormatString.Contains("{")) return string.Format(FormatString, value);
            return value is IFormattable f ? f.ToString(FormatString, null) : value.ToString();
        }
    }

    public class AppearanceOptions
    {
        bool font, fore, back, text;
        internal Action Notify;
        public bool UseFont { get => font; set { font = value; Notify?.Invoke(); } }
        public bool UseForeColor { get => fore; set { fore = value; Notify?.Invoke(); } }
        public bool UseBackColor { get => back; set { back = value; Notify?.Invoke(); } }
        public bool UseTextOptions { get => text; set { text = value; Notify?.Invoke(); } }
    }

    public class TextOptions
    {
        HorzAlignment h; VertAlignment v; WordWrap w;
        internal Action Notify;
        public HorzAlignment HAlignment { get => h; set { h = value; Notify?.Invoke(); } }
        public VertAlignment VAlignment { get => v; set { v = value; Notify?.Invoke(); } }
        public WordWrap WordWrap { get => w; set { w = value; Notify?.Invoke(); } }

        public ContentAlignment ToContentAlignment()
        {
            int h = HAlignment == HorzAlignment.Far ? 2 : 0;
            int v = VAlignment == VertAlignment.Center ? 1 : 0;
            return (ContentAlignment)(1 << (v * 4 + h));
        }
    }

    // Colours, font and text alignment that a control or item is drawn with; Changed lets the owner re-apply them.
    public class AppearanceObject
    {
        Font font; Color fore, back;
        public event EventHandler Changed;
        public AppearanceObject() { Options.Notify = TextOptions.Notify = () => Changed?.Invoke(this, EventArgs.Empty); }
        public AppearanceOptions Options { get; } = new AppearanceOptions();
        public TextOptions TextOptions { get; } = new TextOptions();
        public Font Font { get => font; set { font = value; Options.UseFont = true; } }
        public Color ForeColor { get => fore; set { fore = value; Options.UseForeColor = true; } }
        public Color BackColor { get => back; set { back = value; Options.UseBackColor = true; } }

        public void ApplyTo(Control c)
        {
            if (Options.UseFont && font != null) c.Font = font;
            if (Options.UseForeColor && !fore.IsEmpty) c.ForeColor = fore;
            // A control that cannot be transparent keeps its own background.
            if (Options.UseBackColor && !back.IsEmpty) try { c.BackColor = back; } catch (ArgumentException) { }
        }
    }

    // A list that tells its owner about every change.
    public class NotifyingCollection<T> : Collection<T>
    {
        internal event EventHandler Changed;
        internal void Notify() => Changed?.Invoke(this, EventArgs.Empty);
        public void AddRange(IEnumerable<T> items) { foreach (var i in items) Items.Add(i); Notify(); }
        protected override void InsertItem(int index, T item) { base.InsertItem(index, item); Notify(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Notify(); }
        protected override void SetItem(int index, T item) { base.SetItem(index, item); Notify(); }
        protected override void ClearItems() { base.ClearItems(); Notify(); }
    }

    public abstract class BaseToolTipItem
    {
        public string Text { get; set; } = "";
        public int LeftIndent { get; set; }
    }
    public class ToolTipItem : BaseToolTipItem { }
    public class ToolTipTitleItem : ToolTipItem { }
    public class ToolTipSeparatorItem : BaseToolTipItem { }

    public class ToolTipItemCollection : List<BaseToolTipItem>
    {
        public ToolTipItem Add(string text) { var i = new ToolTipItem { Text = text }; Add(i); return i; }
        public ToolTipTitleItem AddTitle(string text) { var i = new ToolTipTitleItem { Text = text }; Add(i); return i; }
        public ToolTipSeparatorItem AddSeparator() { var i = new ToolTipSeparatorItem(); Add(i); return i; }
    }

    public class SuperToolTip
    {
        public ToolTipItemCollection Items { get; } = new ToolTipItemCollection();
        /// <summary>
        /// The items are flattened into plain lines for a WinForms ToolTip: a separator becomes a
        /// line of dashes, and LeftIndent becomes one space per three units. DevExpress draws a
        /// SuperToolTip itself, with a bold title and a drawn separator.
        /// </summary>
        public override string ToString() =>
            string.Join(Environment.NewLine, Items.Select(i => i is ToolTipSeparatorItem ? "----" : new string(' ', i.LeftIndent / 3) + i.Text));

        static readonly ToolTip tip = new ToolTip { AutoPopDelay = 15000 };
        // Shows the tooltip text when the pointer rests on the control.
        internal static void Attach(Control c, SuperToolTip s) => tip.SetToolTip(c, s?.ToString());
    }

    public class ImageCollectionImages : List<Image>
    {
        readonly Dictionary<int, string> keys = new Dictionary<int, string>();
        public void SetKeyName(int index, string name) => keys[index] = name;
        public Image this[string key] => keys.Where(k => k.Value == key && k.Key < Count).Select(k => base[k.Key]).FirstOrDefault();
    }

    // A list of images; the designer fills it from an ImageCollectionStreamer kept in the form's .resx.
    public class ImageCollection : Component, ISupportInitialize
    {
        public ImageCollection() { }
        public ImageCollection(IContainer container) { container?.Add(this); }
        public ImageCollectionImages Images { get; } = new ImageCollectionImages();
        public Size ImageSize { get; set; } = new Size(16, 16);
        public void AddImage(Image image) => Images.Add(image);
        public ImageCollectionStreamer ImageStream
        {
            get => new ImageCollectionStreamer(this);
            set { Images.Clear(); if (value != null) { Images.AddRange(value.Images); if (value.Images.Count > 0) ImageSize = value.Images[0].Size; } }
        }
        public void BeginInit() { }
        public void EndInit() { }

        internal static Image Get(object collection, int index)
        {
            if (collection is ImageCollection ic) return index >= 0 && index < ic.Images.Count ? ic.Images[index] : null;
            if (collection is ImageList il) return index >= 0 && index < il.Images.Count ? il.Images[index] : null;
            return null;
        }
    }

    // The serialized form of an ImageCollection: each image as PNG bytes.
    [Serializable]
    public sealed class ImageCollectionStreamer : ISerializable
    {
        internal readonly List<Image> Images = new List<Image>();
        public ImageCollectionStreamer(ImageCollection collection) { Images.AddRange(collection.Images); }
        public ImageCollectionStreamer(params Image[] images) { Images.AddRange(images); }

        ImageCollectionStreamer(SerializationInfo info, StreamingContext context)
        {
            foreach (SerializationEntry e in info)
                if (e.Name.StartsWith("Image") && e.Value is byte[] data)
                    Images.Add(Image.FromStream(new MemoryStream(data)));
        }

        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            for (int i = 0; i < Images.Count; i++)
            {
                var ms = new MemoryStream();
                new Bitmap(Images[i]).Save(ms, ImageFormat.Png);
                info.AddValue("Image" + i, ms.ToArray());
            }
        }
    }
}

namespace DevExpress.LookAndFeel
{
    public class UserLookAndFeel
    {
        /// <summary>
        /// Setting SkinName or UseDefaultLookAndFeel changes nothing that is drawn in this stub.
        /// DevExpress paints its controls with the named skin.
        /// </summary>
        public string SkinName { get; set; } = "";
        public bool UseDefaultLookAndFeel { get; set; } = true;
    }
}

namespace DevExpress.Data
{
    public enum SummaryItemType { Sum, Count }
    public enum ColumnSortOrder { None, Ascending }
}

namespace DevExpress.Export
{
    public enum ExportType { Default, WYSIWYG }
}
