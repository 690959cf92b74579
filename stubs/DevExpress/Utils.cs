// Stands in for DevExpress WinForms (DevExpress.Utils, .Utils.Menu, .LookAndFeel):
// only the types and members this project calls, written from those callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public enum DefaultBoolean { True, False, Default }
    public enum HorzAlignment { Default, Near, Center, Far }
    public enum VertAlignment { Default, Top, Center, Bottom }
    public enum WordWrap { Default, Wrap, NoWrap }
    public enum FormatType { None, Numeric, DateTime, Custom }
    public enum EditorShowMode { Default, MouseDown, MouseUp, Click, MouseDownFocused }

    public class AppearanceOptions
    {
        internal Action Changed;
        bool useFont, useForeColor, useBackColor, useTextOptions, useImage;
        public bool UseFont { get { return useFont; } set { useFont = value; Changed?.Invoke(); } }
        public bool UseForeColor { get { return useForeColor; } set { useForeColor = value; Changed?.Invoke(); } }
        public bool UseBackColor { get { return useBackColor; } set { useBackColor = value; Changed?.Invoke(); } }
        public bool UseTextOptions { get { return useTextOptions; } set { useTextOptions = value; Changed?.Invoke(); } }
        public bool UseImage { get { return useImage; } set { useImage = value; } }
    }

    public class TextOptions
    {
        internal Action Changed;
        HorzAlignment h; VertAlignment v; WordWrap w;
        public HorzAlignment HAlignment { get { return h; } set { h = value; Changed?.Invoke(); } }
        public VertAlignment VAlignment { get { return v; } set { v = value; Changed?.Invoke(); } }
        public WordWrap WordWrap { get { return w; } set { w = value; Changed?.Invoke(); } }
        public StringTrimming Trimming { get; set; }
    }

    /// <summary>Colours, font and text layout that a control or grid element is drawn with.</summary>
    public class AppearanceObject
    {
        Font font; Color foreColor = Color.Empty, backColor = Color.Empty, borderColor = Color.Empty;
        readonly AppearanceOptions options = new AppearanceOptions();
        readonly TextOptions textOptions = new TextOptions();
        public event EventHandler Changed;
        public AppearanceObject() { options.Changed = OnChanged; textOptions.Changed = OnChanged; }
        void OnChanged() { Changed?.Invoke(this, EventArgs.Empty); }
        public Font Font { get { return font; } set { font = value; options.UseFont = value != null; } }
        public Color ForeColor { get { return foreColor; } set { foreColor = value; options.UseForeColor = !value.IsEmpty; } }
        public Color BackColor { get { return backColor; } set { backColor = value; options.UseBackColor = !value.IsEmpty; } }
        public Color BorderColor { get { return borderColor; } set { borderColor = value; OnChanged(); } }
        public Image Image { get; set; }
        public System.Drawing.Drawing2D.LinearGradientMode GradientMode { get; set; }
        public AppearanceOptions Options { get { return options; } }
        public TextOptions TextOptions { get { return textOptions; } }
        public void Reset() { font = null; foreColor = backColor = Color.Empty; OnChanged(); }

        /// <summary>Puts the used settings on a WinForms control.</summary>
        public void ApplyTo(Control c)
        {
            if (c == null) return;
            if (options.UseFont && font != null) c.Font = font;
            if (options.UseForeColor && !foreColor.IsEmpty) c.ForeColor = foreColor;
            if (options.UseBackColor && !backColor.IsEmpty) c.BackColor = backColor;
            if (options.UseTextOptions)
            {
                var align = ToContent(textOptions.HAlignment, textOptions.VAlignment);
                if (c is Label l) l.TextAlign = align;
                else if (c is ButtonBase b) b.TextAlign = align;
                else if (c is TextBox t) t.TextAlign = textOptions.HAlignment == HorzAlignment.Far ? HorizontalAlignment.Right : textOptions.HAlignment == HorzAlignment.Center ? HorizontalAlignment.Center : HorizontalAlignment.Left;
            }
        }
        public static ContentAlignment ToContent(HorzAlignment h, VertAlignment v)
        {
            int col = h == HorzAlignment.Center ? 1 : h == HorzAlignment.Far ? 2 : 0;
            int row = v == VertAlignment.Top ? 0 : v == VertAlignment.Bottom ? 2 : 1;
            return (ContentAlignment)(1 << (row * 4 + col));
        }
        /// <summary>Keeps a control in step with this appearance from now on.</summary>
        public void Bind(Control c)
        {
            Changed += (s, e) => ApplyTo(c);
        }
    }

    [Serializable]
    public class SerializableAppearanceObject : AppearanceObject { }

    public class FormatInfo
    {
        public FormatType FormatType { get; set; }
        public string FormatString { get; set; }
        public IFormatProvider Format { get; set; }
        /// <summary>
        /// FormatType is never read here, so a format string is applied whatever its value.
        /// DevExpress leaves values unformatted when FormatType is None.
        /// </summary>
        public string GetDisplayText(object value)
        {
            if (value == null || value == DBNull.Value) return string.Empty;
            if (!string.IsNullOrEmpty(FormatString) && value is IFormattable f)
            {
                try { return FormatString.Contains("{") ? string.Format(Format, FormatString, value) : f.ToString(FormatString, Format); }
                catch (FormatException) { }
            }
            if (Format is ICustomFormatter cf) return cf.Format(FormatString, value, Format);
            return Convert.ToString(value);
        }
    }

    public struct KeyShortcut
    {
        public KeyShortcut(Keys key) : this() { Key = key; }
        public Keys Key { get; private set; }
        public static KeyShortcut Empty { get { return new KeyShortcut(Keys.None); } }
    }

    public class ToolTipItem { public string Text { get; set; } public Image Image { get; set; } }
    public class ToolTipTitleItem : ToolTipItem { }
    public class ToolTipSeparatorItem : ToolTipItem { }
    public class SuperToolTip
    {
        readonly List<ToolTipItem> items = new List<ToolTipItem>();
        public List<ToolTipItem> Items { get { return items; } }
        public override string ToString() { return string.Join(Environment.NewLine, items.ConvertAll(i => i.Text)); }
    }

    /// <summary>The images of an ImageCollection, addressed by index or key.</summary>
    public class ImageCollectionImages : IEnumerable
    {
        readonly ImageCollection owner;
        internal ImageCollectionImages(ImageCollection owner) { this.owner = owner; }
        public Image this[int index] { get { return owner.List.Images[index]; } }
        public Image this[string key] { get { return owner.List.Images[key]; } }
        public int Count { get { return owner.List.Images.Count; } }
        public Size Size { get { return owner.ImageSize; } }
        public void Add(Image image) { owner.List.Images.Add(image); }
        public void Add(Image image, string key) { owner.List.Images.Add(key, image); }
        public void AddRange(IEnumerable images) { foreach (var i in images) if (i is Image img) owner.List.Images.Add(img); }
        /// <summary>Names the image at index; images not loaded from the stream stand as blank ones.</summary>
        public void SetKeyName(int index, string name)
        {
            while (owner.List.Images.Count <= index) { owner.List.Images.Add(new Bitmap(owner.ImageSize.Width, owner.ImageSize.Height)); owner.Blank.Add(owner.List.Images.Count - 1); }
            owner.List.Images.SetKeyName(index, name);
        }
        public void Clear() { owner.List.Images.Clear(); }
        public IEnumerator GetEnumerator() { return owner.List.Images.GetEnumerator(); }
    }

    /// <summary>Serialized image list data; blank in this stand-in.</summary>
    [Serializable]
    public class ImageCollectionStreamer
    {
        public ImageCollectionStreamer() { }
        public ImageCollectionStreamer(ImageCollection owner) { }
    }

    /// <summary>A list of images kept by a component (an ImageList inside).</summary>
    public class ImageCollection : Component, ISupportInitialize
    {
        readonly ImageList list = new ImageList { ColorDepth = ColorDepth.Depth32Bit, ImageSize = new Size(16, 16) };
        readonly ImageCollectionImages images;
        public ImageCollection() { images = new ImageCollectionImages(this); }
        public ImageCollection(IContainer container) : this() { container?.Add(this); }
        internal ImageList List { get { return list; } }
        /// <summary>Indexes of the blank images that stand for ones not loaded from the stream.</summary>
        internal readonly HashSet<int> Blank = new HashSet<int>();
        public ImageList ImageList { get { return list; } }
        public ImageCollectionImages Images { get { return images; } }
        public Size ImageSize { get { return list.ImageSize; } set { if (!value.IsEmpty) list.ImageSize = value; } }
        public ImageCollectionStreamer ImageStream { get; set; }
        public Color TransparentColor { get { return list.TransparentColor; } set { list.TransparentColor = value; } }
        public void AddImage(Image image) { images.Add(image); }
        public void BeginInit() { }
        public void EndInit() { }
        public static implicit operator ImageList(ImageCollection c) { return c == null ? null : c.list; }
        protected override void Dispose(bool disposing) { if (disposing) list.Dispose(); base.Dispose(disposing); }
    }

    public static class ImageCollectionHelper
    {
        public static Image GetImage(object images, int index)
        {
            if (index < 0 || images == null) return null;
            if (images is ImageCollection ic) return index < ic.Images.Count && !ic.Blank.Contains(index) ? ic.Images[index] : null;
            if (images is ImageList il) return index < il.Images.Count ? il.Images[index] : null;
            return null;
        }
    }
}

namespace DevExpress.Utils.Menu
{
    /// <summary>An item of a DevExpress-style menu; shown as a ToolStripMenuItem.</summary>
    public class DXMenuItem
    {
        public DXMenuItem() { }
        public DXMenuItem(string caption) { Caption = caption; }
        public DXMenuItem(string caption, EventHandler click) : this(caption) { if (click != null) Click += click; }
        public DXMenuItem(string caption, EventHandler click, Image image) : this(caption, click) { Image = image; }
        public string Caption { get; set; }
        public bool BeginGroup { get; set; }
        public Image Image { get; set; }
        public object Tag { get; set; }
        public bool Visible { get; set; } = true;
        public bool Enabled { get; set; } = true;
        public Keys Shortcut { get; set; }
        public event EventHandler Click;
        public void PerformClick() { Click?.Invoke(this, EventArgs.Empty); }
        internal virtual ToolStripItem CreateStripItem()
        {
            var t = new ToolStripMenuItem(Caption, Image) { Enabled = Enabled, Tag = this };
            t.Click += (s, e) => PerformClick();
            return t;
        }
    }

    public class DXMenuItemCollection : Collection<DXMenuItem>
    {
        public DXMenuItem this[string caption] { get { foreach (var i in this) if (i.Caption == caption) return i; return null; } }
    }

    public class DXSubMenuItem : DXMenuItem
    {
        readonly DXMenuItemCollection items = new DXMenuItemCollection();
        public DXSubMenuItem() { }
        public DXSubMenuItem(string caption) : base(caption) { }
        public DXMenuItemCollection Items { get { return items; } }
        internal override ToolStripItem CreateStripItem()
        {
            var t = new ToolStripMenuItem(Caption, Image) { Enabled = Enabled, Tag = this };
            DXPopupMenu.Fill(t.DropDownItems, items);
            return t;
        }
    }

    public class DXPopupMenu : DXSubMenuItem
    {
        public DXPopupMenu() { }
        internal static void Fill(ToolStripItemCollection target, IEnumerable<DXMenuItem> items)
        {
            foreach (var i in items)
            {
                if (!i.Visible) continue;
                if (i.BeginGroup && target.Count > 0) target.Add(new ToolStripSeparator());
                target.Add(i.CreateStripItem());
            }
        }
        /// <summary>Shows the menu at a point of a control.</summary>
        public void Show(Control control, Point pt)
        {
            var cms = new ContextMenuStrip();
            Fill(cms.Items, Items);
            cms.Closed += (s, e) => control.BeginInvoke((Action)cms.Dispose);
            cms.Show(control, pt);
        }
    }

}

namespace DevExpress.LookAndFeel
{
    public enum LookAndFeelStyle { Flat, UltraFlat, Style3D, Office2003, Skin }
    public class UserLookAndFeel
    {
        public static UserLookAndFeel Default { get; } = new UserLookAndFeel();
        /// <summary>
        /// Setting Style here changes nothing that is drawn. In DevExpress it switches how the
        /// controls paint.
        /// </summary>
        public LookAndFeelStyle Style { get; set; }
    }
}
