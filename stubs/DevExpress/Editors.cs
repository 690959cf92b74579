// Stands in for DevExpress WinForms (DevExpress.XtraEditors and its Controls, Repository,
// Registrator, ViewInfo and Drawing namespaces): only the types and members this project calls,
// written from those callers. Editors host a plain WinForms control.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Registrator;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>
    /// Imitates DevExpress WinForms editors and containers by wrapping ordinary WinForms controls:
    /// each BaseEdit hosts one inner control and keeps its value in EditValue. The repository item
    /// carries the settings and the events. Input in the inner control reaches EditValue through
    /// SetValueFromUser, and UpdateDisplay writes EditValue back into the control. The shared
    /// syncing flag stops each direction from starting the other. Popup editors raise the
    /// DevExpress popup events around a WinForms drop-down, a dialog or, in the base class, no
    /// window at all.
    /// </summary>
    public enum LabelAutoSizeMode { Default, None, Horizontal, Vertical }
    public enum ImageLocation { Default, TopCenter, TopLeft, TopRight, MiddleCenter, MiddleLeft, MiddleRight, BottomCenter, BottomLeft, BottomRight }
    public enum SplitFixedPanel { None, Panel1, Panel2 }
    public enum SplitPanelVisibility { Both, Panel1, Panel2 }
    public enum NavigatorButtonType { Custom, First, PrevPage, Prev, Next, NextPage, Last, Append, Remove, Edit, EndEdit, CancelEdit }
    public enum NavigatorButtonsTextLocation { None, Begin, Center, End }

    public class XtraForm : Form
    {
        readonly UserLookAndFeel lookAndFeel = new UserLookAndFeel();
        public XtraForm() { }
        [Browsable(false)] public UserLookAndFeel LookAndFeel { get { return lookAndFeel; } }
        public Image Glyph { get; set; }
        /// <summary>
        /// Activated again after a message box or dialog, an MDI parent under Mono first clears the active control of each
        /// container between its active child and the control that had the focus, then focuses the child's own active
        /// control: a SplitContainer then keeps the focus. The parent gives it back to the control that had it.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            Control focused = m.Msg == 0x0006 /* WM_ACTIVATE */ && m.WParam != IntPtr.Zero && IsMdiContainer ? ActiveMdiChild : null;
            while (focused is ContainerControl c && c.ActiveControl != null) focused = c.ActiveControl;
            base.WndProc(ref m);
            if (focused != null && !focused.Focused && focused.FindForm() == ActiveMdiChild) focused.Focus();
        }
    }

    public class XtraUserControl : UserControl
    {
        readonly UserLookAndFeel lookAndFeel = new UserLookAndFeel();
        public XtraUserControl() { }
        public UserLookAndFeel LookAndFeel { get { return lookAndFeel; } }
    }

    public class XtraMessageBoxForm : XtraForm
    {
        public XtraMessageBoxForm() { }
    }

    /// <summary>
    /// Every overload forwards to the plain WinForms MessageBox, so no skinned DevExpress message
    /// form appears and XtraMessageBoxForm is never shown by these calls.
    /// </summary>
    public static class XtraMessageBox
    {
        public static DialogResult Show(string text) { return MessageBox.Show(text); }
        public static DialogResult Show(string text, string caption) { return MessageBox.Show(text, caption); }
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons) { return MessageBox.Show(text, caption, buttons); }
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) { return MessageBox.Show(text, caption, buttons, icon); }
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton defaultButton) { return MessageBox.Show(text, caption, buttons, icon, defaultButton); }
        public static DialogResult Show(IWin32Window owner, string text) { return MessageBox.Show(owner, text); }
        public static DialogResult Show(IWin32Window owner, string text, string caption) { return MessageBox.Show(owner, text, caption); }
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons) { return MessageBox.Show(owner, text, caption, buttons); }
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) { return MessageBox.Show(owner, text, caption, buttons, icon); }
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton defaultButton) { return MessageBox.Show(owner, text, caption, buttons, icon, defaultButton); }
    }

    public class LabelControl : Label
    {
        readonly AppearanceObject appearance = new AppearanceObject();
        LabelAutoSizeMode autoSizeMode;
        public LabelControl() { appearance.Bind(this); AutoSize = true; }
        public AppearanceObject Appearance { get { return appearance; } }
        public new LabelAutoSizeMode AutoSizeMode
        {
            get { return autoSizeMode; }
            set { autoSizeMode = value; AutoSize = value == LabelAutoSizeMode.Default || value == LabelAutoSizeMode.Horizontal; }
        }
        /// <summary>
        /// The border style is only stored and no border is drawn from it, unlike the DevExpress
        /// label, which paints the chosen border.
        /// </summary>
        public BorderStyles BorderStyle { get; set; }
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            // The height is measured again only when the text changes. A later change of width or
            // font keeps the old height, unlike DevExpress, which keeps a vertically sized label
            // fitted to its text as it is resized.
            if (autoSizeMode == LabelAutoSizeMode.Vertical && Width > 0)
            {
                var sz = TextRenderer.MeasureText(Text ?? "", Font, new Size(Width, int.MaxValue), TextFormatFlags.WordBreak);
                Height = Math.Max(sz.Height, Font.Height);
            }
        }
    }

    public class SimpleButton : Button
    {
        readonly AppearanceObject appearance = new AppearanceObject();
        readonly ToolTip tip = new ToolTip();
        string toolTip;
        public SimpleButton() { appearance.Bind(this); UseVisualStyleBackColor = true; }
        public AppearanceObject Appearance { get { return appearance; } }
        /// <summary>
        /// Only stored: the button keeps the WinForms look, unlike DevExpress, where this value
        /// selects the button's border style.
        /// </summary>
        public BorderStyles ButtonStyle { get; set; }
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        /// <summary>
        /// Only stored and never shown, unlike DevExpress, which shows the super tooltip when the
        /// pointer rests on the button.
        /// </summary>
        public SuperToolTip SuperTip { get; set; }
        /// <summary>
        /// Only stored: the image keeps the default WinForms placement, unlike DevExpress, where
        /// this value sets where the image sits relative to the caption.
        /// </summary>
        public new ImageLocation ImageLocation { get; set; }
        public bool AllowFocus { get { return GetStyle(ControlStyles.Selectable); } set { SetStyle(ControlStyles.Selectable, value); } }
        public string ToolTip { get { return toolTip; } set { toolTip = value; tip.SetToolTip(this, value); } }
        public string ToolTipTitle { get { return tip.ToolTipTitle; } set { tip.ToolTipTitle = value; } }
        object imageList; int imageIndex = -1;
        /// <summary>An ImageCollection or ImageList; the image at ImageIndex is shown (none when out of range).</summary>
        public new object ImageList { get { return imageList; } set { imageList = value; ResolveImage(); } }
        public new int ImageIndex { get { return imageIndex; } set { imageIndex = value; ResolveImage(); } }
        void ResolveImage() { var img = ImageCollectionHelper.GetImage(imageList, imageIndex); if (img != null) Image = img; }
        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); ResolveImage(); }
        protected override void Dispose(bool disposing) { if (disposing) tip.Dispose(); base.Dispose(disposing); }
    }

    /// <summary>The arrow part on the right opens DropDownControl; the rest of the button raises Click.</summary>
    public class DropDownButton : SimpleButton
    {
        const int ArrowWidth = 16;
        bool onArrow;
        public object DropDownControl { get; set; }
        Rectangle ArrowBounds { get { return new Rectangle(Width - ArrowWidth, 0, ArrowWidth, Height); } }
        protected override void OnMouseDown(MouseEventArgs e) { onArrow = e.Button == MouseButtons.Left && ArrowBounds.Contains(e.Location); base.OnMouseDown(e); }
        protected override void OnClick(EventArgs e)
        {
            if (!onArrow) { base.OnClick(e); return; }
            onArrow = false;
            if (DropDownControl is DevExpress.XtraBars.PopupMenu pm) pm.ShowPopup(PointToScreen(new Point(0, Height)));
            else if (DropDownControl is ContextMenuStrip cms) cms.Show(this, new Point(0, Height));
        }
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var r = ArrowBounds;
            e.Graphics.DrawLine(SystemPens.ControlDark, r.Left, r.Top + 3, r.Left, r.Bottom - 4);
            int x = r.Left + r.Width / 2, y = r.Top + r.Height / 2 - 1;
            e.Graphics.FillPolygon(SystemBrushes.ControlText, new[] { new Point(x - 4, y - 2), new Point(x + 4, y - 2), new Point(x, y + 2) });
        }
    }

    public class CheckButton : SimpleButton
    {
        bool isChecked;
        public event EventHandler CheckedChanged;
        public bool Checked
        {
            get { return isChecked; }
            set
            {
                if (isChecked == value) return;
                isChecked = value;
                FlatStyle = value ? FlatStyle.Flat : FlatStyle.Standard;
                if (value && GroupIndex >= 0 && Parent != null)
                    foreach (Control c in Parent.Controls)
                        if (c != this && c is CheckButton cb && cb.GroupIndex == GroupIndex) cb.Checked = false;
                CheckedChanged?.Invoke(this, EventArgs.Empty);
            }
        }
        public int GroupIndex { get; set; } = -1;
        protected override void OnClick(EventArgs e) { Checked = !Checked; base.OnClick(e); }
    }

    public class PanelControl : Panel, ISupportInitialize
    {
        readonly AppearanceObject appearance = new AppearanceObject();
        BorderStyles borderStyle = BorderStyles.Default;
        public PanelControl() { appearance.Bind(this); base.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle; }
        public AppearanceObject Appearance { get { return appearance; } }
        public new BorderStyles BorderStyle
        {
            get { return borderStyle; }
            set { borderStyle = value; base.BorderStyle = value == BorderStyles.NoBorder ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.FixedSingle; }
        }
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class GroupControl : GroupBox, ISupportInitialize
    {
        readonly AppearanceObject appearance = new AppearanceObject();
        public GroupControl() { appearance.Bind(this); }
        public AppearanceObject Appearance { get { return appearance; } }
        /// <summary>
        /// Only stored: the GroupBox still draws its Text, unlike DevExpress, which hides the
        /// caption bar when this is false.
        /// </summary>
        public bool ShowCaption { get; set; } = true;
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class SplitterControl : Splitter { }

    /// <summary>Two panels with a movable splitter (a SplitContainer).</summary>
    public class SplitContainerControl : SplitContainer, ISupportInitialize
    {
        readonly AppearanceObject appearance = new AppearanceObject();
        SplitFixedPanel fixedPanel;
        SplitPanelVisibility visibility;
        int pendingPosition = -1;
        public event EventHandler SplitterPositionChanged;
        public SplitContainerControl() { appearance.Bind(this); SplitterMoved += (s, e) => SplitterPositionChanged?.Invoke(this, EventArgs.Empty); }
        public AppearanceObject Appearance { get { return appearance; } }
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        /// <summary>True: the panels stand side by side.</summary>
        public bool Horizontal { get { return Orientation == Orientation.Vertical; } set { Orientation = value ? Orientation.Vertical : Orientation.Horizontal; } }
        public new SplitFixedPanel FixedPanel
        {
            get { return fixedPanel; }
            set { fixedPanel = value; base.FixedPanel = value == SplitFixedPanel.Panel1 ? System.Windows.Forms.FixedPanel.Panel1 : value == SplitFixedPanel.Panel2 ? System.Windows.Forms.FixedPanel.Panel2 : System.Windows.Forms.FixedPanel.None; }
        }
        public SplitPanelVisibility PanelVisibility
        {
            get { return visibility; }
            set { visibility = value; Panel2Collapsed = value == SplitPanelVisibility.Panel1; Panel1Collapsed = value == SplitPanelVisibility.Panel2; }
        }
        public int SplitterPosition
        {
            get { return SplitterDistance; }
            set
            {
                int max = (Horizontal ? Width : Height) - Panel2MinSize - SplitterWidth;
                if (value < Panel1MinSize || value > max) { pendingPosition = value; return; }
                SplitterDistance = value;
            }
        }
        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            if (pendingPosition >= 0) { int p = pendingPosition; pendingPosition = -1; try { SplitterPosition = p; } catch (ArgumentException) { } }
        }
        public Rectangle SplitterBounds { get { return SplitterRectangle; } }
        SplitGroupPanel panel1, panel2;
        public new SplitGroupPanel Panel1 { get { return panel1 ?? (panel1 = new SplitGroupPanel(this, base.Panel1, true)); } }
        public new SplitGroupPanel Panel2 { get { return panel2 ?? (panel2 = new SplitGroupPanel(this, base.Panel2, false)); } }
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    /// <summary>One side of a SplitContainerControl; setting its width moves the splitter.</summary>
    public class SplitGroupPanel
    {
        readonly SplitContainerControl owner; readonly SplitterPanel panel; readonly bool first;
        internal SplitGroupPanel(SplitContainerControl owner, SplitterPanel panel, bool first) { this.owner = owner; this.panel = panel; this.first = first; }
        public Control.ControlCollection Controls { get { return panel.Controls; } }
        public string Text { get { return panel.Text; } set { panel.Text = value; } }
        public string Name { get { return panel.Name; } set { panel.Name = value; } }
        public int Height { get { return panel.Height; } }
        public int Width
        {
            get { return panel.Width; }
            set { owner.SplitterPosition = first ? value : (owner.Horizontal ? owner.Width : owner.Height) - value - owner.SplitterWidth; }
        }
        public void SuspendLayout() { panel.SuspendLayout(); }
        public void ResumeLayout(bool performLayout) { panel.ResumeLayout(performLayout); }
        public static implicit operator SplitterPanel(SplitGroupPanel p) { return p.panel; }
    }

    // ---------------------------------------------------------------- editors

    /// <summary>Base of the editors: a control hosting one WinForms control, with EditValue and Properties.</summary>
    [DefaultEvent("EditValueChanged")]
    public class BaseEdit : Control, ISupportInitialize
    {
        RepositoryItem properties;
        object editValue;
        object oldEditValue;
        Control inner;
        internal bool syncing;
        bool fromUser;
        readonly ToolTip tip = new ToolTip();
        string toolTip;

        public BaseEdit()
        {
            properties = CreateRepositoryItem();
            properties.SetOwnerEdit(this);
            inner = CreateInnerControl();
            if (inner != null)
            {
                inner.Dock = DockStyle.Fill;
                Controls.Add(inner);
                HookInner(inner);
            }
            Size = new Size(100, 20);
            properties.Appearance.Changed += (s, e) => OnPropertiesChanged();
        }

        protected virtual RepositoryItem CreateRepositoryItem()
        {
            var info = EditorRegistrationInfo.Default.Editors[EditorTypeName];
            RepositoryItem item = info != null ? info.CreateRepositoryItem() : null;
            return item ?? CreateDefaultRepositoryItem();
        }
        internal virtual RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItem(); }
        /// <summary>Makes this editor show and use a given repository item (a bar's or a grid column's).</summary>
        internal void UseProperties(RepositoryItem item)
        {
            if (item == null || item == properties) return;
            properties = item;
            item.SetOwnerEdit(this);
            OnPropertiesReplaced();
            OnPropertiesChanged();
            UpdateDisplay();
        }
        internal virtual void OnPropertiesReplaced() { }
        internal virtual Control CreateInnerControl() { return null; }
        internal Control Inner { get { return inner; } }

        void HookInner(Control c)
        {
            c.KeyDown += (s, e) => OnKeyDown(e);
            c.KeyUp += (s, e) => OnKeyUp(e);
            c.KeyPress += (s, e) => OnKeyPress(e);
            c.Click += (s, e) => OnClick(e);
            c.DoubleClick += (s, e) => OnDoubleClick(e);
            c.MouseDown += (s, e) => OnMouseDown(e);
            c.MouseUp += (s, e) => OnMouseUp(e);
            c.GotFocus += (s, e) => OnGotFocus(e);
            c.LostFocus += (s, e) => OnLostFocus(e);
        }

        public virtual string EditorTypeName { get { return "BaseEdit"; } }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public RepositoryItem Properties { get { return properties; } }

        public event EventHandler EditValueChanged { add { properties.EditValueChanged += value; } remove { properties.EditValueChanged -= value; } }
        public event ChangingEventHandler EditValueChanging { add { properties.EditValueChanging += value; } remove { properties.EditValueChanging -= value; } }

        [Bindable(true)]
        public virtual object EditValue
        {
            get { return editValue; }
            set
            {
                if (Equals(editValue, value)) return;
                var changing = new ChangingEventArgs(editValue, value);
                properties.RaiseEditValueChanging(changing);
                if (changing.Cancel) { UpdateDisplay(); return; }
                // Only the user's input modifies the editor: OldEditValue keeps the value it had
                // before; a value set in code (or by a binding) is the unmodified value.
                if (!fromUser) { oldEditValue = value; IsModified = false; }
                else if (!IsModified) { oldEditValue = editValue; IsModified = true; }
                editValue = value;
                UpdateDisplay();
                properties.RaiseEditValueChanged(EventArgs.Empty);
            }
        }
        public object OldEditValue { get { return oldEditValue; } }
        public bool IsModified { get; set; }

        /// <summary>Shows EditValue in the hosted control.</summary>
        internal virtual void UpdateDisplay() { }
        /// <summary>Takes a value the user typed into EditValue.</summary>
        internal void SetValueFromUser(object value)
        {
            if (syncing) return;
            syncing = true; fromUser = true;
            try { EditValue = value; } finally { syncing = false; fromUser = false; }
        }
        internal virtual void OnPropertiesChanged()
        {
            if (inner != null) properties.Appearance.ApplyTo(inner);
        }

        public override string Text
        {
            get { return properties.GetDisplayText(EditValue); }
            set { EditValue = value; }
        }
        public BindingManagerBase BindingManager
        {
            get
            {
                foreach (Binding b in DataBindings) if (b.BindingManagerBase != null) return b.BindingManagerBase;
                return null;
            }
        }
        public string ToolTip { get { return toolTip; } set { toolTip = value; tip.SetToolTip(this, value); if (inner != null) tip.SetToolTip(inner, value); } }
        public string ToolTipTitle { get { return tip.ToolTipTitle; } set { tip.ToolTipTitle = value; } }
        public SuperToolTip SuperTip { get; set; }
        public bool EnterMoveNextControl { get; set; }
        public bool AutoSizeInLayoutControl { get; set; }
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        /// <summary>
        /// Only stored; no menu manager supplies this editor's context menu, unlike DevExpress.
        /// </summary>
        public object MenuManager { get; set; }
        /// <summary>
        /// Only stored: the hosted control keeps its own border, for example the FixedSingle border
        /// given to a TextEdit's box, unlike DevExpress, which draws the chosen border style.
        /// </summary>
        public BorderStyles BorderStyle { get; set; }
        public virtual void SelectAll() { }
        /// <summary>
        /// Empty here, so the message and the key are dropped. In DevExpress this passes the key to
        /// the editor as if it had been typed.
        /// </summary>
        public void SendKey(object message, KeyEventArgs e) { }
        public virtual void Reset() { EditValue = null; }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            properties.RaiseKeyDown(this, e);
            if (!e.Handled && e.KeyCode == Keys.Enter && EnterMoveNextControl) { e.Handled = true; FindForm()?.SelectNextControl(this, true, true, true, true); }
        }
        protected override void OnKeyUp(KeyEventArgs e) { base.OnKeyUp(e); properties.RaiseKeyUp(this, e); }
        protected override void OnKeyPress(KeyPressEventArgs e) { base.OnKeyPress(e); properties.RaiseKeyPress(this, e); }
        protected override void OnEnter(EventArgs e) { base.OnEnter(e); properties.RaiseEnter(this, e); }
        protected override void OnLeave(EventArgs e) { base.OnLeave(e); properties.RaiseLeave(this, e); }
        /// <summary>
        /// .NET's Binding begins an edit on the current item before it writes the value (Mono's does
        /// not): the row is saved when the edit ends, so a refused save reaches the one who ends it.
        /// </summary>
        protected override void OnValidating(CancelEventArgs e)
        {
            foreach (Binding b in DataBindings)
                if (b.BindingManagerBase != null && b.BindingManagerBase.Position >= 0) (b.BindingManagerBase.Current as IEditableObject)?.BeginEdit();
            base.OnValidating(e);
        }
        protected override void OnClick(EventArgs e) { base.OnClick(e); properties.RaiseClick(this, e); }
        protected override void OnDoubleClick(EventArgs e) { base.OnDoubleClick(e); properties.RaiseDoubleClick(this, e); }
        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            if (inner != null && !inner.Focused && inner.CanFocus) inner.Focus();
        }
        protected override void OnEnabledChanged(EventArgs e) { base.OnEnabledChanged(e); if (inner != null) inner.Enabled = Enabled; }
        /// <summary>A menu given to the editor replaces the hosted control's own menu.</summary>
        protected override void OnContextMenuChanged(EventArgs e) { base.OnContextMenuChanged(e); if (inner != null) inner.ContextMenu = ContextMenu; }
        protected override void OnFontChanged(EventArgs e) { base.OnFontChanged(e); if (inner != null) inner.Font = Font; }

        public virtual void BeginInit() { properties.BeginInit(); }
        public virtual void EndInit() { properties.EndInit(); OnPropertiesChanged(); UpdateDisplay(); }
        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); OnPropertiesChanged(); UpdateDisplay(); }
        protected override void Dispose(bool disposing) { if (disposing) tip.Dispose(); base.Dispose(disposing); }
    }

    /// <summary>An editor with a TextBox.</summary>
    public class TextEdit : BaseEdit
    {
        bool typing;
        public TextEdit() { }
        public override string EditorTypeName { get { return "TextEdit"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemTextEdit(); }
        internal override Control CreateInnerControl()
        {
            var t = new TextBox { BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle };
            // While the user types, the value follows the text but does not rewrite it (a date
            // parsed from "11/4" would replace the year still to be typed); leaving shows it formatted.
            t.TextChanged += (s, e) => { if (!syncing) { typing = true; try { SetValueFromUser(ParseText(t.Text)); } finally { typing = false; } OnTextChanged(EventArgs.Empty); } };
            t.Leave += (s, e) => { if (!syncing) UpdateDisplay(); };
            return t;
        }
        public new RepositoryItemTextEdit Properties { get { return (RepositoryItemTextEdit)base.Properties; } }
        internal TextBoxBase Box { get { return Inner as TextBoxBase; } }
        internal virtual object ParseText(string text)
        {
            if (EditValue != null && EditValue != DBNull.Value && !(EditValue is string) && EditValue is IConvertible)
            {
                if (text.Length == 0) return null;
                try { return Convert.ChangeType(text, EditValue.GetType(), CultureInfo.CurrentCulture); } catch (Exception) { }
            }
            return text;
        }
        internal override void UpdateDisplay()
        {
            if (Box == null || typing) return;
            string text = Box.Focused ? Properties.GetEditText(EditValue) : Properties.GetDisplayText(EditValue);
            if (Box.Text == text) return;
            bool was = syncing; syncing = true;
            try { Box.Text = text; } finally { syncing = was; }
        }
        internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            var p = Properties;
            if (Box is TextBox t)
            {
                t.ReadOnly = p.ReadOnly;
                t.PasswordChar = p.PasswordChar;
                t.UseSystemPasswordChar = p.UseSystemPasswordChar;
                if (p.MaxLength > 0) t.MaxLength = p.MaxLength;
                t.CharacterCasing = p.CharacterCasing;
            }
        }
        public override string Text
        {
            get { return Box != null ? Box.Text : base.Text; }
            set { if (Box != null) Box.Text = value ?? ""; else base.Text = value; } // null is "": no change, no TextChanged
        }
        public int SelectionStart { get { return Box.SelectionStart; } set { Box.SelectionStart = value; } }
        public int SelectionLength { get { return Box.SelectionLength; } set { Box.SelectionLength = value; } }
        public string SelectedText { get { return Box.SelectedText; } set { Box.SelectedText = value; } }
        public void Select(int start, int length) { Box.Select(start, length); }
        public override void SelectAll() { Box.SelectAll(); }
        // A list editor (a ComboBox inside) copies its selected or shown text; an editable one pastes into its text.
        public void Copy()
        {
            if (Box != null) Box.Copy();
            else if (Inner is System.Windows.Forms.ComboBox c && c.Text.Length > 0) Clipboard.SetText(c.DropDownStyle != ComboBoxStyle.DropDownList && c.SelectionLength > 0 ? c.SelectedText : c.Text);
        }
        public void Paste()
        {
            if (Box != null) Box.Paste();
            else if (Inner is System.Windows.Forms.ComboBox c && c.DropDownStyle != ComboBoxStyle.DropDownList && Clipboard.ContainsText()) c.SelectedText = Clipboard.GetText();
        }
        public void Cut() { Box.Cut(); }
        public void Undo() { Box.Undo(); }
        public void DeselectAll() { Box.DeselectAll(); }
        public bool CanUndo { get { return Box.CanUndo; } }
    }

    public class MemoEdit : TextEdit
    {
        public override string EditorTypeName { get { return "MemoEdit"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemMemoEdit(); }
        internal override Control CreateInnerControl()
        {
            var t = (TextBox)base.CreateInnerControl();
            t.Multiline = true; t.ScrollBars = ScrollBars.Vertical; t.AcceptsReturn = true; t.WordWrap = true;
            return t;
        }
        public new RepositoryItemMemoEdit Properties { get { return (RepositoryItemMemoEdit)base.Properties; } }
        internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            if (Box is TextBox t) t.WordWrap = Properties.WordWrap;
        }
    }

    /// <summary>A text editor with buttons on its right.</summary>
    public class ButtonEdit : TextEdit
    {
        FlowLayoutPanel buttonPanel;
        public override string EditorTypeName { get { return "ButtonEdit"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemButtonEdit(); }
        public new RepositoryItemButtonEdit Properties { get { return (RepositoryItemButtonEdit)base.Properties; } }
        public event ButtonPressedEventHandler ButtonClick { add { Properties.ButtonClick += value; } remove { Properties.ButtonClick -= value; } }
        internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            var p = Properties;
            if (Box is TextBox t) t.ReadOnly = p.ReadOnly || p.TextEditStyle != TextEditStyles.Standard;
            if (Inner != null) Inner.Visible = p.TextEditStyle != TextEditStyles.HideTextEditor;
            BuildButtons();
        }
        internal virtual bool ShowButtons { get { return true; } }
        void BuildButtons()
        {
            var p = Properties;
            if (!ShowButtons) return;
            if (buttonPanel == null)
            {
                buttonPanel = new FlowLayoutPanel { Dock = DockStyle.Right, AutoSize = true, AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink, WrapContents = false, Margin = Padding.Empty, Padding = Padding.Empty };
                Controls.Add(buttonPanel);
            }
            buttonPanel.Controls.Clear();
            foreach (EditorButton eb in p.Buttons)
            {
                if (!eb.Visible) continue;
                var b = new Button { Text = eb.DisplayCaption, Image = eb.Image, Enabled = eb.Enabled, Width = eb.Width > 0 ? eb.Width : 18, Height = Math.Max(Height - 2, 16), Margin = Padding.Empty, FlatStyle = FlatStyle.Flat, TabStop = false, Tag = eb };
                b.FlatAppearance.BorderSize = 0;
                b.Click += (s, e) => OnEditorButtonClick((EditorButton)((Control)s).Tag);
                buttonPanel.Controls.Add(b);
            }
        }
        internal virtual void OnEditorButtonClick(EditorButton button)
        {
            Properties.RaiseButtonClick(this, new ButtonPressedEventArgs(button));
        }
        public void PerformClick(EditorButton button) { OnEditorButtonClick(button); }
    }

    public class HyperLinkEdit : ButtonEdit
    {
        public override string EditorTypeName { get { return "HyperLinkEdit"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemHyperLinkEdit(); }
        public new RepositoryItemHyperLinkEdit Properties { get { return (RepositoryItemHyperLinkEdit)base.Properties; } }
        public event OpenLinkEventHandler OpenLink { add { Properties.OpenLink += value; } remove { Properties.OpenLink -= value; } }
        internal override Control CreateInnerControl()
        {
            var t = (TextBox)base.CreateInnerControl();
            t.ForeColor = Color.Blue; t.Font = new Font(t.Font, FontStyle.Underline); t.Cursor = Cursors.Hand;
            t.Click += (s, e) => { if (Properties.SingleClick) ShowBrowser(); };
            t.DoubleClick += (s, e) => { if (!Properties.SingleClick) ShowBrowser(); };
            return t;
        }
        public void ShowBrowser()
        {
            var e = new OpenLinkEventArgs(EditValue);
            Properties.RaiseOpenLink(this, e);
            if (!e.Handled && e.EditValue != null)
                try { System.Diagnostics.Process.Start(e.EditValue.ToString()); } catch (Exception) { }
        }
    }

    /// <summary>A button editor with a drop-down part.</summary>
    public class PopupBaseEdit : ButtonEdit
    {
        public event EventHandler Popup { add { Properties.Popup += value; } remove { Properties.Popup -= value; } }
        public event CloseUpEventHandler CloseUp { add { Properties.CloseUp += value; } remove { Properties.CloseUp -= value; } }
        public event ClosedEventHandler Closed { add { Properties.Closed += value; } remove { Properties.Closed -= value; } }
        public event CancelEventHandler QueryPopUp { add { Properties.QueryPopUp += value; } remove { Properties.QueryPopUp -= value; } }
        public new RepositoryItemPopupBase Properties { get { return (RepositoryItemPopupBase)base.Properties; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemPopupBase(); }
        /// <summary>
        /// The base popup editor opens no window. ShowPopup only raises QueryPopUp and then Popup,
        /// and IsPopupOpen stays false, unlike DevExpress, where the editor shows its drop-down.
        /// Subclasses replace this with a ToolStripDropDown, a ComboBox list or a dialog.
        /// </summary>
        public virtual bool IsPopupOpen { get { return false; } }
        public virtual void ShowPopup()
        {
            var e = new CancelEventArgs();
            Properties.RaiseQueryPopUp(this, e);
            if (e.Cancel) return;
            Properties.RaisePopup(this, EventArgs.Empty);
        }
        public virtual void ClosePopup() { OnPopupClosed(PopupCloseMode.Normal); }
        internal void OnPopupClosed(PopupCloseMode mode)
        {
            var cu = new CloseUpEventArgs(EditValue, true, mode);
            Properties.RaiseCloseUp(this, cu);
            if (cu.AcceptValue && !Equals(cu.Value, EditValue)) SetValueFromUser(cu.Value);
            Properties.RaiseClosed(this, new ClosedEventArgs(mode));
        }
        internal override void OnEditorButtonClick(EditorButton button)
        {
            base.OnEditorButtonClick(button);
            if (button.Kind == ButtonPredefines.Combo || button.Kind == ButtonPredefines.DropDown) ShowPopup();
        }
    }

    /// <summary>An editor whose drop-down shows a PopupContainerControl.</summary>
    public class PopupContainerEdit : PopupBaseEdit
    {
        ToolStripDropDown dropDown;
        public override string EditorTypeName { get { return "PopupContainerEdit"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemPopupContainerEdit(); }
        public new RepositoryItemPopupContainerEdit Properties { get { return (RepositoryItemPopupContainerEdit)base.Properties; } }
        public override bool IsPopupOpen { get { return dropDown != null && dropDown.Visible; } }
        public override void ShowPopup()
        {
            var pc = Properties.PopupControl;
            if (pc == null) { base.ShowPopup(); return; }
            pc.OwnerEdit = this;
            var qe = new CancelEventArgs();
            Properties.RaiseQueryPopUp(this, qe);
            if (qe.Cancel) return;
            if (dropDown == null)
            {
                dropDown = new PopupDropDown { Padding = Padding.Empty, AutoClose = true };
                // Closed, or hidden by its popup control (Mono raises no Closed then), the drop-down
                // ends as DevExpress's popup does: CloseUp, and the focus back on the editor.
                dropDown.VisibleChanged += (s, e) =>
                {
                    if (dropDown.Visible) return;
                    OnPopupClosed(PopupCloseMode.Normal);
                    Focus();
                };
            }
            dropDown.Items.Clear();
            if (pc.Parent != null && !(pc.Parent is ToolStrip)) pc.Parent.Controls.Remove(pc);
            pc.Visible = true;
            var host = new ToolStripControlHost(pc) { Margin = Padding.Empty, Padding = Padding.Empty, AutoSize = false, Size = pc.Size };
            dropDown.Items.Add(host);
            Properties.RaisePopup(this, EventArgs.Empty);
            dropDown.Show(this, new Point(0, Height));
        }
        public override void ClosePopup() { if (dropDown != null && dropDown.Visible) dropDown.Close(); else base.ClosePopup(); }
    }

    /// <summary>
    /// The drop-down of a popup editor. Mono keeps the keyboard for a shown drop-down until it is
    /// dismissed, which closing or hiding it (PopupControl.Parent.Hide()) does not do: hidden, it
    /// lets the keyboard go as Escape does.
    /// </summary>
    internal class PopupDropDown : ToolStripDropDown
    {
        protected override void OnVisibleChanged(EventArgs e)
        {
            if (!Visible) ProcessDialogKey(Keys.Escape);
            base.OnVisibleChanged(e);
        }
    }

    public class PopupContainerControl : Panel
    {
        public PopupContainerEdit OwnerEdit { get; set; }
        public PopupContainerControl() { BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle; }
    }

    /// <summary>An editor with a ComboBox.</summary>
    public class ComboBoxEdit : PopupBaseEdit
    {
        public event EventHandler SelectedIndexChanged { add { Properties.SelectedIndexChanged += value; } remove { Properties.SelectedIndexChanged -= value; } }
        public event EventHandler SelectedValueChanged { add { Properties.SelectedValueChanged += value; } remove { Properties.SelectedValueChanged -= value; } }
        public override string EditorTypeName { get { return "ComboBoxEdit"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemComboBox(); }
        public new RepositoryItemComboBox Properties { get { return (RepositoryItemComboBox)base.Properties; } }
        internal override bool ShowButtons { get { return false; } }
        internal System.Windows.Forms.ComboBox Combo { get { return Inner as System.Windows.Forms.ComboBox; } }
        internal override Control CreateInnerControl()
        {
            var c = new System.Windows.Forms.ComboBox { DropDownStyle = ComboBoxStyle.DropDown };
            c.TextChanged += (s, e) => { if (!syncing && c.SelectedIndex < 0) { SetValueFromUser(c.Text); OnTextChanged(EventArgs.Empty); } };
            c.SelectedIndexChanged += (s, e) =>
            {
                if (syncing) return;
                SetValueFromUser(c.SelectedItem is ImageComboBoxItem ic ? ic.Value : c.SelectedItem);
                Properties.RaiseSelectedIndexChanged(this, EventArgs.Empty);
            };
            c.DropDown += (s, e) => Properties.RaisePopup(this, EventArgs.Empty);
            c.DropDownClosed += (s, e) => OnPopupClosed(PopupCloseMode.Normal);
            return c;
        }
        internal override void OnPropertiesReplaced() { SyncItems(); }
        internal void SyncItems()
        {
            var c = Combo; if (c == null) return;
            bool was = syncing; syncing = true;
            try
            {
                c.BeginUpdate();
                c.Items.Clear();
                foreach (var i in Properties.Items) c.Items.Add(i);
                c.EndUpdate();
            }
            finally { syncing = was; }
            UpdateDisplay();
        }
        internal override void UpdateDisplay()
        {
            var c = Combo; if (c == null) return;
            bool was = syncing; syncing = true;
            try
            {
                int idx = IndexOfValue(EditValue);
                if (idx >= 0) c.SelectedIndex = idx;
                else { if (c.SelectedIndex >= 0) c.SelectedIndex = -1; c.Text = Properties.GetDisplayText(EditValue); }
            }
            finally { syncing = was; }
        }
        int IndexOfValue(object v)
        {
            if (v == null) return -1;
            var items = Properties.Items;
            for (int i = 0; i < items.Count; i++)
            {
                var it = items[i] is ImageComboBoxItem ic ? ic.Value : items[i];
                if (Equals(it, v) || (it != null && it.ToString() == v.ToString())) return i;
            }
            return -1;
        }
        internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            var c = Combo; if (c == null) return;
            c.DropDownStyle = Properties.TextEditStyle == TextEditStyles.Standard && !Properties.ReadOnly ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
            if (Properties.DropDownRows > 0) c.MaxDropDownItems = Properties.DropDownRows;
        }
        public override string Text { get { return Combo.Text; } set { EditValue = value; } }
        public int SelectedIndex
        {
            get { return IndexOfValue(EditValue); }
            set { EditValue = value >= 0 && value < Properties.Items.Count ? (Properties.Items[value] is ImageComboBoxItem ic ? ic.Value : Properties.Items[value]) : null; Properties.RaiseSelectedIndexChanged(this, EventArgs.Empty); }
        }
        public object SelectedItem
        {
            get { int i = SelectedIndex; return i >= 0 ? Properties.Items[i] : null; }
            set { EditValue = value is ImageComboBoxItem ic ? ic.Value : value; }
        }
        public override void ShowPopup() { base.ShowPopup(); if (Combo != null) Combo.DroppedDown = true; }
        public override void ClosePopup() { if (Combo != null) Combo.DroppedDown = false; }
        public override bool IsPopupOpen { get { return Combo != null && Combo.DroppedDown; } }
        public override void SelectAll() { Combo?.SelectAll(); }
    }

    public class ComboBox : ComboBoxEdit { }

    public class ImageComboBoxEdit : ComboBoxEdit
    {
        public override string EditorTypeName { get { return "ImageComboBoxEdit"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemImageComboBox(); }
    }

    public class FontEdit : ComboBoxEdit
    {
        public override string EditorTypeName { get { return "FontEdit"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemFontEdit(); }
    }

    public class ColorEdit : PopupBaseEdit
    {
        public override string EditorTypeName { get { return "ColorEdit"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemColorEdit(); }
        public Color Color { get { return EditValue is Color c ? c : Color.Empty; } set { EditValue = value; } }
        /// <summary>
        /// A modal ColorDialog stands in for the DevExpress color drop-down. ShowPopup returns only
        /// after the dialog closes, then CloseUp and Closed are raised, so IsPopupOpen is never
        /// true.
        /// </summary>
        public override void ShowPopup()
        {
            base.ShowPopup();
            using (var d = new ColorDialog { Color = Color }) if (d.ShowDialog(this) == DialogResult.OK) SetValueFromUser(d.Color);
            OnPopupClosed(PopupCloseMode.Normal);
        }
    }

    /// <summary>
    /// No calendar drop-down is shown here, so a date can only be typed. DevExpress opens a
    /// calendar for picking the date.
    /// </summary>
    public class DateEdit : PopupBaseEdit
    {
        public override string EditorTypeName { get { return "DateEdit"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemDateEdit(); }
        public new RepositoryItemDateEdit Properties { get { return (RepositoryItemDateEdit)base.Properties; } }
        internal override object ParseText(string text)
        {
            if (string.IsNullOrWhiteSpace(text)) return null;
            DateTime d;
            if (DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, out d)) return d;
            return EditValue;
        }
        public DateTime DateTime { get { return EditValue is DateTime d ? d : DateTime.MinValue; } set { EditValue = value; } }
    }

    public class SpinEdit : TextEdit
    {
        public override string EditorTypeName { get { return "SpinEdit"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemSpinEdit(); }
        internal override object ParseText(string text)
        {
            decimal d;
            return decimal.TryParse(text, NumberStyles.Any, CultureInfo.CurrentCulture, out d) ? (object)d : null;
        }
        public decimal Value { get { return EditValue == null ? 0 : Convert.ToDecimal(EditValue); } set { EditValue = value; } }
    }

    /// <summary>Base of the lookups: a ComboBox listing DataSource rows, EditValue = ValueMember.</summary>
    public class LookUpEditBase : PopupBaseEdit
    {
        internal override bool ShowButtons { get { return false; } }
        public new RepositoryItemLookUpEditBase Properties { get { return (RepositoryItemLookUpEditBase)base.Properties; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemLookUpEdit(); }
        internal System.Windows.Forms.ComboBox Combo { get { return Inner as System.Windows.Forms.ComboBox; } }
        internal override Control CreateInnerControl()
        {
            var c = new System.Windows.Forms.ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, FormattingEnabled = true };
            c.SelectedIndexChanged += (s, e) =>
            {
                if (syncing) return;
                SetValueFromUser(ValueOf(c.SelectedIndex));
            };
            c.DropDown += (s, e) => Properties.RaisePopup(this, EventArgs.Empty);
            c.DropDownClosed += (s, e) => OnPopupClosed(PopupCloseMode.Normal);
            c.Format += (s, e) => e.Value = DisplayOf(e.ListItem);
            return c;
        }
        IList rows;
        internal override void OnPropertiesReplaced() { SyncSource(); }
        internal void SyncSource()
        {
            rows = DevExpress.Data.BaseGridController.ResolveList(Properties.DataSource, null);
            var c = Combo; if (c == null) return;
            bool was = syncing; syncing = true;
            try
            {
                c.BeginUpdate();
                c.Items.Clear();
                if (rows != null) foreach (var r in rows) c.Items.Add(r);
                c.EndUpdate();
            }
            finally { syncing = was; }
            UpdateDisplay();
        }
        internal object ValueOf(int index)
        {
            if (rows == null || index < 0 || index >= rows.Count) return null;
            return FieldOf(rows[index], Properties.ValueMember) ?? rows[index];
        }
        internal string DisplayOf(object row)
        {
            return Convert.ToString(FieldOf(row, Properties.DisplayMember) ?? FieldOf(row, Properties.ValueMember) ?? row);
        }
        internal static object FieldOf(object row, string member)
        {
            if (row == null || string.IsNullOrEmpty(member)) return null;
            var pd = TypeDescriptor.GetProperties(row).Find(member, true);
            return pd == null ? null : pd.GetValue(row);
        }
        public object GetSelectedDataRow() { return Combo != null && Combo.SelectedIndex >= 0 ? rows[Combo.SelectedIndex] : null; }
        internal override void UpdateDisplay()
        {
            var c = Combo; if (c == null) return;
            if (rows == null) rows = DevExpress.Data.BaseGridController.ResolveList(Properties.DataSource, null);
            bool was = syncing; syncing = true;
            try
            {
                int idx = -1;
                if (rows != null && EditValue != null)
                    for (int i = 0; i < rows.Count; i++)
                    {
                        var v = FieldOf(rows[i], Properties.ValueMember);
                        if (Equals(v, EditValue) || (v != null && v.ToString() == EditValue.ToString())) { idx = i; break; }
                    }
                if (idx >= c.Items.Count) { SyncSourceNoDisplay(); }
                c.SelectedIndex = idx < c.Items.Count ? idx : -1;
            }
            finally { syncing = was; }
        }
        void SyncSourceNoDisplay()
        {
            var c = Combo; c.Items.Clear(); if (rows != null) foreach (var r in rows) c.Items.Add(r);
        }
        /// <summary>The shown text; setting it picks the row that shows that text.</summary>
        public override string Text
        {
            get { return Combo != null && Combo.SelectedIndex >= 0 ? DisplayOf(GetSelectedDataRow()) : Properties.GetDisplayText(EditValue); }
            set
            {
                if (rows == null) rows = DevExpress.Data.BaseGridController.ResolveList(Properties.DataSource, null);
                int idx = -1;
                if (rows != null && !string.IsNullOrEmpty(value)) for (int i = 0; i < rows.Count && idx < 0; i++) if (DisplayOf(rows[i]) == value) idx = i;
                EditValue = idx >= 0 ? ValueOf(idx) : null;
            }
        }
        public override void ShowPopup() { base.ShowPopup(); if (Combo != null) Combo.DroppedDown = true; }
        public override void ClosePopup() { if (Combo != null) Combo.DroppedDown = false; }
    }

    public class LookUpEdit : LookUpEditBase
    {
        public LookUpEdit() { }
        public override string EditorTypeName { get { return "LookUpEdit"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemLookUpEdit(); }
        public new RepositoryItemLookUpEdit Properties { get { return (RepositoryItemLookUpEdit)base.Properties; } }
    }

    public class GridLookUpEdit : LookUpEditBase
    {
        DevExpress.XtraGrid.GridControl grid; ToolStripDropDown drop;
        public GridLookUpEdit() { }
        public override string EditorTypeName { get { return "GridLookUpEdit"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemGridLookUpEdit(); }
        public new RepositoryItemGridLookUpEdit Properties { get { return (RepositoryItemGridLookUpEdit)base.Properties; } }

        // The popup is a grid of Properties.View over Properties.DataSource; the view's focused and selected
        // row follow the value. A click on a cell of a bound column picks that row.
        DevExpress.XtraGrid.GridControl Grid()
        {
            var view = Properties.View;
            if (view == null) return null;
            if (grid == null)
            {
                grid = new DevExpress.XtraGrid.GridControl { Size = new Size(Math.Max(Width, 320), 200) };
                grid.Surface.CellClick += (s, e) =>
                {
                    var col = e.ColumnIndex >= 0 ? grid.Surface.Columns[e.ColumnIndex].Tag as DevExpress.XtraGrid.Columns.GridColumn : null;
                    var row = Properties.View.GetRow(e.RowIndex);
                    if (col == null || row == null || FieldOf(row, col.FieldName) == null) return;
                    SetValueFromUser(FieldOf(row, Properties.ValueMember) ?? row);
                    drop?.Close();
                };
            }
            // A View given after the default one replaces it in the drop-down.
            grid.MainView = view;
            if (!ReferenceEquals(grid.DataSource, Properties.DataSource)) grid.DataSource = Properties.DataSource;
            return grid;
        }
        internal override void UpdateDisplay()
        {
            base.UpdateDisplay();
            var g = Grid(); var view = Properties.View;
            if (g == null || Combo == null) return;
            int h = Combo.SelectedIndex < 0 ? DevExpress.XtraGrid.GridControl.InvalidRowHandle : view.GetRowHandle(Combo.SelectedIndex);
            view.ClearSelection();
            view.FocusedRowHandle = h;
            if (h >= 0) view.SelectRow(h);
        }
        internal override Control CreateInnerControl()
        {
            var c = (System.Windows.Forms.ComboBox)base.CreateInnerControl();
            c.DropDownHeight = 1;
            c.DropDown += (s, e) => BeginInvoke((Action)(() => { c.DroppedDown = false; ShowGrid(); }));
            return c;
        }
        void ShowGrid()
        {
            var g = Grid(); if (g == null) return;
            if (drop == null) { drop = new PopupDropDown { Padding = Padding.Empty }; drop.Items.Add(new ToolStripControlHost(g) { Margin = Padding.Empty, AutoSize = false, Size = g.Size }); }
            drop.Show(this, new Point(0, Height));
        }
    }

    public class CheckEdit : BaseEdit
    {
        public override string EditorTypeName { get { return "CheckEdit"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemCheckEdit(); }
        public new RepositoryItemCheckEdit Properties { get { return (RepositoryItemCheckEdit)base.Properties; } }
        public event EventHandler CheckedChanged { add { Properties.CheckedChanged += value; } remove { Properties.CheckedChanged -= value; } }
        public event EventHandler CheckStateChanged;
        internal CheckBox Box { get { return (CheckBox)Inner; } }
        internal override Control CreateInnerControl()
        {
            var c = new CheckBox { AutoSize = false, UseVisualStyleBackColor = true };
            c.CheckStateChanged += (s, e) =>
            {
                if (syncing) return;
                SetValueFromUser(c.CheckState == CheckState.Indeterminate ? Properties.ValueGrayed : c.Checked ? Properties.ValueChecked : Properties.ValueUnchecked);
            };
            return c;
        }
        public CheckEdit() { base.EditValue = false; }
        public override object EditValue
        {
            get { return base.EditValue; }
            set
            {
                bool before = Checked;
                base.EditValue = value;
                if (before != Checked) { Properties.RaiseCheckedChanged(this, EventArgs.Empty); CheckStateChanged?.Invoke(this, EventArgs.Empty); }
            }
        }
        public bool Checked { get { return Equals(EditValue, Properties.ValueChecked) || (EditValue is bool b && b); } set { EditValue = value ? Properties.ValueChecked : Properties.ValueUnchecked; } }
        public CheckState CheckState
        {
            get { return Checked ? CheckState.Checked : EditValue == null || EditValue == DBNull.Value || Equals(EditValue, Properties.ValueGrayed) ? CheckState.Indeterminate : CheckState.Unchecked; }
            set { EditValue = value == CheckState.Checked ? Properties.ValueChecked : value == CheckState.Unchecked ? Properties.ValueUnchecked : Properties.ValueGrayed; }
        }
        internal override void UpdateDisplay()
        {
            bool was = syncing; syncing = true;
            try
            {
                var v = EditValue;
                Box.CheckState = Checked ? CheckState.Checked : (v == null || v == DBNull.Value) && Properties.NullStyle == StyleIndeterminate.Grayed ? CheckState.Indeterminate : CheckState.Unchecked;
            }
            finally { syncing = was; }
        }
        internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            Box.Text = Properties.Caption;
            Box.AutoCheck = !Properties.ReadOnly;
        }
        public override string Text { get { return Properties.Caption; } set { Properties.Caption = value; } }
    }

    public class RadioGroup : BaseEdit
    {
        TableLayoutPanel panel;
        public event EventHandler SelectedIndexChanged;
        public override string EditorTypeName { get { return "RadioGroup"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemRadioGroup(); }
        public new RepositoryItemRadioGroup Properties { get { return (RepositoryItemRadioGroup)base.Properties; } }
        internal override Control CreateInnerControl()
        {
            panel = new TableLayoutPanel();
            return panel;
        }
        internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            var t = (TableLayoutPanel)panel;
            t.SuspendLayout();
            t.Controls.Clear();
            int cols = Properties.Columns > 0 ? Properties.Columns : Math.Max(1, Properties.Items.Count);
            t.ColumnCount = cols; t.ColumnStyles.Clear();
            for (int i = 0; i < cols; i++) t.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f / cols));
            t.RowCount = Math.Max(1, (Properties.Items.Count + cols - 1) / cols);
            for (int i = 0; i < Properties.Items.Count; i++)
            {
                var item = Properties.Items[i];
                var rb = new RadioButton { Text = item.Description, Tag = i, AutoSize = true, Enabled = item.Enabled && !Properties.ReadOnly };
                rb.CheckedChanged += (s, e) => { if (!syncing && ((RadioButton)s).Checked) SelectedIndex = (int)((RadioButton)s).Tag; };
                t.Controls.Add(rb);
            }
            t.ResumeLayout();
            UpdateDisplay();
        }
        public int SelectedIndex
        {
            get { for (int i = 0; i < Properties.Items.Count; i++) if (Equals(Properties.Items[i].Value, EditValue)) return i; return -1; }
            set
            {
                int before = SelectedIndex;
                EditValue = value >= 0 && value < Properties.Items.Count ? Properties.Items[value].Value : null;
                if (before != SelectedIndex) SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
            }
        }
        internal override void UpdateDisplay()
        {
            if (panel == null) return;
            bool was = syncing; syncing = true;
            try
            {
                int sel = SelectedIndex;
                foreach (Control c in panel.Controls) if (c is RadioButton rb) rb.Checked = (int)rb.Tag == sel;
            }
            finally { syncing = was; }
        }
    }

    public class PictureEdit : BaseEdit
    {
        public override string EditorTypeName { get { return "PictureEdit"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemPictureEdit(); }
        public new RepositoryItemPictureEdit Properties { get { return (RepositoryItemPictureEdit)base.Properties; } }
        internal override Control CreateInnerControl() { return new PictureBox { SizeMode = PictureBoxSizeMode.Zoom }; }
        public Image Image { get { return ((PictureBox)Inner).Image; } set { EditValue = value; } }
        internal override void UpdateDisplay()
        {
            var pb = (PictureBox)Inner;
            if (EditValue is Image img) pb.Image = img;
            else if (EditValue is byte[] bytes && bytes.Length > 0)
                try { pb.Image = Image.FromStream(new System.IO.MemoryStream(bytes)); } catch (ArgumentException) { pb.Image = null; }
            else pb.Image = null;
        }
    }

    public class TrackBarControl : BaseEdit
    {
        public event EventHandler ValueChanged;
        public override string EditorTypeName { get { return "TrackBarControl"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemTrackBar(); }
        public new RepositoryItemTrackBar Properties { get { return (RepositoryItemTrackBar)base.Properties; } }
        internal TrackBar Bar { get { return (TrackBar)Inner; } }
        internal override Control CreateInnerControl()
        {
            var t = new TrackBar();
            t.ValueChanged += (s, e) => { if (!syncing) SetValueFromUser(t.Value); };
            return t;
        }
        public TrackBarControl() { base.EditValue = 0; }
        public override object EditValue
        {
            get { return base.EditValue; }
            set { int before = Value; base.EditValue = value; if (before != Value) ValueChanged?.Invoke(this, EventArgs.Empty); }
        }
        public int Value { get { return EditValue == null || EditValue == DBNull.Value ? 0 : Convert.ToInt32(EditValue); } set { EditValue = value; } }
        internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            var p = Properties;
            Bar.Minimum = Math.Min(p.Minimum, p.Maximum); Bar.Maximum = Math.Max(p.Minimum, p.Maximum);
            Bar.LargeChange = Math.Max(1, p.LargeChange); Bar.SmallChange = Math.Max(1, p.SmallChange);
            if (p.TickFrequency > 0) Bar.TickFrequency = p.TickFrequency;
            UpdateDisplay();
        }
        internal override void UpdateDisplay()
        {
            bool was = syncing; syncing = true;
            try { Bar.Value = Math.Max(Bar.Minimum, Math.Min(Bar.Maximum, Value)); } finally { syncing = was; }
        }
    }

    public class ProgressBarControl : BaseEdit
    {
        public override string EditorTypeName { get { return "ProgressBarControl"; } }
        internal override RepositoryItem CreateDefaultRepositoryItem() { return new RepositoryItemProgressBar(); }
        public new RepositoryItemProgressBar Properties { get { return (RepositoryItemProgressBar)base.Properties; } }
        internal ProgressBar Bar { get { return (ProgressBar)Inner; } }
        Timer marquee;
        internal override Control CreateInnerControl() { return new ProgressBar(); }
        public int Position { get { return EditValue == null ? 0 : Convert.ToInt32(EditValue); } set { EditValue = value; } }
        public void Increment(int value) { Position += value; }
        internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            Bar.Minimum = Properties.Minimum; Bar.Maximum = Math.Max(Properties.Minimum, Properties.Maximum);
            // Mono draws no marquee style: a marquee bar steps its blocks on a timer instead.
            if (Properties is RepositoryItemMarqueeProgressBar && marquee == null)
            {
                marquee = new Timer { Interval = 100, Enabled = true };
                marquee.Tick += (s, e) => Bar.Value = (Bar.Value + 5) % (Bar.Maximum + 1);
                Disposed += (s, e) => marquee.Dispose();
            }
            UpdateDisplay();
        }
        internal override void UpdateDisplay() { Bar.Value = Math.Max(Bar.Minimum, Math.Min(Bar.Maximum, Position)); }
    }

    // ---------------------------------------------------------------- list box

    public class BaseListBoxControl : ListBox, ISupportInitialize
    {
        readonly ListBoxItemCollection items;
        readonly AppearanceObject appearance = new AppearanceObject();
        public BaseListBoxControl() { items = new ListBoxItemCollection(this); appearance.Bind(this); IntegralHeight = false; }
        public new ListBoxItemCollection Items { get { return items; } }
        internal ObjectCollection BaseItems { get { return base.Items; } }
        public new SelectedItemCollection SelectedItems { get { return new SelectedItemCollection(this); } }
        public int ItemCount { get { return base.Items.Count; } }
        public AppearanceObject Appearance { get { return appearance; } }
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        public new BorderStyles BorderStyle { get; set; }
        public object GetItem(int index) { return index >= 0 && index < base.Items.Count ? base.Items[index] : null; }
        public string GetItemText(int index) { return GetItemText(GetItem(index)); }
        public void BeginInit() { }
        public void EndInit() { }
        // With SelectionMode None nothing is selected, and selecting (or clearing) is a no-op, not an error.
        public override int SelectedIndex { get { return base.SelectedIndex; } set { if (SelectionMode != SelectionMode.None) base.SelectedIndex = value; } }
        public new void SetSelected(int index, bool value) { if (SelectionMode != SelectionMode.None) base.SetSelected(index, value); }
        // Unbound, the value of an item is the item itself.
        public new object SelectedValue { get { return DataSource == null ? SelectedItem : base.SelectedValue; } set { if (DataSource == null) SelectedItem = value; else base.SelectedValue = value; } }

        public class SelectedItemCollection : IEnumerable
        {
            readonly BaseListBoxControl owner;
            internal SelectedItemCollection(BaseListBoxControl owner) { this.owner = owner; }
            public int Count { get { return ((ListBox)owner).SelectedItems.Count; } }
            public object this[int index] { get { return ((ListBox)owner).SelectedItems[index]; } }
            public IEnumerator GetEnumerator() { return ((ListBox)owner).SelectedItems.GetEnumerator(); }
        }
    }

    public class ListBoxControl : BaseListBoxControl { }
    public class CheckedListBoxControl : BaseListBoxControl { }
    public class ImageListBoxControl : BaseListBoxControl { }

    // ---------------------------------------------------------------- navigator

    public class NavigatorButtonBase
    {
        internal NavigatorButtonsBase owner;
        bool enabled = true, visible = true; int imageIndex = -1; string hint;
        public NavigatorButtonBase() { }
        public virtual NavigatorButtonType ButtonType { get; internal set; }
        public bool Enabled { get { return enabled; } set { enabled = value; owner?.Changed(); } }
        public bool Visible { get { return visible; } set { visible = value; owner?.Changed(); } }
        public int ImageIndex { get { return imageIndex; } set { imageIndex = value; owner?.Changed(); } }
        public string Hint { get { return hint; } set { hint = value; owner?.Changed(); } }
        public object Tag { get; set; }
        internal string DefaultText;
    }
    public class NavigatorButton : NavigatorButtonBase { }

    public class NavigatorCustomButton : NavigatorButtonBase
    {
        public NavigatorCustomButton() { ButtonType = NavigatorButtonType.Custom; }
        public NavigatorCustomButton(int imageIndex, string hint) : this() { ImageIndex = imageIndex; Hint = hint; }
        public NavigatorCustomButton(int imageIndex, int imageIndex2, bool enabled, bool visible, string hint, object tag) : this()
        {
            ImageIndex = imageIndex2 >= 0 ? imageIndex2 : imageIndex; Enabled = enabled; Visible = visible; Hint = hint; Tag = tag;
        }
    }

    public class NavigatorCustomButtons : Collection<NavigatorCustomButton>
    {
        internal NavigatorButtonsBase owner;
        public void AddRange(NavigatorCustomButton[] buttons) { foreach (var b in buttons) Add(b); }
        protected override void InsertItem(int index, NavigatorCustomButton item) { item.owner = owner; base.InsertItem(index, item); owner?.Changed(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); owner?.Changed(); }
    }

    public class NavigatorButtonsBase
    {
        internal Action OnChanged;
        internal void Changed() { OnChanged?.Invoke(); }
        object imageList;
        public object ImageList { get { return imageList; } set { imageList = value; Changed(); } }
    }

    public class NavigatorButtons : NavigatorButtonsBase
    {
        readonly NavigatorButton[] buttons;
        readonly NavigatorCustomButtons custom = new NavigatorCustomButtons();
        public NavigatorButtons()
        {
            custom.owner = this;
            var types = new[] { NavigatorButtonType.First, NavigatorButtonType.PrevPage, NavigatorButtonType.Prev, NavigatorButtonType.Next, NavigatorButtonType.NextPage, NavigatorButtonType.Last, NavigatorButtonType.Append, NavigatorButtonType.Remove, NavigatorButtonType.Edit, NavigatorButtonType.EndEdit, NavigatorButtonType.CancelEdit };
            var texts = new[] { "|<", "<<", "<", ">", ">>", ">|", "+", "-", "E", "\u2713", "X" };
            buttons = new NavigatorButton[types.Length];
            for (int i = 0; i < types.Length; i++) buttons[i] = new NavigatorButton { ButtonType = types[i], DefaultText = texts[i], owner = this };
            buttons[8].Visible = false;
        }
        internal IEnumerable<NavigatorButtonBase> All { get { foreach (var b in buttons) yield return b; foreach (var c in custom) yield return c; } }
        public NavigatorButton First { get { return buttons[0]; } }
        public NavigatorButton PrevPage { get { return buttons[1]; } }
        public NavigatorButton Prev { get { return buttons[2]; } }
        public NavigatorButton Next { get { return buttons[3]; } }
        public NavigatorButton NextPage { get { return buttons[4]; } }
        public NavigatorButton Last { get { return buttons[5]; } }
        public NavigatorButton Append { get { return buttons[6]; } }
        public NavigatorButton Remove { get { return buttons[7]; } }
        public NavigatorButton Edit { get { return buttons[8]; } }
        public NavigatorButton EndEdit { get { return buttons[9]; } }
        public NavigatorButton CancelEdit { get { return buttons[10]; } }
        public NavigatorCustomButtons CustomButtons { get { return custom; } }
    }

    public class NavigatorButtonClickEventArgs : EventArgs
    {
        public NavigatorButtonClickEventArgs(NavigatorButtonBase button) { Button = button; }
        public NavigatorButtonBase Button { get; private set; }
        public bool Handled { get; set; }
    }
    public delegate void NavigatorButtonClickEventHandler(object sender, NavigatorButtonClickEventArgs e);

    public class NavigatorExceptionEventArgs : ExceptionEventArgs
    {
        public NavigatorExceptionEventArgs(string errorText, Exception exception) : base(errorText, exception) { }
    }
    public delegate void NavigatorExceptionEventHandler(object sender, NavigatorExceptionEventArgs e);

    /// <summary>Record navigator over a list: buttons plus a "Record n of m" text.</summary>
    public class DataNavigator : Control
    {
        readonly NavigatorButtons buttons = new NavigatorButtons();
        readonly FlowLayoutPanel strip = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false, Margin = Padding.Empty };
        readonly Label text = new Label { AutoSize = true, TextAlign = ContentAlignment.MiddleCenter, Margin = new Padding(4, 4, 4, 0) };
        readonly ToolTip tip = new ToolTip();
        object dataSource;
        CurrencyManager manager;
        public event NavigatorButtonClickEventHandler ButtonClick;
        public event NavigatorExceptionEventHandler NavigatorException;

        public DataNavigator()
        {
            Controls.Add(strip);
            buttons.OnChanged = Rebuild;
            Size = new Size(300, 24);
            TextStringFormat = "Record {0} of {1}";
            Rebuild();
        }
        public NavigatorButtons Buttons { get { return buttons; } }
        public NavigatorCustomButtons CustomButtons { get { return buttons.CustomButtons; } }
        /// <summary>
        /// Only None changes anything: it empties the text. For every other value the text stays
        /// after all the buttons, unlike DevExpress, which places it at the start, centre or end.
        /// </summary>
        public NavigatorButtonsTextLocation TextLocation { get; set; } = NavigatorButtonsTextLocation.Center;
        string textStringFormat;
        public string TextStringFormat { get { return textStringFormat; } set { textStringFormat = value; if (text != null) UpdateText(); } }
        /// <summary>
        /// Only stored: Rebuild gives every button its Hint as a tooltip whatever this value is,
        /// while DevExpress shows the navigator hints only when this is true.
        /// </summary>
        public bool ShowToolTips { get; set; }
        /// <summary>
        /// Only stored and never shown, unlike DevExpress, where it is the navigator's own tooltip.
        /// </summary>
        public string ToolTip { get; set; }
        public string ToolTipTitle { get; set; }
        public BorderStyles BorderStyle { get; set; }
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        public object DataSource
        {
            get { return dataSource; }
            set
            {
                if (manager != null) { manager.PositionChanged -= OnPosition; manager.ItemChanged -= OnPosition; manager.ListChanged -= OnListChanged; }
                dataSource = value; manager = null;
                BindManager();
                UpdateText();
            }
        }
        public string DataMember { get; set; }
        void BindManager()
        {
            if (dataSource == null || manager != null || BindingContext == null) return;
            try { manager = (CurrencyManager)BindingContext[dataSource, DataMember ?? ""]; } catch (Exception) { manager = null; }
            if (manager != null) { manager.PositionChanged += OnPosition; manager.ItemChanged += OnPosition; manager.ListChanged += OnListChanged; }
        }
        protected override void OnBindingContextChanged(EventArgs e) { base.OnBindingContextChanged(e); if (manager == null) { BindManager(); UpdateText(); } }
        void OnPosition(object sender, EventArgs e) { UpdateText(); }
        void OnListChanged(object sender, ListChangedEventArgs e) { UpdateText(); }
        public int Position { get { return manager == null ? -1 : manager.Position; } set { if (manager != null) manager.Position = value; } }

        void Rebuild()
        {
            strip.SuspendLayout();
            strip.Controls.Clear();
            foreach (var nb in buttons.All)
            {
                if (!nb.Visible) continue;
                var img = ImageCollectionHelper.GetImage(buttons.ImageList, nb.ImageIndex);
                var b = new Button { Size = new Size(24, 22), Margin = new Padding(1, 0, 0, 0), Image = img, Text = img == null ? (nb.DefaultText ?? new string((nb.Hint ?? "?").Split(' ').Where(w => w.Length > 0).Select(w => w[0]).Take(3).ToArray())) : "", Enabled = nb.Enabled, Tag = nb, FlatStyle = FlatStyle.Flat };
                if (b.Text.Length > 1) b.Width = TextRenderer.MeasureText(b.Text, b.Font).Width + 8;
                b.FlatAppearance.BorderSize = 0;
                tip.SetToolTip(b, nb.Hint);
                b.Click += (s, e) => DoClick((NavigatorButtonBase)((Control)s).Tag);
                strip.Controls.Add(b);
                if (nb.ButtonType == NavigatorButtonType.Next && TextLocation != NavigatorButtonsTextLocation.None) { }
            }
            strip.Controls.Add(text);
            strip.ResumeLayout();
        }

        void DoClick(NavigatorButtonBase b)
        {
            var e = new NavigatorButtonClickEventArgs(b);
            ButtonClick?.Invoke(this, e);
            if (e.Handled || manager == null) return;
            try
            {
                switch (b.ButtonType)
                {
                    case NavigatorButtonType.First: manager.Position = 0; break;
                    case NavigatorButtonType.Prev: manager.Position--; break;
                    case NavigatorButtonType.Next: manager.Position++; break;
                    case NavigatorButtonType.Last: manager.Position = manager.Count - 1; break;
                    case NavigatorButtonType.PrevPage: manager.Position = Math.Max(0, manager.Position - 10); break;
                    case NavigatorButtonType.NextPage: manager.Position = Math.Min(manager.Count - 1, manager.Position + 10); break;
                    case NavigatorButtonType.Append: manager.AddNew(); break;
                    case NavigatorButtonType.Remove: if (manager.Position >= 0) manager.RemoveAt(manager.Position); break;
                    case NavigatorButtonType.EndEdit: manager.EndCurrentEdit(); break;
                    case NavigatorButtonType.CancelEdit: manager.CancelCurrentEdit(); break;
                }
            }
            catch (Exception ex)
            {
                var ne = new NavigatorExceptionEventArgs(ex.Message, ex);
                NavigatorException?.Invoke(this, ne);
                if (ne.ExceptionMode == ExceptionMode.ThrowException) throw;
                if (ne.ExceptionMode == ExceptionMode.DisplayError) MessageBox.Show(ne.ErrorText);
            }
            UpdateText();
        }
        void UpdateText()
        {
            int count = manager == null ? 0 : manager.Count;
            int pos = manager == null ? 0 : manager.Position + 1;
            try { text.Text = TextLocation == NavigatorButtonsTextLocation.None ? "" : string.Format(TextStringFormat ?? "{0} / {1}", pos, count); }
            catch (FormatException) { text.Text = pos + " / " + count; }
            if (Dock == DockStyle.Left || Dock == DockStyle.Right) Width = strip.GetPreferredSize(Size.Empty).Width + 4;
        }
        protected override void Dispose(bool disposing) { if (disposing) tip.Dispose(); base.Dispose(disposing); }
    }

    // ---------------------------------------------------------------- filter control

    /// <summary>Edits a filter over a set of columns; here the criteria text in a text box.</summary>
    public class FilterControl : Control
    {
        /// <summary>
        /// The whole filter is edited as one criteria string in a multiline text box. DevExpress
        /// instead shows a tree of clauses, each edited with its own editor.
        /// </summary>
        readonly TextBox box = new TextBox { Multiline = true, Dock = DockStyle.Fill, ScrollBars = ScrollBars.Vertical };
        readonly Filtering.FilterColumnCollection columns = new Filtering.FilterColumnCollection();
        readonly Filtering.FilterControlViewInfo viewInfo = new Filtering.FilterControlViewInfo();
        bool syncing;
        public event Filtering.FilterChangedEventHandler FilterChanged;
        public FilterControl()
        {
            Controls.Add(box);
            // Typing in a clause changes that clause's value; other typing rebuilds the filter.
            box.TextChanged += (s, e) =>
            {
                if (syncing) return;
                var node = CurrentClause();
                FilterChanged?.Invoke(this, new Filtering.FilterChangedEventArgs(node == null ? Filtering.FilterChangedAction.RebuildWholeTree : Filtering.FilterChangedAction.ValueChanged, node));
            };
            // Right-click offers the filter columns by caption; a pick inserts "[FieldName] = " at the caret.
            var m = box.ContextMenu = viewInfo.columnMenu = new ContextMenu();
            m.Popup += (s, e) =>
            {
                if (m.MenuItems.Count == 0)
                    foreach (var c in columns) { var col = c; m.MenuItems.Add(c.ColumnCaption ?? c.FieldName, (o, a) => box.SelectedText = "[" + col.FieldName + "] = "); }
            };
        }
        /// <summary>The clause of a filter column that the caret stands in: the last "[Field]" before it.</summary>
        Filtering.ClauseNode CurrentClause()
        {
            string t = box.Text.Substring(0, Math.Min(box.SelectionStart, box.Text.Length));
            int open = t.LastIndexOf('['), close = open < 0 ? -1 : t.IndexOf(']', open);
            if (close < 0) return null;
            string field = t.Substring(open + 1, close - open - 1);
            foreach (var c in columns) if (c.FieldName == field) return new Filtering.ClauseNode { FirstOperand = new DevExpress.Data.Filtering.OperandProperty(field) };
            return null;
        }
        public Filtering.FilterColumnCollection FilterColumns { get { return columns; } }
        public Filtering.FilterControlViewInfo FilterViewInfo { get { return viewInfo; } }
        public object SourceControl { get; set; }
        public BorderStyles BorderStyle { get; set; }
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        public string FilterString
        {
            get { return box.Text; }
            set { syncing = true; try { box.Text = value ?? ""; } finally { syncing = false; } FilterChanged?.Invoke(this, new Filtering.FilterChangedEventArgs(Filtering.FilterChangedAction.RebuildWholeTree, null)); }
        }
        public DevExpress.Data.Filtering.CriteriaOperator FilterCriteria
        {
            get { try { return DevExpress.Data.Filtering.CriteriaOperator.Parse(FilterString); } catch (FormatException) { return null; } }
            set { FilterString = DevExpress.Data.Filtering.CriteriaOperator.ToString(value); }
        }
        /// <summary>
        /// Empty here, and SourceControl is only stored, so nothing receives the filter. In
        /// DevExpress this applies the current filter to the source control.
        /// </summary>
        public void ApplyFilter() { }
    }
}

namespace DevExpress.XtraEditors.Filtering
{
    public enum FilterChangedAction { RebuildWholeTree, AddNode, RemoveNode, FieldNameChange, OperationChange, ValueChanged, ClearAll }

    public class Node { public Node ParentNode { get; set; } public LabelInfo LabelInfo { get; } = new LabelInfo(); }
    public class LabelInfo { public void CreateLabelInfoTexts(Node node) { } }
    public class ClauseNode : Node
    {
        public DevExpress.Data.Filtering.OperandProperty FirstOperand { get; set; } = new DevExpress.Data.Filtering.OperandProperty();
        public DevExpress.Data.Filtering.Helpers.ClauseType Operation { get; set; }
    }
    public class FilterChangedEventArgs : EventArgs
    {
        public FilterChangedEventArgs(FilterChangedAction action, Node node) { Action = action; CurrentNode = node; }
        public FilterChangedAction Action { get; private set; }
        public Node CurrentNode { get; private set; }
    }
    public delegate void FilterChangedEventHandler(object sender, FilterChangedEventArgs e);

    public class FilterControlViewInfo
    {
        internal System.Windows.Forms.ContextMenu columnMenu;
        // The column menu is filled on first use; callers clear it when the columns change.
        void ClearColumnMenu() { columnMenu?.MenuItems.Clear(); }
    }

    public class FilterColumn
    {
        public virtual string FieldName { get; protected set; }
        public virtual string ColumnCaption { get; protected set; }
        public virtual Type ColumnType { get; protected set; }
        public virtual RepositoryItem ColumnEditor { get; set; }
        public virtual DevExpress.Data.Filtering.Helpers.FilterColumnClauseClass ClauseClass { get; protected set; }
    }
    public class UnboundFilterColumn : FilterColumn
    {
        public UnboundFilterColumn(string caption, string fieldName, Type type, RepositoryItem editor, DevExpress.Data.Filtering.Helpers.FilterColumnClauseClass clauseClass)
        { ColumnCaption = caption; FieldName = fieldName; ColumnType = type; ColumnEditor = editor; ClauseClass = clauseClass; }
    }
    public class FilterColumnCollection : Collection<FilterColumn>
    {
        public FilterColumn this[string fieldName] { get { return this.FirstOrDefault(c => string.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase)); } }
        public void AddRange(FilterColumn[] columns) { foreach (var c in columns) Add(c); }
    }
}

namespace DevExpress.XtraEditors.Controls
{
    public enum BorderStyles { Default, NoBorder, Simple, Flat, HotFlat, UltraFlat, Style3D, Office2003 }
    public enum TextEditStyles { Standard, DisableTextEditor, HideTextEditor }
    public enum ButtonPredefines { Glyph = -5, Close = -4, Right = -3, Left = -2, Up = -1, Down = 0, OK = 1, Plus = 2, Minus = 3, Redo = 4, Undo = 5, Delete = 6, Search = 7, Clear = 8, SpinUp = 9, SpinDown = 10, SpinRight = 11, SpinLeft = 12, Combo = 13, DropDown = 14, Ellipsis = 15 }
    public enum ExceptionMode { DisplayError, ThrowException, NoAction, Ignore }
    public enum StyleIndeterminate { Unchecked, Checked, Grayed, Inactive }
    public enum EditValueChangedFiringMode { Default, Buffered }
    public enum PopupCloseMode { Normal, Cancel, Immediate, ButtonClick, CloseUpKey }

    public class ChangingEventArgs : CancelEventArgs
    {
        public ChangingEventArgs(object oldValue, object newValue) { OldValue = oldValue; NewValue = newValue; }
        public object OldValue { get; private set; }
        public object NewValue { get; set; }
    }
    public delegate void ChangingEventHandler(object sender, ChangingEventArgs e);

    public class ExceptionEventArgs : EventArgs
    {
        public ExceptionEventArgs(string errorText, Exception exception) { ErrorText = errorText; Exception = exception; ExceptionMode = ExceptionMode.DisplayError; WindowCaption = "Error"; }
        public string ErrorText { get; set; }
        public Exception Exception { get; private set; }
        public ExceptionMode ExceptionMode { get; set; }
        public string WindowCaption { get; set; }
    }

    public class BaseContainerValidateEditorEventArgs : CancelEventArgs
    {
        public BaseContainerValidateEditorEventArgs(object value) { Value = value; Valid = true; }
        public object Value { get; set; }
        public bool Valid { get; set; }
        public string ErrorText { get; set; }
    }
    public delegate void BaseContainerValidateEditorEventHandler(object sender, BaseContainerValidateEditorEventArgs e);

    public class ButtonPressedEventArgs : EventArgs
    {
        public ButtonPressedEventArgs(EditorButton button) { Button = button; }
        public EditorButton Button { get; private set; }
    }
    public delegate void ButtonPressedEventHandler(object sender, ButtonPressedEventArgs e);

    public class ClosedEventArgs : EventArgs
    {
        public ClosedEventArgs(PopupCloseMode mode) { CloseMode = mode; }
        public PopupCloseMode CloseMode { get; private set; }
    }
    public delegate void ClosedEventHandler(object sender, ClosedEventArgs e);

    public class CloseUpEventArgs : EventArgs
    {
        public CloseUpEventArgs(object value, bool accept, PopupCloseMode mode) { Value = value; AcceptValue = accept; CloseMode = mode; }
        public object Value { get; set; }
        public bool AcceptValue { get; set; }
        public PopupCloseMode CloseMode { get; private set; }
    }
    public delegate void CloseUpEventHandler(object sender, CloseUpEventArgs e);

    public class OpenLinkEventArgs : EventArgs
    {
        public OpenLinkEventArgs(object editValue) { EditValue = editValue; }
        public object EditValue { get; set; }
        public bool Handled { get; set; }
    }
    public delegate void OpenLinkEventHandler(object sender, OpenLinkEventArgs e);

    public class QueryCheckStateByValueEventArgs : EventArgs
    {
        public QueryCheckStateByValueEventArgs(object value) { Value = value; }
        public object Value { get; private set; }
        public CheckState CheckState { get; set; }
        public bool Handled { get; set; }
    }
    public delegate void QueryCheckStateByValueEventHandler(object sender, QueryCheckStateByValueEventArgs e);

    public class EditorButton
    {
        public EditorButton() : this(ButtonPredefines.Ellipsis) { }
        public EditorButton(ButtonPredefines kind) { Kind = kind; Enabled = true; Visible = true; Width = -1; }
        /// <summary>
        /// The appearance, image location and image transparency arguments are dropped here, so the
        /// Appearance property keeps a fresh AppearanceObject. DevExpress keeps these settings on
        /// the button.
        /// </summary>
        public EditorButton(ButtonPredefines kind, string caption, int width, bool enabled, bool visible, bool isLeft, ImageLocation imageLocation, Image image, KeyShortcut shortcut, AppearanceObject appearance, string toolTip, object tag, SuperToolTip superTip, bool enableImageTransparency)
            : this(kind) { Caption = caption; Width = width; Enabled = enabled; Visible = visible; IsLeft = isLeft; Image = image; Shortcut = shortcut; ToolTip = toolTip; Tag = tag; SuperTip = superTip; }
        public ButtonPredefines Kind { get; set; }
        public string Caption { get; set; }
        public int Width { get; set; }
        public bool Enabled { get; set; }
        public bool Visible { get; set; }
        public bool IsLeft { get; set; }
        public Image Image { get; set; }
        public KeyShortcut Shortcut { get; set; }
        public string ToolTip { get; set; }
        public object Tag { get; set; }
        public SuperToolTip SuperTip { get; set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        internal string DisplayCaption
        {
            get
            {
                if (!string.IsNullOrEmpty(Caption) || Image != null) return Caption;
                switch (Kind)
                {
                    case ButtonPredefines.Combo: case ButtonPredefines.DropDown: case ButtonPredefines.Down: return "\u25BE";
                    case ButtonPredefines.Ellipsis: return "...";
                    case ButtonPredefines.Delete: case ButtonPredefines.Close: case ButtonPredefines.Clear: return "X";
                    case ButtonPredefines.Plus: return "+";
                    case ButtonPredefines.Minus: return "-";
                    case ButtonPredefines.OK: return "OK";
                    case ButtonPredefines.Search: return "?";
                    default: return "";
                }
            }
        }
    }

    public class EditorButtonCollection : Collection<EditorButton>
    {
        internal Action Changed;
        public void AddRange(EditorButton[] buttons) { foreach (var b in buttons) Add(b); }
        protected override void InsertItem(int index, EditorButton item) { base.InsertItem(index, item); Changed?.Invoke(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Changed?.Invoke(); }
        protected override void ClearItems() { base.ClearItems(); Changed?.Invoke(); }
    }

    public class ComboBoxItemCollection : Collection<object>
    {
        internal Action Changed;
        int updating;
        public void AddRange(IEnumerable items) { BeginUpdate(); foreach (var i in items) Add(i); EndUpdate(); }
        public void BeginUpdate() { updating++; }
        public void EndUpdate() { if (--updating <= 0) { updating = 0; Changed?.Invoke(); } }
        protected override void InsertItem(int index, object item) { base.InsertItem(index, item); if (updating == 0) Changed?.Invoke(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); if (updating == 0) Changed?.Invoke(); }
        protected override void ClearItems() { base.ClearItems(); if (updating == 0) Changed?.Invoke(); }
        protected override void SetItem(int index, object item) { base.SetItem(index, item); if (updating == 0) Changed?.Invoke(); }
    }

    public class ImageComboBoxItem
    {
        public ImageComboBoxItem() { }
        public ImageComboBoxItem(string description, object value, int imageIndex) { Description = description; Value = value; ImageIndex = imageIndex; }
        public ImageComboBoxItem(string description, object value) : this(description, value, -1) { }
        public ImageComboBoxItem(object value) : this(Convert.ToString(value), value, -1) { }
        public string Description { get; set; }
        public object Value { get; set; }
        public int ImageIndex { get; set; }
        public override string ToString() { return Description; }
    }
    public class ImageComboBoxItemCollection : ComboBoxItemCollection
    {
        public ImageComboBoxItem GetItem(object value)
        {
            foreach (var i in this) if (i is ImageComboBoxItem ic && Equals(ic.Value, value)) return ic;
            return null;
        }
        public void Add(string description, object value, int imageIndex) { Add(new ImageComboBoxItem(description, value, imageIndex)); }
    }

    public class RadioGroupItem
    {
        public RadioGroupItem() { Enabled = true; }
        public RadioGroupItem(object value, string description) : this() { Value = value; Description = description; }
        public RadioGroupItem(object value, string description, bool enabled) : this(value, description) { Enabled = enabled; }
        public object Value { get; set; }
        public string Description { get; set; }
        public bool Enabled { get; set; }
    }
    public class RadioGroupItemCollection : Collection<RadioGroupItem>
    {
        internal Action Changed;
        public void AddRange(RadioGroupItem[] items) { foreach (var i in items) Add(i); }
        protected override void InsertItem(int index, RadioGroupItem item) { base.InsertItem(index, item); Changed?.Invoke(); }
        protected override void ClearItems() { base.ClearItems(); Changed?.Invoke(); }
    }

    public class LookUpColumnInfo
    {
        public LookUpColumnInfo() { Visible = true; }
        public LookUpColumnInfo(string fieldName) : this() { FieldName = fieldName; Caption = fieldName; }
        public LookUpColumnInfo(string fieldName, int width) : this(fieldName) { Width = width; }
        public LookUpColumnInfo(string fieldName, string caption) : this(fieldName) { Caption = caption; }
        public LookUpColumnInfo(string fieldName, int width, string caption) : this(fieldName, width) { Caption = caption; }
        public LookUpColumnInfo(string fieldName, string caption, int width) : this(fieldName, width) { Caption = caption; }
        public LookUpColumnInfo(string fieldName, string caption, int width, FormatType formatType, string formatString, bool visible, HorzAlignment alignment)
            : this(fieldName, width) { Caption = caption; FormatType = formatType; FormatString = formatString; Visible = visible; Alignment = alignment; }
        public LookUpColumnInfo(string fieldName, string caption, int width, FormatType formatType, string formatString, bool visible, HorzAlignment alignment, DevExpress.Data.ColumnSortOrder sortOrder)
            : this(fieldName, caption, width, formatType, formatString, visible, alignment) { SortOrder = sortOrder; }
        public string FieldName { get; set; }
        public string Caption { get; set; }
        public int Width { get; set; }
        public FormatType FormatType { get; set; }
        public string FormatString { get; set; }
        public bool Visible { get; set; }
        public HorzAlignment Alignment { get; set; }
        public DevExpress.Data.ColumnSortOrder SortOrder { get; set; }
    }
    public class LookUpColumnInfoCollection : Collection<LookUpColumnInfo>
    {
        public void AddRange(LookUpColumnInfo[] items) { foreach (var i in items) Add(i); }
        public LookUpColumnInfo this[string fieldName] { get { return this.FirstOrDefault(c => c.FieldName == fieldName); } }
    }

    /// <summary>Items of a ListBoxControl (the ListBox's own items).</summary>
    public class ListBoxItemCollection : IList
    {
        readonly BaseListBoxControl owner;
        internal ListBoxItemCollection(BaseListBoxControl owner) { this.owner = owner; }
        ListBox.ObjectCollection Items { get { return owner.BaseItems; } }
        public object this[int index] { get { return Items[index]; } set { Items[index] = value; } }
        public int Count { get { return Items.Count; } }
        public int Add(object item) { return Items.Add(item); }
        public void AddRange(object[] items) { Items.AddRange(items); }
        public void Insert(int index, object item) { Items.Insert(index, item); }
        public void Remove(object item) { Items.Remove(item); }
        public void RemoveAt(int index) { Items.RemoveAt(index); }
        public void Clear() { Items.Clear(); }
        public bool Contains(object item) { return Items.Contains(item); }
        public int IndexOf(object item) { return Items.IndexOf(item); }
        public void BeginUpdate() { owner.BeginUpdate(); }
        public void EndUpdate() { owner.EndUpdate(); }
        public IEnumerator GetEnumerator() { return Items.GetEnumerator(); }
        public bool IsReadOnly { get { return false; } }
        public bool IsFixedSize { get { return false; } }
        public void CopyTo(Array array, int index) { ((ICollection)Items).CopyTo(array, index); }
        public bool IsSynchronized { get { return false; } }
        public object SyncRoot { get { return this; } }
    }

    /// <summary>Localized strings of the editors; derived localizers override GetLocalizedString.</summary>
    public class Localizer
    {
        static Localizer active = new Localizer();
        public static Localizer Active { get { return active; } set { active = value ?? new Localizer(); } }
        public virtual string Language { get { return "English"; } }
        /// <summary>
        /// Apart from the navigator format, each string is built from the id's words by
        /// DefaultText.Of. The library instead returns its own English texts.
        /// </summary>
        public virtual string GetLocalizedString(StringId id) { return id == StringId.NavigatorTextStringFormat ? "Record {0} of {1}" : DevExpress.Utils.Localization.DefaultText.Of(id.ToString()); }
    }
}

namespace DevExpress.Utils.Localization
{
    static class DefaultText
    {
        /// <summary>The id's words ("NavigatorNextButtonHint" gives "Navigator next button hint").</summary>
        public static string Of(string id)
        {
            var sb = new System.Text.StringBuilder();
            for (int i = 0; i < id.Length; i++)
            {
                if (i > 0 && char.IsUpper(id[i]) && !char.IsUpper(id[i - 1])) sb.Append(' ').Append(char.ToLowerInvariant(id[i]));
                else sb.Append(id[i]);
            }
            return sb.ToString();
        }
    }
}

namespace DevExpress.XtraEditors.Drawing
{
    public class BaseEditPainter { }
    public class TextEditPainter : BaseEditPainter { }
    public class ButtonEditPainter : TextEditPainter { public ButtonEditPainter() { } }
}

namespace DevExpress.XtraEditors.ViewInfo
{
    public class BaseEditViewInfo { public BaseEditViewInfo(RepositoryItem item) { Item = item; } public RepositoryItem Item { get; private set; } }
    public class TextEditViewInfo : BaseEditViewInfo { public TextEditViewInfo(RepositoryItem item) : base(item) { } }
    public class ButtonEditViewInfo : TextEditViewInfo { public ButtonEditViewInfo(RepositoryItem item) : base(item) { } }
    public class PopupBaseEditViewInfo : ButtonEditViewInfo { public PopupBaseEditViewInfo(RepositoryItem item) : base(item) { } }
    public class PopupContainerEditViewInfo : PopupBaseEditViewInfo { public PopupContainerEditViewInfo(RepositoryItem item) : base(item) { } }
    public class ComboBoxViewInfo : PopupBaseEditViewInfo { public ComboBoxViewInfo(RepositoryItem item) : base(item) { } }
    public class LookUpEditBaseViewInfo : PopupBaseEditViewInfo { public LookUpEditBaseViewInfo(RepositoryItem item) : base(item) { } }
    public class GridLookUpEditBaseViewInfo : LookUpEditBaseViewInfo { public GridLookUpEditBaseViewInfo(RepositoryItem item) : base(item) { } }
}

namespace DevExpress.XtraEditors.Registrator
{
    [AttributeUsage(AttributeTargets.Class)]
    public class UserRepositoryItemAttribute : Attribute
    {
        public UserRepositoryItemAttribute(string registerMethodName) { RegisterMethodName = registerMethodName; }
        public string RegisterMethodName { get; private set; }
    }

    /// <summary>Ties an editor name to its editor and repository item types.</summary>
    public class EditorClassInfo
    {
        public EditorClassInfo(string name, Type editorType, Type propertiesType, Type viewInfoType, DevExpress.XtraEditors.Drawing.BaseEditPainter painter, bool designTimeVisible)
            : this(name, editorType, propertiesType, viewInfoType, painter, designTimeVisible, null) { }
        public EditorClassInfo(string name, Type editorType, Type propertiesType, Type viewInfoType, DevExpress.XtraEditors.Drawing.BaseEditPainter painter, bool designTimeVisible, Image image)
        { Name = name; EditorType = editorType; PropertiesType = propertiesType; ViewInfoType = viewInfoType; Painter = painter; DesignTimeVisible = designTimeVisible; Image = image; }
        public string Name { get; private set; }
        public Type EditorType { get; private set; }
        public Type PropertiesType { get; private set; }
        public Type ViewInfoType { get; private set; }
        public DevExpress.XtraEditors.Drawing.BaseEditPainter Painter { get; private set; }
        public bool DesignTimeVisible { get; private set; }
        public Image Image { get; private set; }
        public RepositoryItem CreateRepositoryItem() { return (RepositoryItem)Activator.CreateInstance(PropertiesType); }
        public BaseEdit CreateEditor() { return (BaseEdit)Activator.CreateInstance(EditorType); }
    }

    public class EditorClassInfoCollection : Collection<EditorClassInfo>
    {
        public EditorClassInfo this[string name] { get { return this.LastOrDefault(i => i.Name == name); } }
        public bool Contains(string name) { return this[name] != null; }
    }

    public class EditorRegistrationInfo
    {
        public static EditorRegistrationInfo Default { get; } = new EditorRegistrationInfo();
        public EditorClassInfoCollection Editors { get; } = new EditorClassInfoCollection();
    }
}
