// Stands in for DevExpress WinForms (DevExpress.XtraBars): bars become ToolStrips, MenuStrips and
// StatusStrips on the manager's form, popup menus become ContextMenuStrips; only the types and
// members this project calls, written from those callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars.Controls;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraBars
{
    public enum BarItemVisibility { Always, Never, OnlyInCustomizing, OnlyInRuntime }
    public enum BarItemPaintStyle { Standard, Caption, CaptionInMenu, CaptionGlyph }
    public enum BarButtonStyle { Default, Check, DropDown, CheckDropDown }
    public enum BarDockStyle { None, Left, Top, Right, Bottom, Standalone }
    [Flags] public enum BarCanDockStyle { None = 0, Floating = 1, Left = 2, Top = 4, Right = 8, Bottom = 16, Standalone = 32, All = 63 }
    public enum BarLinkUserDefines { None = 0, Caption = 1, Glyph = 2, PaintStyle = 4, Width = 8, KeyTip = 16 }
    public enum BarStaticItemSize { None, Content, Spring }

    public struct BarShortcut
    {
        public BarShortcut(Keys key) : this() { Key = key; }
        /// <summary>
        /// key2 is dropped in this stub. DevExpress treats the two keys as a shortcut pressed one
        /// after the other.
        /// </summary>
        public BarShortcut(Keys key1, Keys key2) : this(key1) { }
        public Keys Key { get; private set; }
        public static BarShortcut Empty { get { return new BarShortcut(Keys.None); } }
    }

    public class ItemClickEventArgs : EventArgs
    {
        public ItemClickEventArgs(BarItem item, BarItemLink link) { Item = item; Link = link; }
        public BarItem Item { get; private set; }
        public BarItemLink Link { get; private set; }
    }
    public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);

    /// <summary>A command that bars and menus show; every ToolStripItem made for it follows its state.</summary>
    [DesignTimeVisible(false), ToolboxItem(false)]
    public class BarItem : Component
    {
        string caption, hint, name; bool enabled = true; BarItemVisibility visibility; Image glyph; int imageIndex = -1;
        internal readonly List<ToolStripItem> views = new List<ToolStripItem>();
        readonly AppearanceObject appearance = new AppearanceObject();
        public event ItemClickEventHandler ItemClick;
        public event ItemClickEventHandler ItemDoubleClick;

        public BarItem() { }
        public BarManager Manager { get; set; }
        public string Caption { get { return caption; } set { caption = value; Refresh(); } }
        public string Hint { get { return hint; } set { hint = value; Refresh(); } }
        public string Name { get { return name ?? Site?.Name; } set { name = value; } }
        public bool Enabled { get { return enabled; } set { enabled = value; Refresh(); } }
        public BarItemVisibility Visibility { get { return visibility; } set { visibility = value; Refresh(); } }
        public Image Glyph { get { return glyph; } set { glyph = value; Refresh(); } }
        public int ImageIndex { get { return imageIndex; } set { imageIndex = value; Refresh(); } }
        public int LargeImageIndex { get; set; }
        public int Id { get; set; }
        public object Tag { get; set; }
        public string Description { get; set; }
        public BarItemPaintStyle PaintStyle { get; set; }
        /// <summary>
        /// This is only stored. Pressing the shortcut never clicks the item here and menus do not
        /// show it, unlike DevExpress.
        /// </summary>
        public BarShortcut ItemShortcut { get; set; }
        public DevExpress.XtraEditors.Controls.BorderStyles Border { get; set; }
        /// <summary>
        /// This is only stored. Views show Hint, or else the caption, as a plain tooltip instead of
        /// the rich tooltip DevExpress shows.
        /// </summary>
        public SuperToolTip SuperTip { get; set; }
        public AppearanceObject Appearance { get { return appearance; } }
        public BarItemLinkCollection Links { get; } = new BarItemLinkCollection();

        internal bool IsVisible { get { return visibility != BarItemVisibility.Never && visibility != BarItemVisibility.OnlyInCustomizing; } }
        internal Image GetImage()
        {
            if (glyph != null) return glyph;
            return ImageCollectionHelper.GetImage(Manager?.Images, imageIndex);
        }

        public void PerformClick() { OnClick(null); }
        internal virtual void OnClick(BarItemLink link)
        {
            var e = new ItemClickEventArgs(this, link);
            // Like DevExpress, the item's own ItemClick gets its BarManager as sender.
            ItemClick?.Invoke((object)Manager ?? this, e);
            Manager?.RaiseItemClick(e);
        }
        internal void RaiseDoubleClick(BarItemLink link) { ItemDoubleClick?.Invoke(this, new ItemClickEventArgs(this, link)); }

        /// <summary>Makes the ToolStripItem that shows this item in a bar or menu.</summary>
        internal virtual ToolStripItem CreateView(BarItemLink link, bool inMenu)
        {
            var t = inMenu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton();
            t.Click += (s, e) => OnClick(link);
            return t;
        }
        internal ToolStripItem MakeView(BarItemLink link, bool inMenu)
        {
            var v = CreateView(link, inMenu);
            v.Tag = link;
            views.Add(v);
            v.Disposed += (s, e) => views.Remove(v);
            UpdateView(v);
            return v;
        }
        internal virtual void UpdateView(ToolStripItem v)
        {
            var link = v.Tag as BarItemLink;
            var style = link != null && link.UserPaintStyle.HasValue ? link.UserPaintStyle.Value : PaintStyle;
            string text = link != null && link.UserCaption != null ? link.UserCaption : caption;
            var img = GetImage();
            v.Text = text;
            v.Image = img;
            v.ToolTipText = string.IsNullOrEmpty(hint) ? text : hint;
            v.Enabled = enabled;
            v.Visible = IsVisible && (link == null || link.Visible);
            if (!(v is ToolStripMenuItem) && !(v is ToolStripControlHost) && !(v is ToolStripLabel && !(v is ToolStripStatusLabel)))
                v.DisplayStyle = img == null ? ToolStripItemDisplayStyle.Text : style == BarItemPaintStyle.CaptionGlyph || style == BarItemPaintStyle.Caption ? ToolStripItemDisplayStyle.ImageAndText : ToolStripItemDisplayStyle.Image;
            // Only the appearance font reaches the views in this stub. DevExpress also paints the
            // appearance colors.
            if (appearance.Options.UseFont && appearance.Font != null) v.Font = appearance.Font;
            if (link != null && link.UserWidth > 0 && !(v is ToolStripMenuItem)) { v.AutoSize = false; v.Width = link.UserWidth; }
        }
        public void Refresh() { foreach (var v in views.ToArray()) UpdateView(v); }
        protected override void Dispose(bool disposing)
        {
            if (disposing) foreach (var v in views.ToArray()) v.Dispose();
            base.Dispose(disposing);
        }
    }

    public class BarButtonItem : BarItem
    {
        bool down; BarButtonStyle buttonStyle;
        public BarButtonItem() { }
        public BarButtonItem(BarManager manager, string caption) : this(manager, caption, -1) { }
        public BarButtonItem(BarManager manager, string caption, int imageIndex)
        {
            Caption = caption; ImageIndex = imageIndex;
            if (manager != null) manager.Items.Add(this);
        }
        public BarButtonStyle ButtonStyle { get { return buttonStyle; } set { buttonStyle = value; Refresh(); } }
        public bool Down { get { return down; } set { if (down == value) return; down = value; Refresh(); OnDownChanged(); } }
        internal virtual void OnDownChanged() { }
        public bool AllowAllUp { get; set; }
        public int GroupIndex { get; set; }
        /// <summary>
        /// This is only stored, and no drop-down arrow or popup is made here. DevExpress opens this
        /// control from the arrow of a DropDown button.
        /// </summary>
        public object DropDownControl { get; set; }
        internal override void OnClick(BarItemLink link)
        {
            if (buttonStyle == BarButtonStyle.Check || buttonStyle == BarButtonStyle.CheckDropDown)
            {
                if (GroupIndex > 0 && Manager != null)
                {
                    if (!down || AllowAllUp) Down = !down;
                    if (down) foreach (var o in Manager.Items.OfType<BarButtonItem>()) if (o != this && o.GroupIndex == GroupIndex) o.Down = false;
                }
                else Down = !down;
            }
            base.OnClick(link);
        }
        internal override void UpdateView(ToolStripItem v)
        {
            base.UpdateView(v);
            if (v is ToolStripButton b) b.Checked = down;
            else if (v is ToolStripMenuItem m) m.Checked = down;
        }
    }

    public class BarCheckItem : BarItem
    {
        bool isChecked;
        public event ItemClickEventHandler CheckedChanged;
        public bool Checked
        {
            get { return isChecked; }
            set { if (isChecked == value) return; isChecked = value; Refresh(); CheckedChanged?.Invoke(this, new ItemClickEventArgs(this, null)); }
        }
        /// <summary>
        /// This is not read here, so checking one item leaves others of the same group checked.
        /// DevExpress unchecks them, as it does for grouped check buttons.
        /// </summary>
        public int GroupIndex { get; set; }
        internal override void OnClick(BarItemLink link) { Checked = !Checked; base.OnClick(link); }
        internal override void UpdateView(ToolStripItem v)
        {
            base.UpdateView(v);
            if (v is ToolStripButton b) b.Checked = isChecked;
            else if (v is ToolStripMenuItem m) m.Checked = isChecked;
        }
    }

    public class BarStaticItem : BarItem
    {
        public BarStaticItemSize AutoSize { get; set; }
        public int Width { get; set; }
        public StringAlignment TextAlignment { get; set; }
        internal override ToolStripItem CreateView(BarItemLink link, bool inMenu)
        {
            // Width and TextAlignment are not applied here. The label is always left-aligned and
            // sized to its text unless AutoSize is Spring, whereas DevExpress honours both.
            var l = new ToolStripStatusLabel { Spring = AutoSize == BarStaticItemSize.Spring, TextAlign = ContentAlignment.MiddleLeft };
            l.Click += (s, e) => OnClick(link);
            return l;
        }
    }

    /// <summary>A sub-menu: a drop-down of other items.</summary>
    public class BarSubItem : BarItem
    {
        readonly LinksInfo linksPersistInfo;
        readonly BarItemLinkCollection itemLinks = new BarItemLinkCollection();
        public BarSubItem() { linksPersistInfo = new LinksInfo(itemLinks); }
        public BarSubItem(BarManager manager, string caption) : this() { Caption = caption; manager?.Items.Add(this); }
        public LinksInfo LinksPersistInfo { get { return linksPersistInfo; } }
        public BarItemLinkCollection ItemLinks { get { return itemLinks; } }
        public BarItemLink AddItem(BarItem item) { return itemLinks.Add(item); }
        public event EventHandler Popup;
        internal override ToolStripItem CreateView(BarItemLink link, bool inMenu)
        {
            ToolStripDropDownItem d = inMenu ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
            d.DropDownOpening += (s, e) =>
            {
                Popup?.Invoke(this, EventArgs.Empty);
                foreach (ToolStripItem old in d.DropDownItems.Cast<ToolStripItem>().ToArray()) old.Dispose();
                d.DropDownItems.Clear();
                BarManager.FillItems(d.DropDownItems, itemLinks, true);
            };
            d.DropDownItems.Add(new ToolStripMenuItem(" "));
            return d;
        }
    }

    /// <summary>An editor in a bar: a RepositoryItem shown by its editor control.</summary>
    public class BarEditItem : BarItem
    {
        RepositoryItem edit; object editValue; int width = 100; bool pushing;
        public event EventHandler EditValueChanged;
        public event ItemClickEventHandler HiddenEditor;
        public BarEditItem() { }
        public BarEditItem(BarManager manager, RepositoryItem edit) { Edit = edit; manager?.Items.Add(this); }
        public RepositoryItem Edit { get { return edit; } set { edit = value; } }
        /// <summary>
        /// A new width reaches only editors made later, because UpdateView here sets no width.
        /// DevExpress resizes the editors already shown.
        /// </summary>
        public int Width { get { return width; } set { width = value; Refresh(); } }
        public object EditValue
        {
            get { return editValue; }
            set
            {
                if (Equals(editValue, value)) return;
                editValue = value;
                // The editors share the repository item and so each other's EditValueChanged: only a value the user typed is taken.
                pushing = true;
                try { foreach (var v in views) if (v is ToolStripControlHost h && h.Control is BaseEdit be) be.EditValue = value; } finally { pushing = false; }
                EditValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }
        internal override ToolStripItem CreateView(BarItemLink link, bool inMenu)
        {
            BaseEdit editor = edit != null ? edit.CreateEditor() : new TextEdit();
            if (edit != null) editor.UseProperties(edit);
            editor.EditValue = editValue;
            editor.Width = link != null && link.UserWidth > 0 ? link.UserWidth : width;
            editor.EditValueChanged += (s, e) => { if (!pushing) EditValue = editor.EditValue; };
            // In a menu, where the editor gets no Enter or Leave under Mono, it is shown when focused and
            // closes with the menu; Enter closes the menu.
            bool shown = false;
            Action hide = () => { if (!shown) return; shown = false; HiddenEditor?.Invoke(this, new ItemClickEventArgs(this, link)); };
            editor.GotFocus += (s, e) => shown = true;
            editor.Leave += (s, e) => hide();
            var host = new ToolStripControlHost(editor) { AutoSize = false, Width = editor.Width };
            host.OwnerChanged += (s, e) => { if (host.Owner is ToolStripDropDown d) d.Closed += (o, a) => hide(); };
            editor.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter && host.Owner is ToolStripDropDown d) { e.Handled = true; d.Close(ToolStripDropDownCloseReason.Keyboard); } };
            return host;
        }
        internal override void UpdateView(ToolStripItem v)
        {
            var link = v.Tag as BarItemLink;
            v.Enabled = Enabled;
            v.Visible = IsVisible && (link == null || link.Visible);
            v.ToolTipText = Hint;
        }
    }

    public class BarItemLink
    {
        internal BarItemLink(BarItem item) { Item = item; Visible = true; }
        public BarItem Item { get; private set; }
        public bool BeginGroup { get; set; }
        public bool Visible { get { return visible; } set { visible = value; Item.Refresh(); } }
        bool visible = true;
        internal string UserCaption;
        internal BarItemPaintStyle? UserPaintStyle;
        internal int UserWidth;
        public string Caption { get { return UserCaption ?? Item.Caption; } set { UserCaption = value; Item.Refresh(); } }
        public BarItemPaintStyle PaintStyle { get { return UserPaintStyle ?? Item.PaintStyle; } set { UserPaintStyle = value; Item.Refresh(); } }
        public int Width { get { return UserWidth; } set { UserWidth = value; Item.Refresh(); } }
        /// <summary>
        /// This does nothing in this stub. DevExpress moves focus to the link and opens the editor
        /// of an edit item.
        /// </summary>
        public void Focus() { }
    }

    public class BarItemLinkCollection : Collection<BarItemLink>
    {
        internal Action Changed;
        public BarItemLink Add(BarItem item) { var l = new BarItemLink(item); Add(l); return l; }
        public BarItemLink Add(BarItem item, bool beginGroup) { var l = Add(item); l.BeginGroup = beginGroup; return l; }
        protected override void InsertItem(int index, BarItemLink item) { base.InsertItem(index, item); item.Item.Links.AddLink(item); Changed?.Invoke(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Changed?.Invoke(); }
        protected override void ClearItems() { base.ClearItems(); Changed?.Invoke(); }
        internal void AddLink(BarItemLink l) { Items.Add(l); }
    }

    /// <summary>How an item is linked into a bar or menu, as the designer writes it.</summary>
    public class LinkPersistInfo
    {
        public LinkPersistInfo() { }
        public LinkPersistInfo(BarItem item) { Item = item; }
        public LinkPersistInfo(BarItem item, bool beginGroup) : this(item) { BeginGroup = beginGroup; }
        public LinkPersistInfo(BarLinkUserDefines userDefine, BarItem item, BarItemPaintStyle paintStyle) : this(item) { UserDefine = userDefine; PaintStyle = paintStyle; }
        public LinkPersistInfo(BarLinkUserDefines userDefine, BarItem item, string caption, bool beginGroup, bool mostRecentlyUsed, bool visible, int width)
            : this(item, beginGroup) { UserDefine = userDefine; UserCaption = caption; Visible = visible; Width = width; }
        public LinkPersistInfo(BarLinkUserDefines userDefine, BarItem item, string caption, bool beginGroup, bool mostRecentlyUsed, bool visible, int width, Image glyph, BarItemPaintStyle paintStyle)
            : this(userDefine, item, caption, beginGroup, mostRecentlyUsed, visible, width) { Glyph = glyph; PaintStyle = paintStyle; }
        public BarItem Item { get; set; }
        public bool BeginGroup { get; set; }
        public BarLinkUserDefines UserDefine { get; set; }
        public string UserCaption { get; set; }
        public bool Visible { get; set; } = true;
        public int Width { get; set; }
        public Image Glyph { get; set; }
        public BarItemPaintStyle PaintStyle { get; set; }
        internal BarItemLink ToLink()
        {
            // Glyph and Visible are not carried to the link, so an entry saved as hidden still
            // shows. The constructors also drop mostRecentlyUsed. DevExpress applies the
            // visibility and the user glyph.
            var l = new BarItemLink(Item) { BeginGroup = BeginGroup };
            if ((UserDefine & BarLinkUserDefines.PaintStyle) != 0) l.UserPaintStyle = PaintStyle;
            if ((UserDefine & BarLinkUserDefines.Width) != 0) l.UserWidth = Width;
            if ((UserDefine & BarLinkUserDefines.Caption) != 0 && !string.IsNullOrEmpty(UserCaption)) l.UserCaption = UserCaption;
            return l;
        }
    }

    /// <summary>LinksPersistInfo of a bar or menu: adding turns each entry into a link.</summary>
    public class LinksInfo : Collection<LinkPersistInfo>
    {
        readonly BarItemLinkCollection links;
        internal LinksInfo(BarItemLinkCollection links) { this.links = links; }
        public void AddRange(LinkPersistInfo[] items) { foreach (var i in items) Add(i); }
        protected override void InsertItem(int index, LinkPersistInfo item)
        {
            base.InsertItem(index, item);
            if (item.Item != null) links.Add(item.ToLink());
        }
    }

    public class OptionsBar
    {
        public bool MultiLine { get; set; }
        public bool UseWholeRow { get; set; }
        public bool AllowRename { get; set; }
        public bool AllowQuickCustomization { get; set; } = true;
        public bool DrawDragBorder { get; set; } = true;
    }

    /// <summary>A toolbar, main menu or status bar; shown by a CustomBarControl (field barControl).</summary>
    [DesignTimeVisible(false), ToolboxItem(false)]
    public class Bar : Component
    {
        readonly LinksInfo linksPersistInfo;
        readonly BarItemLinkCollection itemLinks = new BarItemLinkCollection();
        readonly OptionsBar optionsBar = new OptionsBar();
        CustomBarControl barControl;
        bool visible = true;
        public Bar() { linksPersistInfo = new LinksInfo(itemLinks); itemLinks.Changed = Rebuild; }
        public Bar(BarManager manager) : this() { manager?.Bars.Add(this); }
        public Bar(BarManager manager, string name) : this(manager) { BarName = name; Text = name; }
        public BarManager Manager { get; internal set; }
        public string BarName { get; set; }
        public string Text { get; set; }
        public BarDockStyle DockStyle { get; set; } = BarDockStyle.Top;
        public BarCanDockStyle CanDockStyle { get; set; } = BarCanDockStyle.All;
        public int DockCol { get; set; }
        public int DockRow { get; set; }
        public Point FloatLocation { get; set; }
        public OptionsBar OptionsBar { get { return optionsBar; } }
        public LinksInfo LinksPersistInfo { get { return linksPersistInfo; } }
        public BarItemLinkCollection ItemLinks { get { return itemLinks; } }
        public bool Visible { get { return visible; } set { visible = value; if (barControl != null) { barControl.Visible = value; (barControl.Parent as BarDockControl)?.Arrange(); } } }
        public BarItemLink AddItem(BarItem item) { return itemLinks.Add(item); }
        public void AddItems(BarItem[] items) { foreach (var i in items) itemLinks.Add(i); }
        internal bool IsMainMenu { get { return Manager != null && Manager.MainMenu == this; } }
        internal bool IsStatusBar { get { return Manager != null && Manager.StatusBar == this; } }

        /// <summary>The strip that shows this bar (created on first use).</summary>
        internal CustomBarControl Control
        {
            get
            {
                if (barControl == null)
                {
                    barControl = new CustomBarControl(this);
                    if (IsMainMenu) barControl.Strip = new MenuStrip();
                    else if (IsStatusBar || DockStyle == BarDockStyle.Bottom && BarName == "StatusBar") barControl.Strip = new StatusStrip { SizingGrip = false };
                    else barControl.Strip = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden };
                    barControl.Visible = visible;
                    Rebuild();
                }
                return barControl;
            }
        }
        internal void Rebuild()
        {
            if (barControl == null) return;
            var strip = barControl.Strip;
            strip.SuspendLayout();
            foreach (ToolStripItem old in strip.Items.Cast<ToolStripItem>().ToArray()) old.Dispose();
            strip.Items.Clear();
            BarManager.FillItems(strip.Items, itemLinks, strip is MenuStrip);
            strip.ResumeLayout();
            barControl.Height = strip.PreferredSize.Height;
        }
        protected override void Dispose(bool disposing) { if (disposing && barControl != null) barControl.Dispose(); base.Dispose(disposing); }
    }

    public class Bars : Collection<Bar>
    {
        readonly BarManager manager;
        internal Bars(BarManager manager) { this.manager = manager; }
        public Bar this[string name] { get { return this.FirstOrDefault(b => b.BarName == name); } }
        public void AddRange(Bar[] bars) { foreach (var b in bars) Add(b); }
        protected override void InsertItem(int index, Bar item) { item.Manager = manager; base.InsertItem(index, item); }
    }

    public class BarItems : Collection<BarItem>
    {
        readonly BarManager manager;
        internal BarItems(BarManager manager) { this.manager = manager; }
        public BarItem this[string name] { get { return this.FirstOrDefault(b => b.Name == name); } }
        public void AddRange(BarItem[] items) { foreach (var i in items) Add(i); }
        protected override void InsertItem(int index, BarItem item)
        {
            if (Contains(item)) return;
            item.Manager = manager;
            if (item.Id == 0) item.Id = manager.MaxItemId++;
            base.InsertItem(index, item);
        }
    }

    public class BarDockControls : Collection<BarDockControl>
    {
        public void AddRange(BarDockControl[] items) { foreach (var i in items) Add(i); }
    }

    /// <summary>Holds the bars of one form edge.</summary>
    public class BarDockControl : Control
    {
        public BarDockControl() { CausesValidation = false; TabStop = false; }
        public BarManager Manager { get; set; }
        internal void Arrange()
        {
            int h = 0, w = 0;
            foreach (Control c in Controls) if (c is CustomBarControl cb ? cb.Bar.Visible : c.Visible) { h += c.PreferredSize.Height; w += c.PreferredSize.Width; }
            if (Dock == DockStyle.Top || Dock == DockStyle.Bottom) Height = h;
            else if (Dock == DockStyle.Left || Dock == DockStyle.Right) Width = Controls.Count == 0 ? 0 : w;
        }
        protected override void OnControlAdded(ControlEventArgs e) { base.OnControlAdded(e); e.Control.VisibleChanged += (s, a) => Arrange(); Arrange(); }
        protected override void OnDockChanged(EventArgs e) { base.OnDockChanged(e); Arrange(); }
    }

    /// <summary>Owns the bars and items of a form and puts the bars on it.</summary>
    public class BarManager : Component, ISupportInitialize
    {
        readonly Bars bars;
        readonly BarItems items;
        readonly BarDockControls dockControls = new BarDockControls();
        Control form;
        int initCount;
        public event ItemClickEventHandler ItemClick;
        public event ItemClickEventHandler ItemPress;

        public BarManager() { bars = new Bars(this); items = new BarItems(this); MaxItemId = 1; }
        public BarManager(IContainer container) : this() { container?.Add(this); }
        public Bars Bars { get { return bars; } }
        public BarItems Items { get { return items; } }
        public BarDockControls DockControls { get { return dockControls; } }
        public RepositoryItemCollection RepositoryItems { get; } = new RepositoryItemCollection();
        public object Images { get; set; }
        public object LargeImages { get; set; }
        public Bar MainMenu { get; set; }
        public Bar StatusBar { get; set; }
        public int MaxItemId { get; set; }
        /// <summary>
        /// These switches are only stored. There is no customization window or toolbars popup here
        /// for them to govern.
        /// </summary>
        public bool AllowCustomization { get; set; } = true;
        public bool AllowQuickCustomization { get; set; } = true;
        public bool AllowShowToolbarsPopup { get; set; } = true;
        public bool AllowMoveBarOnToolbar { get; set; } = true;
        public object Controller { get; set; }
        public Control Form
        {
            get { return form; }
            set { form = value; if (initCount == 0) Arrange(); }
        }
        public bool IsLoading { get { return initCount > 0; } }
        internal void RaiseItemClick(ItemClickEventArgs e) { ItemClick?.Invoke(this, e); ItemPress?.Invoke(this, e); }
        /// <summary>
        /// Both methods do nothing here. DevExpress closes the manager's open menus and its
        /// toolbars popup.
        /// </summary>
        public void CloseMenus() { }
        public void HideToolBarsPopup() { }
        public void ForceInitialize() { Arrange(false); }
        public void BeginUpdate() { initCount++; }
        public void EndUpdate() { if (initCount > 0) initCount--; if (initCount == 0) Arrange(); }
        public void BeginInit() { initCount++; }
        public void EndInit() { if (initCount > 0) initCount--; if (initCount == 0) Arrange(); }

        BarDockControl DockFor(BarDockStyle style)
        {
            var want = style == BarDockStyle.Bottom ? DockStyle.Bottom : style == BarDockStyle.Left ? DockStyle.Left : style == BarDockStyle.Right ? DockStyle.Right : DockStyle.Top;
            var d = dockControls.FirstOrDefault(x => x.Dock == want);
            if (d == null && form != null)
            {
                d = new BarDockControl { Dock = want, Manager = this };
                dockControls.Add(d);
                form.Controls.Add(d);
            }
            return d;
        }

        /// <summary>Puts each bar's strip into the dock control of its edge; a bar already there is built anew unless rebuild is false.</summary>
        void Arrange(bool rebuild = true)
        {
            if (form == null) return;
            foreach (var bar in bars)
            {
                // DockCol, DockRow, FloatLocation and OptionsBar are not read. Each bar takes a
                // whole row of its edge in list order, and a left or right bar stays a horizontal
                // strip. A floating (None) or Standalone bar is not shown at all, whereas
                // DevExpress places, floats or hosts bars as set.
                var style = bar == StatusBar ? BarDockStyle.Bottom : bar.DockStyle;
                if (style == BarDockStyle.None || style == BarDockStyle.Standalone) continue;
                var dock = DockFor(style);
                var c = bar.Control;
                if (c.Parent != dock) { c.Dock = DockStyle.Top; dock.Controls.Add(c); c.BringToFront(); }
                else if (rebuild) bar.Rebuild();
                dock.Arrange();
            }
            foreach (var d in dockControls) d.Arrange();
        }

        internal static void FillItems(ToolStripItemCollection target, IEnumerable<BarItemLink> links, bool inMenu)
        {
            foreach (var link in links)
            {
                if (link.Item == null) continue;
                if (link.BeginGroup && target.Count > 0) target.Add(new ToolStripSeparator());
                target.Add(link.Item.MakeView(link, inMenu));
            }
        }
    }

    /// <summary>A context menu of bar items.</summary>
    [DesignTimeVisible(true)]
    public class PopupMenu : Component, ISupportInitialize
    {
        readonly LinksInfo linksPersistInfo;
        readonly BarItemLinkCollection itemLinks = new BarItemLinkCollection();
        ContextMenuStrip menu;
        public event EventHandler Popup;
        public event EventHandler CloseUp;
        public event CancelEventHandler BeforePopup;
        public PopupMenu() { linksPersistInfo = new LinksInfo(itemLinks); }
        public PopupMenu(IContainer container) : this() { container?.Add(this); }
        public PopupMenu(BarManager manager) : this() { Manager = manager; }
        public BarManager Manager { get; set; }
        public string Name { get; set; }
        public LinksInfo LinksPersistInfo { get { return linksPersistInfo; } }
        public BarItemLinkCollection ItemLinks { get { return itemLinks; } }
        public bool Visible { get { return menu != null && menu.Visible; } }
        public BarItemLink AddItem(BarItem item)
        {
            if (Manager != null && item.Manager == null) Manager.Items.Add(item);
            return itemLinks.Add(item);
        }
        public void AddItems(BarItem[] items) { foreach (var i in items) AddItem(i); }
        /// <summary>Shows the menu at the mouse (the caller passes where it was clicked).</summary>
        public void ShowPopup(Point point)
        {
            var e = new CancelEventArgs();
            BeforePopup?.Invoke(this, e);
            if (e.Cancel) return;
            HidePopup();
            menu = new ContextMenuStrip();
            BarManager.FillItems(menu.Items, itemLinks, true);
            var m = menu;
            m.Closed += (s, a) => { CloseUp?.Invoke(this, EventArgs.Empty); };
            Popup?.Invoke(this, EventArgs.Empty);
            // point is not used, so the menu opens at the cursor. DevExpress opens it at the given
            // screen point.
            m.Show(Cursor.Position);
        }
        public void ShowPopup(BarManager manager, Point point) { Manager = manager; ShowPopup(point); }
        public void HidePopup() { if (menu != null) { menu.Close(); menu = null; } }
        public void BeginInit() { }
        public void EndInit() { }
        protected override void Dispose(bool disposing) { if (disposing) menu?.Dispose(); base.Dispose(disposing); }
    }
}

namespace DevExpress.XtraBars.Controls
{
    /// <summary>The control showing one bar: a strip inside.</summary>
    public class CustomBarControl : Control
    {
        ToolStrip strip;
        internal CustomBarControl(DevExpress.XtraBars.Bar bar) { Bar = bar; }
        public DevExpress.XtraBars.Bar Bar { get; private set; }
        internal ToolStrip Strip
        {
            get { return strip; }
            set { strip = value; strip.Dock = DockStyle.Fill; Controls.Add(strip); Height = strip.PreferredSize.Height; }
        }
        public override Size GetPreferredSize(Size proposedSize) { return strip == null ? Size.Empty : new Size(strip.PreferredSize.Width, strip.PreferredSize.Height); }
        /// <summary>Paints the bar now: its strip with the items, and the controls that items host.</summary>
        public new void Update() { Invalidate(true); foreach (Control c in Controls) Paint(c); base.Update(); }
        static void Paint(Control control) { control.Update(); foreach (Control c in control.Controls) Paint(c); }
    }
}

namespace DevExpress.XtraTabbedMdi
{
    /// <summary>Shows MDI children as pages; here the children keep their own windows.</summary>
    public class XtraMdiTabPage
    {
        internal XtraMdiTabPage(Form child) { MdiChild = child; }
        public Form MdiChild { get; private set; }
        public string Text { get { return MdiChild.Text; } set { MdiChild.Text = value; } }
        /// <summary>
        /// This is only stored. With no tab strip, the image is never drawn.
        /// </summary>
        public Image Image { get; set; }
    }

    public class XtraMdiTabPageCollection : IEnumerable<XtraMdiTabPage>
    {
        readonly XtraTabbedMdiManager owner;
        internal XtraMdiTabPageCollection(XtraTabbedMdiManager owner) { this.owner = owner; }
        internal List<XtraMdiTabPage> Pages
        {
            get
            {
                var list = new List<XtraMdiTabPage>();
                var parent = owner.MdiParent;
                if (parent != null) foreach (var f in parent.MdiChildren) list.Add(owner.PageOf(f));
                return list;
            }
        }
        public int Count { get { return Pages.Count; } }
        public XtraMdiTabPage this[int index] { get { return Pages[index]; } }
        public XtraMdiTabPage this[Form child] { get { return Pages.FirstOrDefault(p => p.MdiChild == child); } }
        public IEnumerator<XtraMdiTabPage> GetEnumerator() { return Pages.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class XtraTabbedMdiManager : Component
    {
        readonly Dictionary<Form, XtraMdiTabPage> pages = new Dictionary<Form, XtraMdiTabPage>();
        public XtraTabbedMdiManager() { Pages = new XtraMdiTabPageCollection(this); }
        public XtraTabbedMdiManager(IContainer container) : this() { container?.Add(this); }
        public Form MdiParent { get; set; }
        public XtraMdiTabPageCollection Pages { get; private set; }
        internal XtraMdiTabPage PageOf(Form f)
        {
            XtraMdiTabPage p;
            if (!pages.TryGetValue(f, out p)) { p = new XtraMdiTabPage(f); pages[f] = p; f.Disposed += (s, e) => pages.Remove(f); }
            return p;
        }
        public XtraMdiTabPage SelectedPage
        {
            get { var a = MdiParent?.ActiveMdiChild; return a == null ? null : PageOf(a); }
            set { value?.MdiChild.Activate(); }
        }
    }
}
