// Stands in for DevExpress WinForms (DevExpress.XtraEditors.Repository): the settings objects
// (Properties) of the editors; only the members this project calls, written from those callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;

namespace DevExpress.XtraEditors.Repository
{
    /// <summary>Settings and events of an editor; also used alone as a grid column's editor.</summary>
    public class RepositoryItem : Component, ISupportInitialize
    {
        BaseEdit ownerEdit;
        int initCount;
        bool readOnly, autoHeight = true;
        string nullText;
        readonly AppearanceObject appearance = new AppearanceObject();
        readonly FormatInfo displayFormat = new FormatInfo(), editFormat = new FormatInfo();

        public RepositoryItem() { }
        public virtual string EditorTypeName { get { return "BaseEdit"; } }
        [Browsable(false)] public BaseEdit OwnerEdit { get { return ownerEdit; } }
        internal void SetOwnerEdit(BaseEdit edit) { ownerEdit = edit; }
        public string Name { get; set; }
        public object Tag { get; set; }
        public bool AutoHeight { get { return autoHeight; } set { autoHeight = value; } }
        public bool ReadOnly { get { return readOnly; } set { readOnly = value; OnPropertiesChanged(); } }
        public bool AllowFocused { get; set; } = true;
        public string NullText { get { return nullText; } set { nullText = value; OnPropertiesChanged(); } }
        public DefaultBoolean AllowNullInput { get; set; } = DefaultBoolean.Default;
        public AppearanceObject Appearance { get { return appearance; } }
        public AppearanceObject AppearanceFocused { get; } = new AppearanceObject();
        public FormatInfo DisplayFormat { get { return displayFormat; } }
        public FormatInfo EditFormat { get { return editFormat; } }
        public EditValueChangedFiringMode EditValueChangedFiringMode { get; set; }
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        public BorderStyles BorderStyle { get; set; }
        public bool IsLoading { get { return initCount > 0; } }

        public event EventHandler EditValueChanged;
        public event ChangingEventHandler EditValueChanging;
        public event KeyEventHandler KeyDown;
        public event KeyEventHandler KeyUp;
        public event KeyPressEventHandler KeyPress;
        public event EventHandler Enter;
        public event EventHandler Leave;
        public event EventHandler Click;
        public event EventHandler DoubleClick;
        public event EventHandler PropertiesChanged;

        internal void RaiseKeyDown(object sender, KeyEventArgs e) { KeyDown?.Invoke(sender, e); }
        internal void RaiseKeyUp(object sender, KeyEventArgs e) { KeyUp?.Invoke(sender, e); }
        internal void RaiseKeyPress(object sender, KeyPressEventArgs e) { KeyPress?.Invoke(sender, e); }
        internal void RaiseEnter(object sender, EventArgs e) { Enter?.Invoke(sender, e); }
        internal void RaiseLeave(object sender, EventArgs e) { Leave?.Invoke(sender, e); }
        internal void RaiseClick(object sender, EventArgs e) { Click?.Invoke(sender, e); }
        internal void RaiseDoubleClick(object sender, EventArgs e) { DoubleClick?.Invoke(sender, e); }
        internal void RaiseEditValueChanging(ChangingEventArgs e) { EditValueChanging?.Invoke(ownerEdit ?? (object)this, e); }
        public void RaiseEditValueChanged(EventArgs e) { RaiseEditValueChangedCore(e); }
        protected virtual void RaiseEditValueChangedCore(EventArgs e) { EditValueChanged?.Invoke(ownerEdit ?? (object)this, e); }

        /// <summary>Re-applies the settings to the owning editor.</summary>
        protected internal virtual void OnPropertiesChanged()
        {
            if (initCount > 0) return;
            PropertiesChanged?.Invoke(this, EventArgs.Empty);
            ownerEdit?.OnPropertiesChanged();
        }
        protected virtual void OnContainerLoaded() { }
        protected virtual void OnLoaded() { }
        public virtual void BeginInit() { initCount++; }
        public virtual void EndInit()
        {
            if (initCount > 0) initCount--;
            if (initCount == 0) { OnLoaded(); OnPropertiesChanged(); }
        }
        /// <summary>Joins this item to the control or grid column that uses it.</summary>
        public virtual void Connect(object connector) { }
        /// <summary>
        /// Assign has an empty body in this stub, so nothing is copied from the given item; in
        /// DevExpress, Assign copies the given repository item's settings into this one.
        /// </summary>
        public virtual void Assign(RepositoryItem item) { }
        /// <summary>The editor that EditorTypeName names: a registered one, else the suite's own.</summary>
        public virtual BaseEdit CreateEditor()
        {
            var info = DevExpress.XtraEditors.Registrator.EditorRegistrationInfo.Default.Editors[EditorTypeName];
            if (info != null) return info.CreateEditor();
            var type = typeof(BaseEdit).Assembly.GetType("DevExpress.XtraEditors." + EditorTypeName);
            return type != null && typeof(BaseEdit).IsAssignableFrom(type) ? (BaseEdit)Activator.CreateInstance(type) : new TextEdit();
        }
        public virtual string GetDisplayText(object editValue)
        {
            if (editValue == null || editValue == DBNull.Value) return nullText ?? string.Empty;
            return displayFormat.GetDisplayText(editValue);
        }
        internal string GetEditText(object editValue)
        {
            if (editValue == null || editValue == DBNull.Value) return string.Empty;
            return editFormat.GetDisplayText(editValue);
        }
    }

    public class MaskProperties
    {
        public string EditMask { get; set; }
        public Mask.MaskType MaskType { get; set; }
    }

    public class RepositoryItemTextEdit : RepositoryItem
    {
        char passwordChar; int maxLength; bool useSystemPasswordChar; CharacterCasing casing;
        public override string EditorTypeName { get { return "TextEdit"; } }
        public char PasswordChar { get { return passwordChar; } set { passwordChar = value; OnPropertiesChanged(); } }
        public bool UseSystemPasswordChar { get { return useSystemPasswordChar; } set { useSystemPasswordChar = value; OnPropertiesChanged(); } }
        public int MaxLength { get { return maxLength; } set { maxLength = value; OnPropertiesChanged(); } }
        public CharacterCasing CharacterCasing { get { return casing; } set { casing = value; OnPropertiesChanged(); } }
        public string NullValuePrompt { get; set; }
        public MaskProperties Mask { get; } = new MaskProperties();
        public bool ValidateOnEnterKey { get; set; }
    }

    public class RepositoryItemMemoEdit : RepositoryItemTextEdit
    {
        bool wordWrap = true;
        public override string EditorTypeName { get { return "MemoEdit"; } }
        public bool WordWrap { get { return wordWrap; } set { wordWrap = value; OnPropertiesChanged(); } }
        public int LinesCount { get; set; }
        public ScrollBars ScrollBars { get; set; }
    }

    public class RepositoryItemButtonEdit : RepositoryItemTextEdit
    {
        readonly EditorButtonCollection buttons = new EditorButtonCollection();
        TextEditStyles textEditStyle;
        public RepositoryItemButtonEdit() { buttons.Changed = OnPropertiesChanged; }
        public override string EditorTypeName { get { return "ButtonEdit"; } }
        public EditorButtonCollection Buttons { get { return buttons; } }
        public TextEditStyles TextEditStyle { get { return textEditStyle; } set { textEditStyle = value; OnPropertiesChanged(); } }
        public event ButtonPressedEventHandler ButtonClick;
        public event ButtonPressedEventHandler ButtonPressed;
        /// <summary>
        /// Both ButtonPressed and ButtonClick are raised in one call here, ButtonPressed first. In
        /// DevExpress they are separate moments: ButtonPressed fires when an editor button is
        /// pressed down, and ButtonClick fires when it is clicked.
        /// </summary>
        internal void RaiseButtonClick(object sender, ButtonPressedEventArgs e) { ButtonPressed?.Invoke(sender, e); ButtonClick?.Invoke(sender, e); }
    }

    public class RepositoryItemHyperLinkEdit : RepositoryItemButtonEdit
    {
        public override string EditorTypeName { get { return "HyperLinkEdit"; } }
        public bool SingleClick { get; set; }
        public string Caption { get; set; }
        public event OpenLinkEventHandler OpenLink;
        internal void RaiseOpenLink(object sender, OpenLinkEventArgs e) { OpenLink?.Invoke(sender, e); }
    }

    public class RepositoryItemPopupBase : RepositoryItemButtonEdit
    {
        public RepositoryItemPopupBase() { }
        public override string EditorTypeName { get { return "PopupBaseEdit"; } }
        public Size PopupFormMinSize { get; set; }
        public event EventHandler Popup;
        public event CloseUpEventHandler CloseUp;
        public event ClosedEventHandler Closed;
        public event CancelEventHandler QueryPopUp;
        internal void RaisePopup(object sender, EventArgs e) { Popup?.Invoke(sender, e); }
        internal void RaiseCloseUp(object sender, CloseUpEventArgs e) { CloseUp?.Invoke(sender, e); }
        internal void RaiseClosed(object sender, ClosedEventArgs e) { Closed?.Invoke(sender, e); }
        internal void RaiseQueryPopUp(object sender, CancelEventArgs e) { QueryPopUp?.Invoke(sender, e); }
    }

    public class RepositoryItemPopupContainerEdit : RepositoryItemPopupBase
    {
        public RepositoryItemPopupContainerEdit() { Buttons.Add(new EditorButton(ButtonPredefines.Combo)); }
        public override string EditorTypeName { get { return "PopupContainerEdit"; } }
        public PopupContainerControl PopupControl { get; set; }
    }

    public class RepositoryItemComboBox : RepositoryItemPopupBase
    {
        readonly ComboBoxItemCollection items;
        public RepositoryItemComboBox() : this(new ComboBoxItemCollection()) { }
        internal RepositoryItemComboBox(ComboBoxItemCollection items) { this.items = items; items.Changed = () => (OwnerEdit as ComboBoxEdit)?.SyncItems(); }
        public override string EditorTypeName { get { return "ComboBoxEdit"; } }
        public ComboBoxItemCollection Items { get { return items; } }
        public int DropDownRows { get; set; } = 7;
        public bool Sorted { get; set; }
        public bool ImmediatePopup { get; set; }
        public bool AutoComplete { get; set; } = true;
        public event EventHandler SelectedIndexChanged;
        public event EventHandler SelectedValueChanged;
        internal void RaiseSelectedIndexChanged(object sender, EventArgs e) { SelectedIndexChanged?.Invoke(sender, e); SelectedValueChanged?.Invoke(sender, e); }
    }

    public class RepositoryItemImageComboBox : RepositoryItemComboBox
    {
        public RepositoryItemImageComboBox() : base(new ImageComboBoxItemCollection()) { }
        public override string EditorTypeName { get { return "ImageComboBoxEdit"; } }
        public new ImageComboBoxItemCollection Items { get { return (ImageComboBoxItemCollection)base.Items; } }
        public object SmallImages { get; set; }
        public object LargeImages { get; set; }
        public HorzAlignment GlyphAlignment { get; set; }
        public override string GetDisplayText(object editValue)
        {
            var i = Items.GetItem(editValue);
            return i != null ? i.Description : base.GetDisplayText(editValue);
        }
    }

    public class RepositoryItemFontEdit : RepositoryItemComboBox
    {
        public RepositoryItemFontEdit()
        {
            Items.BeginUpdate();
            try { foreach (var f in FontFamily.Families) Items.Add(f.Name); } catch (Exception) { }
            Items.EndUpdate();
        }
        public override string EditorTypeName { get { return "FontEdit"; } }
    }

    public class RepositoryItemColorEdit : RepositoryItemPopupBase
    {
        public override string EditorTypeName { get { return "ColorEdit"; } }
        public override string GetDisplayText(object editValue)
        {
            return editValue is Color c ? c.Name : base.GetDisplayText(editValue);
        }
    }

    public class RepositoryItemDateEdit : RepositoryItemPopupBase
    {
        public RepositoryItemDateEdit() { DisplayFormat.FormatType = FormatType.DateTime; DisplayFormat.FormatString = "d"; EditFormat.FormatType = FormatType.DateTime; EditFormat.FormatString = "d"; }
        public override string EditorTypeName { get { return "DateEdit"; } }
        public string EditMask { get { return Mask.EditMask; } set { Mask.EditMask = value; } }
        public DateTime MinValue { get; set; }
        public DateTime MaxValue { get; set; }
    }

    public class RepositoryItemSpinEdit : RepositoryItemButtonEdit
    {
        public override string EditorTypeName { get { return "SpinEdit"; } }
        public decimal Increment { get; set; } = 1;
        public bool IsFloatValue { get; set; } = true;
        public decimal MaxValue { get; set; }
        public decimal MinValue { get; set; }
    }

    public class RepositoryItemLookUpEditBase : RepositoryItemPopupBase
    {
        object dataSource; string displayMember, valueMember;
        public RepositoryItemLookUpEditBase() { }
        public object DataSource
        {
            get { return dataSource; }
            set
            {
                if (dataSource is IBindingList ob) ob.ListChanged -= OnSourceChanged;
                dataSource = value;
                if (DevExpress.Data.BaseGridController.ResolveList(value, null) is IBindingList nb) { nb.ListChanged -= OnSourceChanged; nb.ListChanged += OnSourceChanged; }
                (OwnerEdit as LookUpEditBase)?.SyncSource();
            }
        }
        void OnSourceChanged(object sender, ListChangedEventArgs e)
        {
            var o = OwnerEdit as LookUpEditBase;
            if (o != null && !o.IsDisposed && (e.ListChangedType == ListChangedType.Reset || e.ListChangedType == ListChangedType.ItemAdded || e.ListChangedType == ListChangedType.ItemDeleted)) o.SyncSource();
        }
        public string DisplayMember { get { return displayMember; } set { displayMember = value; (OwnerEdit as LookUpEditBase)?.SyncSource(); } }
        public string ValueMember { get { return valueMember; } set { valueMember = value; (OwnerEdit as LookUpEditBase)?.SyncSource(); } }
        public int DropDownRows { get; set; } = 7;
        public int PopupWidth { get; set; }
        public bool ImmediatePopup { get; set; }
        /// <summary>The display text of a value: the DisplayMember of the row whose ValueMember equals it.</summary>
        public override string GetDisplayText(object editValue)
        {
            var list = DevExpress.Data.BaseGridController.ResolveList(dataSource, null);
            if (list != null && editValue != null && editValue != DBNull.Value && !string.IsNullOrEmpty(valueMember))
                foreach (var r in list)
                {
                    var v = LookUpEditBase.FieldOf(r, valueMember);
                    if (Equals(v, editValue) || (v != null && v.ToString() == editValue.ToString()))
                        return Convert.ToString(LookUpEditBase.FieldOf(r, displayMember ?? valueMember));
                }
            return base.GetDisplayText(editValue);
        }
    }

    public class RepositoryItemLookUpEdit : RepositoryItemLookUpEditBase
    {
        public RepositoryItemLookUpEdit() { Buttons.Add(new EditorButton(ButtonPredefines.Combo)); }
        public override string EditorTypeName { get { return "LookUpEdit"; } }
        public LookUpColumnInfoCollection Columns { get; } = new LookUpColumnInfoCollection();
        public bool ShowHeader { get; set; } = true;
        public bool ShowFooter { get; set; }
        public DevExpress.XtraEditors.Controls.BestFitMode BestFitMode { get; set; }
        public SearchMode SearchMode { get; set; }
    }

    public class RepositoryItemGridLookUpEdit : RepositoryItemLookUpEditBase
    {
        public RepositoryItemGridLookUpEdit() { Buttons.Add(new EditorButton(ButtonPredefines.Combo)); }
        public override string EditorTypeName { get { return "GridLookUpEdit"; } }
        /// <summary>The drop-down's grid view; like DevExpress's, a plain GridView until one is given.</summary>
        public DevExpress.XtraGrid.Views.Grid.GridView View { get; set; } = new DevExpress.XtraGrid.Views.Grid.GridView();
        public RepositoryItemCollection RepositoryItems { get; } = new RepositoryItemCollection();
    }

    public class RepositoryItemCheckEdit : RepositoryItem
    {
        string caption;
        public override string EditorTypeName { get { return "CheckEdit"; } }
        public string Caption { get { return caption; } set { caption = value; OnPropertiesChanged(); } }
        public bool AutoWidth { get; set; }
        public object ValueChecked { get; set; } = true;
        public object ValueUnchecked { get; set; } = false;
        public object ValueGrayed { get; set; }
        public StyleIndeterminate NullStyle { get; set; } = StyleIndeterminate.Grayed;
        public HorzAlignment GlyphAlignment { get; set; }
        public event EventHandler CheckedChanged;
        public event QueryCheckStateByValueEventHandler QueryCheckStateByValue;
        internal void RaiseCheckedChanged(object sender, EventArgs e) { CheckedChanged?.Invoke(sender, e); }
    }

    public class RepositoryItemCheckedComboBoxEdit : RepositoryItemPopupContainerEdit
    {
        public override string EditorTypeName { get { return "CheckedComboBoxEdit"; } }
        public string SeparatorChar { get; set; } = ",";
    }

    public class RepositoryItemRadioGroup : RepositoryItem
    {
        readonly RadioGroupItemCollection items = new RadioGroupItemCollection();
        int columns;
        public RepositoryItemRadioGroup() { items.Changed = OnPropertiesChanged; }
        public override string EditorTypeName { get { return "RadioGroup"; } }
        public RadioGroupItemCollection Items { get { return items; } }
        public int Columns { get { return columns; } set { columns = value; OnPropertiesChanged(); } }
        public override string GetDisplayText(object editValue)
        {
            foreach (var i in items) if (Equals(i.Value, editValue)) return i.Description;
            return base.GetDisplayText(editValue);
        }
    }

    public class RepositoryItemPictureEdit : RepositoryItem
    {
        public override string EditorTypeName { get { return "PictureEdit"; } }
        public bool ShowMenu { get; set; } = true;
        public PictureSizeMode SizeMode { get; set; }
    }

    public class RepositoryItemTrackBar : RepositoryItem
    {
        int maximum = 10, minimum, largeChange = 5, smallChange = 1, tickFrequency = 1;
        public override string EditorTypeName { get { return "TrackBarControl"; } }
        public int Maximum { get { return maximum; } set { maximum = value; OnPropertiesChanged(); } }
        public int Minimum { get { return minimum; } set { minimum = value; OnPropertiesChanged(); } }
        public int LargeChange { get { return largeChange; } set { largeChange = value; OnPropertiesChanged(); } }
        public int SmallChange { get { return smallChange; } set { smallChange = value; OnPropertiesChanged(); } }
        public int TickFrequency { get { return tickFrequency; } set { tickFrequency = value; OnPropertiesChanged(); } }
        public TickStyle TickStyle { get; set; }
        public Orientation Orientation { get; set; }
    }

    public class RepositoryItemProgressBar : RepositoryItem
    {
        int maximum = 100, minimum;
        public override string EditorTypeName { get { return "ProgressBarControl"; } }
        public int Maximum { get { return maximum; } set { maximum = value; OnPropertiesChanged(); } }
        public int Minimum { get { return minimum; } set { minimum = value; OnPropertiesChanged(); } }
        public int Step { get; set; } = 10;
    }

    public class RepositoryItemMarqueeProgressBar : RepositoryItemProgressBar { }

    public enum PictureSizeMode { Clip, Stretch, Zoom, Squeeze }

    /// <summary>A control's or grid's set of repository items.</summary>
    public class RepositoryItemCollection : CollectionBase
    {
        public RepositoryItem this[int index] { get { return (RepositoryItem)List[index]; } }
        public RepositoryItem this[string name] { get { foreach (RepositoryItem i in List) if (i.Name == name) return i; return null; } }
        public int Add(RepositoryItem item) { return List.Contains(item) ? List.IndexOf(item) : List.Add(item); }
        public RepositoryItem Add(string editorName)
        {
            var info = DevExpress.XtraEditors.Registrator.EditorRegistrationInfo.Default.Editors[editorName];
            var item = info != null ? info.CreateRepositoryItem() : new RepositoryItemTextEdit();
            Add(item);
            return item;
        }
        public void AddRange(RepositoryItem[] items) { foreach (var i in items) Add(i); }
        public void Remove(RepositoryItem item) { List.Remove(item); }
        public bool Contains(RepositoryItem item) { return List.Contains(item); }
    }

    public class PersistentRepository : Component
    {
        public PersistentRepository() { }
        public PersistentRepository(IContainer container) { container?.Add(this); }
        public RepositoryItemCollection Items { get; } = new RepositoryItemCollection();
    }
}

namespace DevExpress.XtraEditors.Mask
{
    public enum MaskType { None, DateTime, DateTimeAdvancingCaret, Numeric, RegEx, Regular, Simple, Custom }
}

namespace DevExpress.XtraEditors.Controls
{
    public enum BestFitMode { None, BestFit, BestFitResizePopup }
    public enum SearchMode { OnlyInPopup, AutoComplete, AutoFilter, AutoSearch }
}
