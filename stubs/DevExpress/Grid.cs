// Stands in for DevExpress WinForms (DevExpress.XtraGrid and its Views, Columns, Registrator,
// Menu, Handler, ViewInfo and Drawing namespaces): a GridControl shows its main view's rows and
// columns in a DataGridView (virtual mode) from its DataSource; the view's data controller
// filters and sorts them, and the view's handler gets the grid's keys. Only the types and members
// this project calls, written from those callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using DevExpress.Data;
using DevExpress.Data.Filtering;
using DevExpress.Data.Helpers;
using DevExpress.Utils;
using DevExpress.Utils.Menu;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Registrator;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;

namespace DevExpress.XtraGrid
{
    /// <summary>
    /// Grid views are shown in a DataGridView in virtual mode. A view's columns become surface
    /// columns, and each cell's text is fetched on demand from the view's data controller. Edited
    /// text is converted to the field's type and written back through the field's property
    /// descriptor. A view reaches the surface only while it is the grid's MainView: Attach hooks
    /// the surface events and Detach unhooks them. The syncing flag keeps the focused row, the
    /// surface's current cell and the bound CurrencyManager's position in step without each change
    /// echoing back. Sort changes go into the controller's sort and then a surface refresh, and the
    /// filter string goes to the controller's FilterExpression.
    /// </summary>
    public enum ColumnSortMode { Default, Value, DisplayText, Custom }

    public class GridSummaryItem
    {
        public string FieldName { get; set; }
        public SummaryItemType SummaryType { get; set; }
        public string DisplayFormat { get; set; }
        /// <summary>
        /// SummaryValue is always null in this stub, whereas DevExpress gives the value it has
        /// calculated over the rows.
        /// </summary>
        public virtual object SummaryValue { get { return null; } }
    }
    public class GridGroupSummaryItem : GridSummaryItem
    {
        public GridGroupSummaryItem() { }
        /// <summary>
        /// showInColumn is ignored here, while DevExpress shows the group summary under that column
        /// in the group footer.
        /// </summary>
        public GridGroupSummaryItem(SummaryItemType type, string fieldName, GridColumn showInColumn) { SummaryType = type; FieldName = fieldName; }
    }

    public class ViewCollection : Collection<BaseView>
    {
        readonly GridControl grid;
        internal ViewCollection(GridControl grid) { this.grid = grid; }
        public void AddRange(BaseView[] views) { foreach (var v in views) if (!Contains(v)) Add(v); }
        protected override void InsertItem(int index, BaseView item) { base.InsertItem(index, item); item.SetGridControl(grid); }
    }

    /// <summary>The DataGridView that draws a view.</summary>
    internal class GridSurface : DataGridView
    {
        internal ColumnView View;
        public GridSurface()
        {
            VirtualMode = true;
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            AllowUserToResizeRows = false;
            RowHeadersWidth = 24;
            SelectionMode = DataGridViewSelectionMode.CellSelect;
            BackgroundColor = SystemColors.Window;
            AutoGenerateColumns = false;
            EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2;
            ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            ColumnHeadersHeight = 22;
        }
        // Mono ends the edit on leaving, before the click that left focuses its control, and the focus goes with the editor: hand it on.
        protected override void OnLeave(EventArgs e)
        {
            bool editorFocused = EditingControl != null && EditingControl.ContainsFocus;
            base.OnLeave(e);
            var form = FindForm();
            if (editorFocused && form != null)
                BeginInvoke((Action)(() => { Control c = form; while (c is ContainerControl cc && cc.ActiveControl != null) c = cc.ActiveControl; if (!form.ContainsFocus) c.Focus(); }));
        }
        // The surface raises no CellMouseDown for a row header; its view takes the click after the surface's own selection.
        // The surface selects on any button: a right click on a selected cell or on a row that holds one keeps the selection.
        protected override void OnMouseDown(MouseEventArgs e)
        {
            var hit = HitTest(e.X, e.Y);
            bool keep = e.Button == MouseButtons.Right && hit.RowIndex >= 0 && (hit.Type == DataGridViewHitTestType.Cell ? this[hit.ColumnIndex, hit.RowIndex].Selected
                : hit.Type == DataGridViewHitTestType.RowHeader && Rows[hit.RowIndex].Cells.Cast<DataGridViewCell>().Any(c => c.Selected));
            var rows = keep ? SelectedRows.Cast<DataGridViewRow>().ToList() : null;
            var cells = keep ? SelectedCells.Cast<DataGridViewCell>().ToList() : null;
            base.OnMouseDown(e);
            if (keep && SelectionMode == DataGridViewSelectionMode.FullRowSelect) foreach (var r in rows) r.Selected = true;
            else if (keep) foreach (var c in cells) c.Selected = true;
            if (View != null && hit.Type == DataGridViewHitTestType.RowHeader) View.OnIndicatorMouseDown(hit.RowIndex, keep);
        }
        protected override bool ProcessDataGridViewKey(KeyEventArgs e)
        {
            if (View != null)
            {
                View.RaiseKeyDown(e);
                if (e.Handled) return true;
            }
            // Mono's Escape drops the editor without focusing the surface again.
            bool editing = IsCurrentCellInEditMode;
            bool done = base.ProcessDataGridViewKey(e);
            if (editing && !IsCurrentCellInEditMode && !ContainsFocus) Focus();
            return done;
        }
    }

    /// <summary>Shows a view (GridView, BandedGridView) of DataSource's rows.</summary>
    public class GridControl : Control, ISupportInitialize
    {
        public const int InvalidRowHandle = int.MinValue;
        public const int NewItemRowHandle = -2147483647;
        public const int AutoFilterRowHandle = -2147483646;

        internal readonly GridSurface Surface = new GridSurface { Dock = DockStyle.Fill };
        internal readonly Panel FilterRow = new Panel { Dock = DockStyle.Top, Height = 22, Visible = false };
        readonly ViewCollection views;
        readonly InfoCollection availableViews = new InfoCollection();
        object dataSource; string dataMember;
        BaseView mainView;
        int initCount;
        bool loaded;
        public event KeyEventHandler EditorKeyDown;
        public event EventHandler Load;
        public event EventHandler DataSourceChanged;

        public GridControl()
        {
            views = new ViewCollection(this);
            Controls.Add(Surface);
            Controls.Add(FilterRow);
            Size = new Size(400, 200);
            Surface.EditingControlShowing += (s, e) =>
            {
                e.Control.KeyDown -= OnEditorKeyDown;
                e.Control.KeyDown += OnEditorKeyDown;
                ShowEditorButtons(e.Control);
            };
            Surface.MouseDown += (s, e) => OnMouseDown(e);
            Surface.MouseUp += (s, e) => OnMouseUp(e);
            Surface.MouseClick += (s, e) => OnMouseClick(e);
            Surface.DoubleClick += (s, e) => OnDoubleClick(e);
            Surface.KeyDown += (s, e) => OnKeyDown(e);
            Surface.KeyUp += (s, e) => OnKeyUp(e);
            Surface.KeyPress += (s, e) => OnKeyPress(e);
            RegisterAvailableViewsCore(availableViews);
            MainView = CreateDefaultView();
        }
        void OnEditorKeyDown(object sender, KeyEventArgs e) { EditorKeyDown?.Invoke(this, e); }
        // A button-edit column's in-place editor shows the column editor's buttons; a click raises its ButtonClick.
        void ShowEditorButtons(Control editor)
        {
            foreach (var old in editor.Controls.OfType<Button>().Where(b => b.Tag is EditorButton).ToArray()) { editor.Controls.Remove(old); old.Dispose(); }
            var item = (Surface.CurrentCell?.OwningColumn?.Tag as GridColumn)?.ColumnEdit as RepositoryItemButtonEdit;
            if (item == null || item is RepositoryItemHyperLinkEdit) return;
            foreach (var eb in item.Buttons.Cast<EditorButton>().Where(b => b.Visible))
            {
                var b = new Button { Tag = eb, Text = string.IsNullOrEmpty(eb.Caption) ? "..." : eb.Caption, Dock = DockStyle.Right, Enabled = eb.Enabled, FlatStyle = FlatStyle.Flat, Padding = Padding.Empty, Cursor = Cursors.Default };
                b.Width = TextRenderer.MeasureText(b.Text, b.Font).Width + 8;
                b.Click += (s, e) => item.RaiseButtonClick(this, new ButtonPressedEventArgs(eb));
                editor.Controls.Add(b);
            }
        }

        protected virtual void RegisterAvailableViewsCore(InfoCollection collection)
        {
            // Only GridView and BandedGridView are registered in this stub, so CreateView with any
            // other name, such as CardView, throws ArgumentException. DevExpress registers its
            // other views as well.
            collection.Add(new GridInfoRegistrator());
            collection.Add(new BandedGridInfoRegistrator());
        }
        protected virtual BaseView CreateDefaultView() { return CreateView("GridView"); }
        public BaseView CreateView(string name)
        {
            var reg = availableViews[name];
            if (reg == null) throw new ArgumentException("No view is registered under the name " + name);
            return reg.CreateView(this);
        }
        internal BaseInfoRegistrator RegistratorOf(string viewName) { return availableViews[viewName]; }
        public InfoCollection AvailableViews { get { return availableViews; } }

        public ViewCollection ViewCollection { get { return views; } }
        public ViewCollection Views { get { return views; } }
        public BaseView MainView
        {
            get { return mainView; }
            set
            {
                if (mainView == value || value == null) return;
                var old = mainView;
                if (old != null && old.IsDefaultView) views.Remove(old);
                mainView = value;
                if (!views.Contains(value)) views.Insert(0, value);
                value.SetGridControl(this);
                if (old != null) old.Detach();
                mainView.Attach();
            }
        }
        public BaseView DefaultView { get { return mainView; } }
        public object DataSource
        {
            get { return dataSource; }
            set
            {
                dataSource = value;
                foreach (var v in views.OfType<ColumnView>()) v.OnDataSourceChanged();
                DataSourceChanged?.Invoke(this, EventArgs.Empty);
            }
        }
        public string DataMember { get { return dataMember; } set { dataMember = value; DataSource = dataSource; } }
        public RepositoryItemCollection RepositoryItems { get; } = new RepositoryItemCollection();
        public object MenuManager { get; set; }
        public bool ServerMode { get; set; }
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel();
        public bool IsLoading { get { return initCount > 0; } }
        public void BeginInit() { initCount++; }
        public void EndInit()
        {
            if (initCount > 0) initCount--;
            if (initCount == 0) foreach (var v in views.ToArray()) v.EndInitByGrid();
        }
        public void ForceInitialize() { foreach (var v in views.ToArray()) v.EndInitByGrid(); }
        public void RefreshDataSource() { foreach (var v in views.OfType<ColumnView>()) v.RefreshData(); }
        /// <summary>
        /// BeginUpdate holds nothing back here, and EndUpdate only reloads the views' data.
        /// DevExpress locks the grid's repainting between the two calls.
        /// </summary>
        public void BeginUpdate() { }
        public void EndUpdate() { RefreshDataSource(); }
        public void ShowPrintPreview() { (mainView as ColumnView)?.ShowPrintPreview(); }
        public void ExportToXls(string path) { (mainView as ColumnView)?.ExportToXls(path); }
        /// <summary>
        /// A list that loads itself is first asked for its rows once the form has been shown, after
        /// the Load events of the form and its controls, as DevExpress's grid loads when first displayed.
        /// </summary>
        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            if (!loaded) { loaded = true; if (initCount == 0) ForceInitialize(); Load?.Invoke(this, EventArgs.Empty); BeginInvoke((Action)(() => (mainView as ColumnView)?.ApplyServerSort())); }
        }
        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); Surface.Focus(); }
        /// <summary>Bound before it had a binding context, the views take the source's position now.</summary>
        protected override void OnBindingContextChanged(EventArgs e)
        {
            base.OnBindingContextChanged(e);
            if (dataSource != null && BindingContext != null) foreach (var v in views.OfType<ColumnView>()) v.OnDataSourceChanged();
        }
        protected override void Dispose(bool disposing)
        {
            if (disposing) foreach (var v in views.ToArray()) v.Dispose();
            base.Dispose(disposing);
        }
    }
}

namespace DevExpress.XtraGrid.Registrator
{
    public abstract class BaseInfoRegistrator
    {
        public abstract string ViewName { get; }
        public virtual BaseView CreateView(GridControl grid) { return null; }
        public virtual DevExpress.XtraGrid.Views.Base.ViewInfo.BaseViewInfo CreateViewInfo(BaseView view) { return new DevExpress.XtraGrid.Views.Base.ViewInfo.BaseViewInfo(view); }
        public virtual DevExpress.XtraGrid.Views.Base.Handler.BaseViewHandler CreateHandler(BaseView view) { return new DevExpress.XtraGrid.Views.Base.Handler.BaseViewHandler(view); }
        public virtual BaseViewPainter CreatePainter(BaseView view) { return new BaseViewPainter(view); }
    }

    public class GridInfoRegistrator : BaseInfoRegistrator
    {
        public override string ViewName { get { return "GridView"; } }
        public override BaseView CreateView(GridControl grid) { return new GridView(grid); }
        public override DevExpress.XtraGrid.Views.Base.ViewInfo.BaseViewInfo CreateViewInfo(BaseView view) { return new GridViewInfo((GridView)view); }
        public override DevExpress.XtraGrid.Views.Base.Handler.BaseViewHandler CreateHandler(BaseView view) { return new DevExpress.XtraGrid.Views.Grid.Handler.GridHandler((GridView)view); }
        public override BaseViewPainter CreatePainter(BaseView view) { return new DevExpress.XtraGrid.Views.Grid.Drawing.GridPainter((GridView)view); }
    }

    public class BandedGridInfoRegistrator : GridInfoRegistrator
    {
        public override string ViewName { get { return "BandedGridView"; } }
        public override BaseView CreateView(GridControl grid) { return new DevExpress.XtraGrid.Views.BandedGrid.BandedGridView(grid); }
        public override DevExpress.XtraGrid.Views.Base.Handler.BaseViewHandler CreateHandler(BaseView view) { return new DevExpress.XtraGrid.Views.BandedGrid.Handler.BandedGridHandler((DevExpress.XtraGrid.Views.BandedGrid.BandedGridView)view); }
    }

    public class InfoCollection : Collection<BaseInfoRegistrator>
    {
        public BaseInfoRegistrator this[string viewName] { get { return this.LastOrDefault(r => r.ViewName == viewName); } }
    }
}

namespace DevExpress.XtraGrid.Menu
{
    public class GridViewMenu : DXPopupMenu
    {
        public GridViewMenu(GridView view) { View = view; }
        public GridView View { get; private set; }
    }
    public class GridViewColumnMenu : GridViewMenu
    {
        public GridViewColumnMenu(GridView view, GridColumn column) : base(view) { Column = column; }
        public GridColumn Column { get; private set; }
    }
}

namespace DevExpress.XtraGrid.Columns
{
    public enum FixedStyle { None, Left, Right }
    public enum AutoFilterCondition { Default, Like, Equals, Contains, BeginsWith }

    public class OptionsColumn
    {
        public bool AllowEdit { get; set; } = true;
        public bool ReadOnly { get; set; }
        public bool AllowFocus { get; set; } = true;
        public bool FixedWidth { get; set; }
        public bool AllowMove { get; set; } = true;
        public DefaultBoolean AllowSort { get; set; } = DefaultBoolean.Default;
        public DefaultBoolean AllowGroup { get; set; } = DefaultBoolean.Default;
    }
    public class OptionsColumnFilter
    {
        public bool AllowAutoFilter { get; set; } = true;
        public bool AllowFilter { get; set; } = true;
        public bool ImmediateUpdateAutoFilter { get; set; } = true;
        public AutoFilterCondition AutoFilterCondition { get; set; }
        public FilterPopupMode FilterPopupMode { get; set; }
    }
    public enum FilterPopupMode { Default, List, CheckedList, Date, DateSmart, DateAlt }

    /// <summary>A column of a view: the field it shows and how.</summary>
    [DesignTimeVisible(false), ToolboxItem(false)]
    public class GridColumn : Component
    {
        string fieldName, caption, name; bool visible; int visibleIndex = -1, width = 75; RepositoryItem columnEdit; FixedStyle fixedStyle;
        internal ColumnView view;
        public GridColumn() { }
        public ColumnView View { get { return view; } }
        public string FieldName { get { return fieldName; } set { fieldName = value; view?.LayoutChanged(); } }
        public string Caption { get { return caption; } set { caption = value; view?.LayoutChanged(); } }
        public string Name { get { return name ?? Site?.Name ?? ("col" + fieldName); } set { name = value; } }
        public bool Visible
        {
            get { return visible; }
            set
            {
                if (visible == value) return;
                visible = value;
                if (view != null && !view.loadingColumns)
                {
                    if (value && visibleIndex < 0) visibleIndex = view.Columns.Count(c => c.Visible) - 1;
                    if (!value) visibleIndex = -1;
                }
                view?.LayoutChanged();
            }
        }
        public int VisibleIndex
        {
            // The position among the visible columns, as hiding or showing a column renumbers the others.
            get { return !visible ? -1 : view == null || view.loadingColumns ? visibleIndex : view.Columns.Where(c => c.visible).OrderBy(c => c.visibleIndex).ToList().IndexOf(this); }
            set { visibleIndex = value; visible = value >= 0; view?.LayoutChanged(); }
        }
        public int Width { get { return width; } set { width = value; view?.LayoutChanged(); } }
        public int MinWidth { get; set; } = 20;
        public object Tag { get; set; }
        public bool ReadOnly { get { return OptionsColumn.ReadOnly; } }
        public int ColumnHandle { get { return view == null ? -1 : view.ColumnHandleOf(this); } }
        public int AbsoluteIndex { get { return view == null ? -1 : view.Columns.IndexOf(this); } }
        public FixedStyle Fixed { get { return fixedStyle; } set { fixedStyle = value; view?.LayoutChanged(); } }
        public ColumnSortOrder SortOrder
        {
            get { var s = view?.SortInfo.FirstOrDefault(i => i.Column == this); return s == null ? ColumnSortOrder.None : s.SortOrder; }
            set { view?.SetColumnSort(this, value); }
        }
        public ColumnSortMode SortMode { get; set; }
        int groupIndex = -1;
        public int GroupIndex { get { return groupIndex; } set { if (groupIndex == value) return; groupIndex = value; view?.SortGroupsFirst(this); } }
        public DevExpress.Data.UnboundColumnType UnboundType { get; set; }
        public RepositoryItem ColumnEdit
        {
            get { return columnEdit; }
            set { columnEdit = value; value?.Connect(this); view?.LayoutChanged(); }
        }
        public RepositoryItem RealColumnEdit { get { return columnEdit; } }
        public Type ColumnType
        {
            get
            {
                var pd = view?.PropertyOf(fieldName);
                return pd != null ? pd.PropertyType : typeof(object);
            }
        }
        public OptionsColumn OptionsColumn { get; } = new OptionsColumn();
        public OptionsColumnFilter OptionsFilter { get; } = new OptionsColumnFilter();
        public AppearanceObject AppearanceCell { get; } = new AppearanceObject();
        public AppearanceObject AppearanceHeader { get; } = new AppearanceObject();
        public FormatInfo DisplayFormat { get; } = new FormatInfo();
        public string ToolTip { get; set; }
        public object FilterInfo { get; set; }
        public SummaryItemType SummaryType { get; set; }
        public string GetTextCaption() { return string.IsNullOrEmpty(caption) ? SplitName(fieldName) : caption; }
        /// <summary>
        /// SplitName returns the field name unchanged. DevExpress builds a caption from a field
        /// name by splitting it into words, as FirstName into First Name.
        /// </summary>
        internal static string SplitName(string s) { return s ?? ""; }
        /// <summary>
        /// BestFit does nothing in this stub, while DevExpress resizes the column to fit its header
        /// and cell text.
        /// </summary>
        public void BestFit() { }
        public override string ToString() { return GetTextCaption(); }
    }

    public class GridColumnCollection : Collection<GridColumn>, IEnumerable<GridColumn>
    {
        readonly ColumnView view;
        public GridColumnCollection(ColumnView view) { this.view = view; }
        protected virtual GridColumn CreateColumn() { return new GridColumn(); }
        public ColumnView View { get { return view; } }
        public GridColumn this[string fieldName] { get { return ColumnByFieldName(fieldName) ?? ColumnByName(fieldName); } }
        public GridColumn ColumnByFieldName(string fieldName) { return this.FirstOrDefault(c => string.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase)); }
        public GridColumn ColumnByName(string name) { return this.FirstOrDefault(c => c.Name == name); }
        public GridColumn AddField(string fieldName)
        {
            var c = CreateColumn(); c.FieldName = fieldName; c.Caption = fieldName; Add(c); return c;
        }
        public GridColumn AddVisible(string fieldName) { var c = AddField(fieldName); c.Visible = true; return c; }
        public GridColumn AddVisible(string fieldName, string caption) { var c = AddVisible(fieldName); c.Caption = caption; return c; }
        public GridColumn Add() { var c = CreateColumn(); Add(c); return c; }
        public void AddRange(GridColumn[] columns)
        {
            if (view != null) view.loadingColumns = true;
            try { foreach (var c in columns) Add(c); } finally { if (view != null) view.loadingColumns = false; }
            view?.LayoutChanged();
        }
        internal GridColumn CreateFor(string fieldName)
        {
            var c = CreateColumn(); c.FieldName = fieldName; return c;
        }
        protected override void InsertItem(int index, GridColumn item) { item.view = view; base.InsertItem(index, item); view?.LayoutChanged(); }
        protected override void RemoveItem(int index) { this[index].view = null; base.RemoveItem(index); view?.LayoutChanged(); }
        protected override void ClearItems() { foreach (var c in this) c.view = null; base.ClearItems(); view?.LayoutChanged(); }
        public int VisibleIndex { get { return -1; } }
    }

    public class GridColumnSortInfo
    {
        public GridColumnSortInfo(GridColumn column, ColumnSortOrder sortOrder) { Column = column; SortOrder = sortOrder; }
        public GridColumn Column { get; private set; }
        public ColumnSortOrder SortOrder { get; set; }
    }

    public class GridColumnSortInfoCollection : Collection<GridColumnSortInfo>
    {
        internal Action Changed;
        public void AddRange(GridColumnSortInfo[] items) { foreach (var i in items) Items.Add(i); Changed?.Invoke(); }
        public void ClearAndAddRange(GridColumnSortInfo[] items) { Items.Clear(); AddRange(items); }
        protected override void InsertItem(int index, GridColumnSortInfo item) { base.InsertItem(index, item); Changed?.Invoke(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Changed?.Invoke(); }
        protected override void ClearItems() { base.ClearItems(); Changed?.Invoke(); }
        public GridColumnSortInfo this[GridColumn column] { get { return this.FirstOrDefault(i => i.Column == column); } }
    }

    public class GridColumnReadOnlyCollection : ReadOnlyCollection<GridColumn>
    {
        public GridColumnReadOnlyCollection(IList<GridColumn> list) : base(list) { }
    }
}

namespace DevExpress.XtraGrid.Views.Base
{
    public enum ShowFilterPanelMode { Default, ShowAlways, Never }

    public class BaseViewPainter
    {
        public BaseViewPainter(BaseView view) { View = view; }
        public BaseView View { get; private set; }
    }

    public class CellValueChangedEventArgs : EventArgs
    {
        public CellValueChangedEventArgs(int rowHandle, GridColumn column, object value) { RowHandle = rowHandle; Column = column; Value = value; }
        public int RowHandle { get; private set; }
        public GridColumn Column { get; private set; }
        public object Value { get; private set; }
    }
    public delegate void CellValueChangedEventHandler(object sender, CellValueChangedEventArgs e);

    public class ColumnEventArgs : EventArgs
    {
        public ColumnEventArgs(GridColumn column) { Column = column; }
        public GridColumn Column { get; private set; }
    }
    public delegate void ColumnEventHandler(object sender, ColumnEventArgs e);

    public class FocusedColumnChangedEventArgs : EventArgs
    {
        public FocusedColumnChangedEventArgs(GridColumn prev, GridColumn focused) { PrevFocusedColumn = prev; FocusedColumn = focused; }
        public GridColumn PrevFocusedColumn { get; private set; }
        public GridColumn FocusedColumn { get; private set; }
    }
    public delegate void FocusedColumnChangedEventHandler(object sender, FocusedColumnChangedEventArgs e);

    public class FocusedRowChangedEventArgs : EventArgs
    {
        public FocusedRowChangedEventArgs(int prev, int focused) { PrevFocusedRowHandle = prev; FocusedRowHandle = focused; }
        public int PrevFocusedRowHandle { get; private set; }
        public int FocusedRowHandle { get; private set; }
    }
    public delegate void FocusedRowChangedEventHandler(object sender, FocusedRowChangedEventArgs e);

    public class GridCell
    {
        public GridCell(int rowHandle, GridColumn column) { RowHandle = rowHandle; Column = column; }
        public int RowHandle { get; private set; }
        public GridColumn Column { get; private set; }
    }

    public class InvalidRowExceptionEventArgs : ExceptionEventArgs
    {
        public InvalidRowExceptionEventArgs(int rowHandle, string errorText, Exception ex) : base(errorText, ex) { RowHandle = rowHandle; }
        public int RowHandle { get; private set; }
        public object Row { get; set; }
    }
    public delegate void InvalidRowExceptionEventHandler(object sender, InvalidRowExceptionEventArgs e);

    public class ValidateRowEventArgs : EventArgs
    {
        public ValidateRowEventArgs(int rowHandle, object row) { RowHandle = rowHandle; Row = row; Valid = true; }
        public int RowHandle { get; private set; }
        public object Row { get; private set; }
        public bool Valid { get; set; }
        public string ErrorText { get; set; }
    }
    public delegate void ValidateRowEventHandler(object sender, ValidateRowEventArgs e);

    public class ViewFilter
    {
        readonly ColumnView view;
        internal ViewFilter(ColumnView view) { this.view = view; }
        /// <summary>
        /// Criteria is parsed again from ActiveFilterString on every read. Count is only 0 or 1
        /// here, while DevExpress counts one filter item per filtered column.
        /// </summary>
        public CriteriaOperator Criteria { get { try { return CriteriaOperator.Parse(view.ActiveFilterString); } catch (FormatException) { return null; } } }
        public int Count { get { return ReferenceEquals(Criteria, null) ? 0 : 1; } }
        public void Clear() { view.ActiveFilterString = null; }
        public override string ToString() { return view.ActiveFilterString ?? ""; }
    }

    public class ColumnViewOptionsBehavior
    {
        internal Action Changed;
        bool editable = true, readOnly;
        public bool Editable { get { return editable; } set { editable = value; Changed?.Invoke(); } }
        public bool ReadOnly { get { return readOnly; } set { readOnly = value; Changed?.Invoke(); } }
        public bool AllowIncrementalSearch { get; set; }
        public bool AutoPopulateColumns { get; set; } = true;
        public EditorShowMode EditorShowMode { get; set; }
        public bool KeepFocusedRowOnUpdate { get; set; } = true;
        public DefaultBoolean AllowAddRows { get; set; } = DefaultBoolean.Default;
        public DefaultBoolean AllowDeleteRows { get; set; } = DefaultBoolean.Default;
    }
    public class ColumnViewOptionsLayout
    {
        public bool StoreDataSettings { get; set; } = true;
        public bool StoreAllOptions { get; set; }
        public ColumnViewOptionsLayoutColumns Columns { get; } = new ColumnViewOptionsLayoutColumns();
    }
    public class ColumnViewOptionsLayoutColumns { public bool StoreAllOptions { get; set; } public bool AddNewColumns { get; set; } = true; public bool RemoveOldColumns { get; set; } = true; }
    public class ColumnViewOptionsFilter { public bool AllowFilterEditor { get; set; } = true; public bool AllowMRUFilterList { get; set; } = true; }

    /// <summary>Base of the views a GridControl shows.</summary>
    [DesignTimeVisible(false), ToolboxItem(false)]
    public class BaseView : Component, ISupportInitialize
    {
        GridControl gridControl;
        int initCount;
        bool loaded;
        internal bool IsDefaultView;
        DevExpress.XtraGrid.Views.Base.Handler.BaseViewHandler handler;
        DevExpress.XtraGrid.Views.Base.ViewInfo.BaseViewInfo viewInfo;
        BaseViewPainter painter;
        public event MouseEventHandler MouseDown;
        public event MouseEventHandler MouseUp;
        public event MouseEventHandler MouseMove;
        public event KeyEventHandler KeyDown;
        public event KeyEventHandler KeyUp;
        public event KeyPressEventHandler KeyPress;
        public event EventHandler Click;
        public event EventHandler DoubleClick;
        public event EventHandler Layout;
        public event EventHandler GotFocus;
        public event EventHandler LostFocus;
        public event EventHandler DataSourceChanged;

        public BaseView() { }
        protected virtual string ViewName { get { return "BaseView"; } }
        public string Name { get; set; }
        public object Tag { get; set; }
        public GridControl GridControl { get { return gridControl; } set { if (value != null) value.Views.AddRange(new[] { this }); SetGridControl(value); } }
        internal virtual void SetGridControl(GridControl grid) { gridControl = grid; }
        internal virtual void Attach() { }
        internal virtual void Detach() { }
        public bool IsInitialized { get { return loaded; } }
        public bool IsLoading { get { return initCount > 0; } }
        public virtual void BeginInit() { initCount++; }
        public virtual void EndInit() { if (initCount > 0) initCount--; if (initCount == 0 && gridControl != null && !gridControl.IsLoading) EndInitByGrid(); }
        internal void EndInitByGrid() { if (loaded || initCount > 0) return; loaded = true; OnLoaded(); }
        protected virtual void OnLoaded() { }

        DevExpress.XtraGrid.Registrator.BaseInfoRegistrator Registrator
        {
            get { return gridControl?.RegistratorOf(ViewName) ?? gridControl?.RegistratorOf(BaseInfoFallback); }
        }
        internal virtual string BaseInfoFallback { get { return "GridView"; } }
        internal DevExpress.XtraGrid.Views.Base.Handler.BaseViewHandler Handler
        {
            get { if (handler == null) { handler = Registrator?.CreateHandler(this); } return handler; }
        }
        internal DevExpress.XtraGrid.Views.Base.ViewInfo.BaseViewInfo ViewInfoCore
        {
            get { if (viewInfo == null) { viewInfo = Registrator?.CreateViewInfo(this); } return viewInfo; }
        }
        internal BaseViewPainter Painter { get { if (painter == null) painter = Registrator?.CreatePainter(this); return painter; } }

        internal void RaiseKeyDown(KeyEventArgs e)
        {
            KeyDown?.Invoke(this, e);
            if (!e.Handled) Handler?.ProcessKeyDown(e);
        }
        internal void RaiseKeyUp(KeyEventArgs e) { KeyUp?.Invoke(this, e); }
        internal void RaiseKeyPress(KeyPressEventArgs e) { KeyPress?.Invoke(this, e); }
        internal void RaiseMouseDown(MouseEventArgs e) { MouseDown?.Invoke(this, e); }
        internal void RaiseMouseUp(MouseEventArgs e) { MouseUp?.Invoke(this, e); }
        internal void RaiseClick() { Click?.Invoke(this, EventArgs.Empty); }
        internal void RaiseDoubleClick() { DoubleClick?.Invoke(this, EventArgs.Empty); }
        internal void RaiseLayout() { Layout?.Invoke(this, EventArgs.Empty); }
        internal void RaiseGotFocus() { GotFocus?.Invoke(this, EventArgs.Empty); }
        internal void RaiseLostFocus() { LostFocus?.Invoke(this, EventArgs.Empty); }
        internal void RaiseDataSourceChanged() { DataSourceChanged?.Invoke(this, EventArgs.Empty); }
        public virtual void LayoutChanged() { }
        /// <summary>The list the view shows: a DataTable's DataView, a BindingSource itself.</summary>
        public object DataSource
        {
            get { return (this as ColumnView)?.DataController.ListSource ?? gridControl?.DataSource; }
            set { if (gridControl != null) gridControl.DataSource = value; }
        }
        public virtual BaseEdit ActiveEditor { get { return null; } }
        public virtual int DataRowCount { get { return 0; } }
        public virtual object GetRow(int rowHandle) { return null; }
        public virtual void CloseEditor() { }
        public virtual void SetRowCellValue(int rowHandle, GridColumn column, object value) { }
        public void Invalidate() { gridControl?.Surface.Invalidate(); }
    }

    /// <summary>A view with columns over the rows of the grid's data source.</summary>
    public class ColumnView : BaseView
    {
        readonly GridColumnCollection columns;
        readonly BaseGridController controller;
        readonly GridColumnSortInfoCollection sortInfo = new GridColumnSortInfoCollection();
        readonly ViewFilter activeFilter;
        readonly HashSet<int> selectedRows = new HashSet<int>();
        readonly List<GridCell> selectedCells = new List<GridCell>();
        string activeFilterString;
        int focusedRowHandle = GridControl.InvalidRowHandle;
        GridColumn focusedColumn;
        internal bool loadingColumns, syncing;
        CurrencyManager currency;
        BaseEdit activeEditor;

        public event FocusedRowChangedEventHandler FocusedRowChanged;
        public event FocusedColumnChangedEventHandler FocusedColumnChanged;
        public event CellValueChangedEventHandler CellValueChanged;
        public event CellValueChangedEventHandler CellValueChanging;
        public event SelectionChangedEventHandler SelectionChanged;
        public event InvalidRowExceptionEventHandler InvalidRowException;
        public event ValidateRowEventHandler ValidateRow;
        public event BaseContainerValidateEditorEventHandler ValidatingEditor;
        public event EventHandler ShownEditor;
        public event EventHandler HiddenEditor;
        public event EventHandler ColumnFilterChanged;
        public event EventHandler StartSorting;
        public event EventHandler EndSorting;
        public event EventHandler StartGrouping;
        public event EventHandler EndGrouping;
        public event ColumnEventHandler ColumnWidthChanged;
        public event EventHandler RowCountChanged;

        public ColumnView()
        {
            columns = CreateColumnCollection();
            controller = CreateDataController();
            controller.DataClient = this;
            controller.ListSourceChanged += (s, e) => OnListChanged();
            sortInfo.Changed = OnSortInfoChanged;
            activeFilter = new ViewFilter(this);
            OptionsBehavior.Changed = () => ApplyOptions();
        }
        public ColumnView(GridControl grid) : this() { if (grid != null) { IsDefaultView = grid.MainView == null; SetGridControl(grid); } }

        protected virtual GridColumnCollection CreateColumnCollection() { return new GridColumnCollection(this); }
        protected virtual BaseGridController CreateDataController() { return new CurrencyDataController(); }
        public BaseGridController DataController { get { return controller; } }
        public GridColumnCollection Columns { get { return columns; } }
        public GridColumnSortInfoCollection SortInfo { get { return sortInfo; } }
        ColumnViewOptionsBehavior optionsBehavior;
        public ColumnViewOptionsBehavior OptionsBehavior { get { return optionsBehavior ?? (optionsBehavior = CreateOptionsBehavior()); } }
        internal virtual ColumnViewOptionsBehavior CreateOptionsBehavior() { return new ColumnViewOptionsBehavior(); }
        public ColumnViewOptionsLayout OptionsLayout { get; } = new ColumnViewOptionsLayout();
        public ColumnViewOptionsFilter OptionsFilter { get; } = new ColumnViewOptionsFilter();
        public ViewFilter ActiveFilter { get { return activeFilter; } }
        internal GridSurface Surface { get { return GridControl == null || GridControl.MainView != this ? null : GridControl.Surface; } }

        internal override void SetGridControl(GridControl grid)
        {
            base.SetGridControl(grid);
            if (grid != null && grid.MainView == this) OnDataSourceChanged();
        }
        internal override void Attach()
        {
            var s = Surface; if (s == null) return;
            s.View = this;
            s.CellValueNeeded += OnCellValueNeeded;
            s.CellValuePushed += OnCellValuePushed;
            s.CurrentCellChanged += OnCurrentCellChanged;
            s.ColumnHeaderMouseClick += OnHeaderClick;
            s.CellMouseDown += OnCellMouseDown;
            s.MouseDown += OnSurfaceMouseDown;
            s.MouseUp += OnSurfaceMouseUp;
            s.KeyUp += OnSurfaceKeyUp;
            s.KeyPress += OnSurfaceKeyPress;
            s.CellDoubleClick += OnSurfaceDoubleClick;
            s.SelectionChanged += OnSurfaceSelectionChanged;
            s.ColumnWidthChanged += OnSurfaceColumnWidthChanged;
            s.RowValidating += OnRowValidating;
            s.CellBeginEdit += OnCellBeginEdit;
            s.CellEndEdit += OnCellEndEdit;
            s.Enter += OnSurfaceEnter;
            s.Leave += OnSurfaceLeave;
            s.DataError += (o, e) => { e.ThrowException = false; };
            s.CellFormatting += OnCellFormatting;
            OnDataSourceChanged();
        }
        internal override void Detach()
        {
            var s = GridControl?.Surface; if (s == null || s.View != this) return;
            s.CellValueNeeded -= OnCellValueNeeded;
            s.CellValuePushed -= OnCellValuePushed;
            s.CurrentCellChanged -= OnCurrentCellChanged;
            s.ColumnHeaderMouseClick -= OnHeaderClick;
            s.CellMouseDown -= OnCellMouseDown;
            s.MouseDown -= OnSurfaceMouseDown;
            s.MouseUp -= OnSurfaceMouseUp;
            s.KeyUp -= OnSurfaceKeyUp;
            s.KeyPress -= OnSurfaceKeyPress;
            s.CellDoubleClick -= OnSurfaceDoubleClick;
            s.SelectionChanged -= OnSurfaceSelectionChanged;
            s.ColumnWidthChanged -= OnSurfaceColumnWidthChanged;
            s.RowValidating -= OnRowValidating;
            s.CellBeginEdit -= OnCellBeginEdit;
            s.CellEndEdit -= OnCellEndEdit;
            s.Enter -= OnSurfaceEnter;
            s.Leave -= OnSurfaceLeave;
            s.CellFormatting -= OnCellFormatting;
            s.View = null;
        }

        // ------------------------------------------------------------ data
        internal void OnDataSourceChanged()
        {
            if (GridControl == null) return;
            if (currency != null) currency.PositionChanged -= OnCurrencyPosition;
            currency = null;
            controller.DataMember = GridControl.DataMember;
            controller.DataSource = GridControl.DataSource;
            if (GridControl.DataSource != null && GridControl.BindingContext != null)
            {
                try { currency = (CurrencyManager)GridControl.BindingContext[GridControl.DataSource, GridControl.DataMember ?? ""]; } catch (Exception) { currency = null; }
                if (currency != null) currency.PositionChanged += OnCurrencyPosition;
            }
            PopulateColumns(false);
            RaiseDataSourceChanged();
            RefreshSurface();
            ApplyServerSort();
        }
        /// <summary>
        /// A list that sorts and loads itself (IListServer) is handed the view's sort, group count
        /// and summaries (no sort: null) when the grid is first shown and when it is bound anew.
        /// </summary>
        internal void ApplyServerSort()
        {
            var server = controller.ListSource as IListServer;
            if (server == null || GridControl == null || !GridControl.IsHandleCreated || GridControl.IsLoading) return;
            ListSortDescriptionCollection sorts = null;
            var list = sortInfo.Select(si => new { P = PropertyOf(si.Column.FieldName), si.SortOrder }).Where(x => x.P != null)
                .Select(x => new ListSortDescription(x.P, x.SortOrder == ColumnSortOrder.Descending ? ListSortDirection.Descending : ListSortDirection.Ascending)).ToArray();
            if (list.Length > 0) sorts = new ListSortDescriptionCollection(list);
            // The summary lists are always passed empty in this stub, so a list server gets no
            // total or group summaries. DevExpress hands it the view's summaries.
            server.ApplySort(sorts, (this as GridView)?.GroupCount ?? 0, new List<ListSourceSummaryItem>(), new List<ListSourceSummaryItem>());
        }
        void OnCurrencyPosition(object sender, EventArgs e)
        {
            if (syncing || currency == null) return;
            int h = controller.GetControllerRow(currency.Position);
            if (h >= 0 && h != focusedRowHandle) FocusedRowHandle = h;
        }
        void OnListChanged()
        {
            if (columns.Count == 0 && OptionsBehavior.AutoPopulateColumns) PopulateColumns(false);
            if (!syncing) RefreshSurface();
        }
        internal PropertyDescriptor PropertyOf(string fieldName)
        {
            if (string.IsNullOrEmpty(fieldName)) return null;
            return controller.GetItemProperties().Find(fieldName, true);
        }
        /// <summary>Adds a column per field when the view has none (AutoPopulateColumns).</summary>
        public void PopulateColumns() { PopulateColumns(true); }
        void PopulateColumns(bool force)
        {
            if (!force && (columns.Count > 0 || !OptionsBehavior.AutoPopulateColumns)) return;
            var props = controller.GetItemProperties();
            if (props.Count == 0) return;
            loadingColumns = true;
            try
            {
                if (force) columns.Clear();
                int i = 0;
                foreach (PropertyDescriptor pd in props)
                {
                    if (typeof(IList).IsAssignableFrom(pd.PropertyType) && pd.PropertyType != typeof(byte[])) continue;
                    var c = columns.CreateFor(pd.Name);
                    c.Caption = pd.DisplayName; c.VisibleIndex = i++;
                    columns.Add(c);
                }
            }
            finally { loadingColumns = false; }
            LayoutChanged();
        }
        public void RefreshData() { controller.Refresh(); RefreshSurface(); }
        public void BeginDataUpdate() { controller.BeginUpdate(); }
        public void EndDataUpdate() { controller.EndUpdate(); RefreshSurface(); }
        /// <summary>
        /// BeginUpdate locks nothing here, and EndUpdate only refreshes the surface. DevExpress
        /// holds back repainting between the two calls.
        /// </summary>
        public void BeginUpdate() { }
        public void EndUpdate() { RefreshSurface(); }
        public void EndSort() { }

        public int RowCount { get { return controller.VisibleCount; } }
        public override int DataRowCount { get { return controller.VisibleCount; } }
        public int SelectedRowsCount { get { return GetSelectedRows().Length; } }
        public bool IsValidRowHandle(int rowHandle) { return rowHandle >= 0 && rowHandle < RowCount || rowHandle == GridControl.NewItemRowHandle; }
        public int GetDataSourceRowIndex(int rowHandle)
        {
            if (rowHandle == GridControl.NewItemRowHandle && currency != null) return currency.Position;
            return controller.GetListSourceRowIndex(rowHandle);
        }
        public int GetRowHandle(int dataSourceRowIndex) { return controller.GetControllerRow(dataSourceRowIndex); }
        public override object GetRow(int rowHandle)
        {
            if (rowHandle == GridControl.NewItemRowHandle) return currency != null && currency.Position >= 0 && currency.Position < currency.Count ? currency.Current : null;
            return controller.GetRow(rowHandle);
        }
        public DataRow GetDataRow(int rowHandle) { return (GetRow(rowHandle) as DataRowView)?.Row; }
        public object GetFocusedRow() { return GetRow(focusedRowHandle); }
        public object GetRowCellValue(int rowHandle, GridColumn column) { return column == null ? null : GetRowCellValue(rowHandle, column.FieldName); }
        public object GetRowCellValue(int rowHandle, string fieldName)
        {
            var row = GetRow(rowHandle); var pd = PropertyOf(fieldName);
            if (row == null || pd == null) return null;
            try { return pd.GetValue(row); } catch (Exception) { return null; }
        }
        public string GetRowCellDisplayText(int rowHandle, GridColumn column)
        {
            var v = GetRowCellValue(rowHandle, column);
            if (column?.ColumnEdit != null) return column.ColumnEdit.GetDisplayText(v);
            return column == null ? "" : column.DisplayFormat.GetDisplayText(v);
        }
        public string GetRowCellDisplayText(int rowHandle, string fieldName) { return GetRowCellDisplayText(rowHandle, columns.ColumnByFieldName(fieldName)); }
        public object GetFocusedRowCellValue(GridColumn column) { return GetRowCellValue(focusedRowHandle, column); }
        public object GetFocusedRowCellValue(string fieldName) { return GetRowCellValue(focusedRowHandle, fieldName); }
        public override void SetRowCellValue(int rowHandle, GridColumn column, object value) { if (column != null) SetRowCellValue(rowHandle, column.FieldName, value); }
        public void SetRowCellValue(int rowHandle, string fieldName, object value)
        {
            var row = GetRow(rowHandle); var pd = PropertyOf(fieldName);
            if (row == null || pd == null) return;
            var col = columns.ColumnByFieldName(fieldName);
            CellValueChanging?.Invoke(this, new CellValueChangedEventArgs(rowHandle, col, value));
            syncing = true;
            try
            {
                // Only the focused row is edited until focus leaves it; other rows take the value at once.
                if (row is IEditableObject eo && rowHandle == focusedRowHandle) eo.BeginEdit();
                pd.SetValue(row, value ?? (row is DataRowView ? (object)DBNull.Value : null));
            }
            finally { syncing = false; }
            Surface?.InvalidateRow(Math.Max(0, Math.Min(rowHandle, Math.Max(0, RowCount - 1))));
            // An open editor on that cell shows the new value; Mono's DataGridView would post its old text back.
            var s = Surface; if (s != null && s.IsCurrentCellInEditMode && s.CurrentCell.RowIndex == rowHandle && s.CurrentCell.OwningColumn.Tag == col) s.RefreshEdit();
            CellValueChanged?.Invoke(this, new CellValueChangedEventArgs(rowHandle, col, value));
        }
        public void SetFocusedRowCellValue(GridColumn column, object value) { SetRowCellValue(focusedRowHandle, column, value); }
        public void SetFocusedRowCellValue(string fieldName, object value) { SetRowCellValue(focusedRowHandle, fieldName, value); }
        public void SetFocusedValue(object value) { SetRowCellValue(focusedRowHandle, focusedColumn, value); }
        public virtual void AddNewRow()
        {
            if (currency == null) return;
            currency.AddNew();
            RefreshSurface();
            FocusedRowHandle = controller.GetControllerRow(currency.Position);
        }
        public void DeleteRow(int rowHandle) { var r = GetRow(rowHandle); var l = controller.ListSource; if (r != null && l != null) l.Remove(r); }
        public virtual void DeleteSelectedRows() { controller.DeleteSelectedRows(); }
        public bool UpdateCurrentRow()
        {
            try { currency?.EndCurrentEdit(); return true; }
            catch (Exception ex) { return HandleRowException(ex); }
        }
        public void CancelUpdateCurrentRow() { try { currency?.CancelCurrentEdit(); } catch (Exception) { } RefreshSurface(); }
        internal bool HandleRowException(Exception ex)
        {
            var e = new InvalidRowExceptionEventArgs(focusedRowHandle, ex.Message, ex);
            InvalidRowException?.Invoke(this, e);
            if (e.ExceptionMode == ExceptionMode.DisplayError)
            {
                var r = MessageBox.Show(ex.Message + DevExpress.XtraGrid.Localization.GridLocalizer.Active.GetLocalizedString(DevExpress.XtraGrid.Localization.GridStringId.ColumnViewExceptionMessage), e.WindowCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Error);
                if (r == DialogResult.No) { CancelUpdateCurrentRow(); return true; }
                return false;
            }
            if (e.ExceptionMode == ExceptionMode.Ignore) { CancelUpdateCurrentRow(); return true; }
            if (e.ExceptionMode == ExceptionMode.ThrowException) throw ex;
            return false;
        }

        // ------------------------------------------------------------ focus and selection
        public int FocusedRowHandle
        {
            get { return focusedRowHandle; }
            set
            {
                if (value == focusedRowHandle) return;
                int prev = focusedRowHandle;
                focusedRowHandle = value;
                var s = Surface;
                if (s != null && value >= 0 && value < s.RowCount && !syncing)
                {
                    syncing = true;
                    try
                    {
                        int col = s.CurrentCell != null ? s.CurrentCell.ColumnIndex : FirstVisibleSurfaceColumn();
                        if (col >= 0) s.CurrentCell = s[col, value];
                    }
                    catch (Exception) { }
                    finally { syncing = false; }
                }
                if (currency != null && value >= 0)
                {
                    int li = controller.GetListSourceRowIndex(value);
                    if (li >= 0 && li != currency.Position)
                    {
                        syncing = true;
                        try { currency.Position = li; } catch (Exception ex) { HandleRowException(ex); } finally { syncing = false; }
                    }
                }
                FocusedRowChanged?.Invoke(this, new FocusedRowChangedEventArgs(prev, value));
            }
        }
        int FirstVisibleSurfaceColumn() { var s = Surface; if (s == null) return -1; return s.Columns.Count > 0 ? 0 : -1; }
        public GridColumn FocusedColumn
        {
            get { return focusedColumn; }
            set
            {
                if (value == focusedColumn) return;
                var prev = focusedColumn; focusedColumn = value;
                var s = Surface;
                if (s != null && value != null && !syncing && focusedRowHandle >= 0 && focusedRowHandle < s.RowCount)
                {
                    var sc = s.Columns.Cast<DataGridViewColumn>().FirstOrDefault(c => c.Tag == value);
                    if (sc != null) { syncing = true; try { s.CurrentCell = s[sc.Index, focusedRowHandle]; } catch (Exception) { } finally { syncing = false; } }
                }
                FocusedColumnChanged?.Invoke(this, new FocusedColumnChangedEventArgs(prev, value));
            }
        }
        public GridColumnReadOnlyCollection VisibleColumns
        {
            get { return new GridColumnReadOnlyCollection(columns.Where(c => c.Visible).OrderBy(c => c.VisibleIndex).ToList()); }
        }
        internal virtual bool MultiSelectRows { get { return true; } }
        public int[] GetSelectedRows()
        {
            // Without multiple selection the focused row is the selected one.
            if (!MultiSelectRows) return focusedRowHandle >= 0 ? new[] { focusedRowHandle } : new int[0];
            var s = Surface;
            if (s != null)
            {
                var rows = s.SelectedCells.Cast<DataGridViewCell>().Select(c => c.RowIndex).Concat(s.SelectedRows.Cast<DataGridViewRow>().Select(r => r.Index)).Distinct().OrderBy(i => i).ToArray();
                if (rows.Length > 0 || selectedRows.Count == 0) return rows;
            }
            return selectedRows.OrderBy(i => i).ToArray();
        }
        public GridCell[] GetSelectedCells()
        {
            var s = Surface;
            if (s == null) return selectedCells.ToArray();
            return s.SelectedCells.Cast<DataGridViewCell>().Where(c => c.OwningColumn.Tag is GridColumn)
                .OrderBy(c => c.RowIndex).ThenBy(c => c.ColumnIndex)
                .Select(c => new GridCell(c.RowIndex, (GridColumn)c.OwningColumn.Tag)).ToArray();
        }
        /// <summary>The columns of the selected cells in one row.</summary>
        public GridColumn[] GetSelectedCells(int rowHandle) { return GetSelectedCells().Where(c => c.RowHandle == rowHandle).Select(c => c.Column).ToArray(); }
        public void SelectRow(int rowHandle)
        {
            selectedRows.Add(rowHandle);
            var s = Surface;
            if (s != null && rowHandle >= 0 && rowHandle < s.RowCount) foreach (DataGridViewCell c in s.Rows[rowHandle].Cells) c.Selected = true;
            SelectionChanged?.Invoke(this, new SelectionChangedEventArgs(CollectionChangeAction.Add, rowHandle));
        }
        public void SelectCell(int rowHandle, GridColumn column)
        {
            var s = Surface;
            var sc = s?.Columns.Cast<DataGridViewColumn>().FirstOrDefault(c => c.Tag == column);
            if (sc != null && rowHandle >= 0 && rowHandle < s.RowCount) s[sc.Index, rowHandle].Selected = true;
            selectedCells.Add(new GridCell(rowHandle, column));
            SelectionChanged?.Invoke(this, new SelectionChangedEventArgs(CollectionChangeAction.Add, rowHandle));
        }
        public void SelectCell(GridCell cell) { SelectCell(cell.RowHandle, cell.Column); }
        public void SelectAll() { Surface?.SelectAll(); SelectionChanged?.Invoke(this, new SelectionChangedEventArgs()); }
        public void ClearSelection()
        {
            selectedRows.Clear(); selectedCells.Clear();
            Surface?.ClearSelection();
            SelectionChanged?.Invoke(this, new SelectionChangedEventArgs());
        }
        public void MakeRowVisible(int rowHandle) { MakeRowVisible(rowHandle, false); }
        /// <summary>
        /// The invalidate argument is ignored. The row is also scrolled to the top of the surface
        /// even when it is already in view, while DevExpress scrolls only as far as needed.
        /// </summary>
        public void MakeRowVisible(int rowHandle, bool invalidate)
        {
            var s = Surface;
            if (s != null && rowHandle >= 0 && rowHandle < s.RowCount) try { s.FirstDisplayedScrollingRowIndex = rowHandle; } catch (Exception) { }
        }
        public void MoveNext() { if (focusedRowHandle + 1 < RowCount) FocusedRowHandle = focusedRowHandle + 1; }
        public void MovePrev() { if (focusedRowHandle > 0) FocusedRowHandle = focusedRowHandle - 1; }

        // ------------------------------------------------------------ editing
        public override BaseEdit ActiveEditor { get { return activeEditor; } }
        public object EditingValue
        {
            get { var s = Surface; return s?.EditingControl is Control c ? c.Text : null; }
            set { var s = Surface; if (s?.EditingControl is Control c) c.Text = Convert.ToString(value); }
        }
        public DevExpress.XtraGrid.Views.Grid.GridState State
        {
            get { var s = Surface; return s != null && s.IsCurrentCellInEditMode ? DevExpress.XtraGrid.Views.Grid.GridState.Editing : DevExpress.XtraGrid.Views.Grid.GridState.Normal; }
        }
        public virtual void ShowEditor() { var s = Surface; if (s != null && s.CurrentCell != null && !s.CurrentCell.ReadOnly) s.BeginEdit(true); }
        public override void CloseEditor() { Surface?.EndEdit(); }
        /// <summary>
        /// PostEditor always reports success here, and ValidateEditor always returns true.
        /// DevExpress returns false when the editor's value fails validation.
        /// </summary>
        public virtual bool PostEditor() { var s = Surface; if (s != null && s.IsCurrentCellDirty) s.CommitEdit(DataGridViewDataErrorContexts.Commit); return true; }
        public bool ValidateEditor() { return true; }
        void OnCellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            var col = Surface.Columns[e.ColumnIndex].Tag as GridColumn;
            if (!OptionsBehavior.Editable || OptionsBehavior.ReadOnly || col == null || !col.OptionsColumn.AllowEdit || col.OptionsColumn.ReadOnly) { e.Cancel = true; return; }
            // Cells are edited in the DataGridView's own text box, not in a BaseEdit: with no
            // ActiveEditor to hand over, ShownEditor is not raised.
            if (ActiveEditor != null) ShownEditor?.Invoke(this, EventArgs.Empty);
        }
        void OnCellEndEdit(object sender, DataGridViewCellEventArgs e) { HiddenEditor?.Invoke(this, EventArgs.Empty); }

        // ------------------------------------------------------------ sort and filter
        public string ActiveFilterString
        {
            get { return activeFilterString; }
            set
            {
                if (activeFilterString == value) return;
                activeFilterString = value;
                ApplyColumnsFilter();
            }
        }
        public void ClearColumnsFilter() { ActiveFilterString = null; ClearAutoFilterRow(); }
        internal virtual void ClearAutoFilterRow() { }
        /// <summary>Applies ActiveFilterString: reports it to OnActiveFilterChanged.</summary>
        public virtual void ApplyColumnsFilter()
        {
            OnActiveFilterChanged(activeFilter, EventArgs.Empty);
            ColumnFilterChanged?.Invoke(this, EventArgs.Empty);
        }
        protected virtual void OnActiveFilterChanged(object sender, EventArgs e)
        {
            controller.FilterExpression = activeFilterString;
            RefreshData();
        }
        /// <summary>Clears the sort of the columns that do not group.</summary>
        public void ClearSorting() { sortInfo.ClearAndAddRange(sortInfo.Where(s => s.Column.GroupIndex >= 0).ToArray()); }
        internal void SetColumnSort(GridColumn column, ColumnSortOrder order)
        {
            var existing = sortInfo[column];
            if (existing != null) sortInfo.Remove(existing);
            if (order != ColumnSortOrder.None) sortInfo.Add(new GridColumnSortInfo(column, order));
        }
        /// <summary>Grouped columns lead the sort list in group order, a newly grouped one ascending.</summary>
        internal void SortGroupsFirst(GridColumn column)
        {
            var list = sortInfo.ToList();
            if (column.GroupIndex >= 0 && sortInfo[column] == null) list.Add(new GridColumnSortInfo(column, ColumnSortOrder.Ascending));
            sortInfo.ClearAndAddRange(list.OrderBy(i => i.Column.GroupIndex < 0 ? int.MaxValue : i.Column.GroupIndex).ToArray());
        }
        bool sorting;
        void OnSortInfoChanged()
        {
            if (sorting) return;
            sorting = true;
            try
            {
                StartSorting?.Invoke(this, EventArgs.Empty);
                controller.SortInfo.Clear();
                foreach (var s in sortInfo)
                {
                    var pd = PropertyOf(s.Column.FieldName);
                    if (pd != null) controller.SortInfo.Add(new DataColumnSortInfo(new DataColumnInfo(pd), s.SortOrder));
                }
                controller.RunDoSortRows();
                RefreshSurface();
                OnAfterSorting();
                EndSorting?.Invoke(this, EventArgs.Empty);
            }
            finally { sorting = false; }
        }
        protected virtual void OnAfterSorting() { }
        void OnHeaderClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left) return;
            var col = Surface.Columns[e.ColumnIndex].Tag as GridColumn;
            if (col == null || !AllowSortOf(col)) return;
            var cur = col.SortOrder;
            var next = cur == ColumnSortOrder.Ascending ? ColumnSortOrder.Descending : ColumnSortOrder.Ascending;
            sorting = true;
            try { if ((Control.ModifierKeys & Keys.Shift) == 0) ClearSorting(); SetColumnSort(col, next); }
            finally { sorting = false; }
            OnSortInfoChanged();
        }
        internal virtual bool AllowSortOf(GridColumn c) { return true; }

        // ------------------------------------------------------------ the surface
        internal bool surfaceBuilt; bool building;
        public override void LayoutChanged()
        {
            if (loadingColumns) return;
            var s = Surface; if (s == null) return;
            BuildSurfaceColumns();
            RaiseLayout();
        }
        internal virtual void BuildSurfaceColumns()
        {
            var s = Surface; if (s == null) return;
            bool was = syncing; syncing = building = true;
            try
            {
                // Mono's DataGridView fails to clear its columns while a cell is current.
                s.CurrentCell = null;
                s.Columns.Clear();
                // Columns fixed left come first (frozen, at their own width), those fixed right last.
                foreach (var c in VisibleColumns.OrderBy(x => x.Fixed == FixedStyle.Left ? 0 : x.Fixed == FixedStyle.Right ? 2 : 1))
                {
                    DataGridViewColumn dc;
                    var type = c.ColumnType;
                    if (c.ColumnEdit is RepositoryItemCheckEdit || (c.ColumnEdit == null && (type == typeof(bool) || type == typeof(bool?)))) dc = new DataGridViewCheckBoxColumn { ThreeState = true };
                    else dc = new DataGridViewTextBoxColumn();
                    dc.Tag = c;
                    dc.Name = c.Name;
                    dc.HeaderText = c.GetTextCaption();
                    dc.Width = Math.Max(c.MinWidth, c.Width);
                    dc.ReadOnly = !c.OptionsColumn.AllowEdit || c.OptionsColumn.ReadOnly;
                    if (c.Fixed == FixedStyle.Left) { dc.AutoSizeMode = DataGridViewAutoSizeColumnMode.None; dc.Frozen = true; }
                    dc.SortMode = DataGridViewColumnSortMode.Programmatic;
                    dc.ToolTipText = c.ToolTip;
                    s.Columns.Add(dc);
                    var so = c.SortOrder;
                    dc.HeaderCell.SortGlyphDirection = so == ColumnSortOrder.Ascending ? SortOrder.Ascending : so == ColumnSortOrder.Descending ? SortOrder.Descending : SortOrder.None;
                }
                ApplyOptions();
            }
            finally { syncing = was; building = false; }
            surfaceBuilt = true;
            RefreshSurface();
        }
        internal virtual void ApplyOptions()
        {
            var s = Surface; if (s == null) return;
            s.ReadOnly = !OptionsBehavior.Editable || OptionsBehavior.ReadOnly;
        }
        internal void RefreshSurface()
        {
            var s = Surface; if (s == null) return;
            if (!surfaceBuilt) { BuildSurfaceColumns(); return; }
            bool was = syncing; syncing = true;
            try
            {
                int count = controller.VisibleCount;
                if (s.RowCount != count) { s.RowCount = 0; s.RowCount = count; }
                s.Invalidate();
                if (currency != null && count > 0)
                {
                    int h = controller.GetControllerRow(currency.Position);
                    if (h >= 0 && h < count)
                    {
                        // The view keeps its focused column over new rows, where the surface has put its current cell in the first.
                        var fc = s.Columns.Cast<DataGridViewColumn>().FirstOrDefault(c => focusedColumn != null && c.Tag == focusedColumn && c.Visible);
                        int col = fc != null ? fc.Index : s.CurrentCell != null ? s.CurrentCell.ColumnIndex : FirstVisibleSurfaceColumn();
                        if (col >= 0) try { s.CurrentCell = s[col, h]; } catch (Exception) { }
                    }
                }
            }
            finally { syncing = was; }
            int nh = s.CurrentCell != null ? s.CurrentCell.RowIndex : (controller.VisibleCount > 0 ? 0 : GridControl.InvalidRowHandle);
            if (nh != focusedRowHandle) { syncing = true; try { FocusedRowHandle = nh; } finally { syncing = was; } }
            // The first current cell also gives the view its focused column.
            if (focusedColumn == null && s.CurrentCell != null) { syncing = true; try { FocusedColumn = s.Columns[s.CurrentCell.ColumnIndex].Tag as GridColumn; } finally { syncing = was; } }
            RowCountChanged?.Invoke(this, EventArgs.Empty);
        }
        void OnCellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            var col = Surface.Columns[e.ColumnIndex].Tag as GridColumn;
            if (col == null) return;
            var v = GetRowCellValue(e.RowIndex, col);
            if (Surface.Columns[e.ColumnIndex] is DataGridViewCheckBoxColumn) { e.Value = v is bool b ? (object)(b ? CheckState.Checked : CheckState.Unchecked) : CheckState.Indeterminate; return; }
            // A ColumnEdit here only turns the value into display text. DevExpress also paints the
            // cell with that repository item's own look.
            if (col.ColumnEdit != null) e.Value = col.ColumnEdit.GetDisplayText(v);
            else if (v is byte[]) e.Value = "(binary)";
            else e.Value = col.DisplayFormat.GetDisplayText(v);
        }
        void OnCellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            var col = Surface.Columns[e.ColumnIndex].Tag as GridColumn;
            if (col == null) return;
            var ap = col.AppearanceCell;
            if (ap.Options.UseTextOptions)
                e.CellStyle.Alignment = (DataGridViewContentAlignment)(int)AppearanceObject.ToContent(ap.TextOptions.HAlignment, ap.TextOptions.VAlignment);
            if (ap.Options.UseBackColor && !ap.BackColor.IsEmpty) e.CellStyle.BackColor = ap.BackColor;
            if (ap.Options.UseForeColor && !ap.ForeColor.IsEmpty) e.CellStyle.ForeColor = ap.ForeColor;
            if (ap.Options.UseFont && ap.Font != null) e.CellStyle.Font = ap.Font;
        }
        void OnCellValuePushed(object sender, DataGridViewCellValueEventArgs e)
        {
            var col = Surface.Columns[e.ColumnIndex].Tag as GridColumn;
            if (col == null) return;
            object value = e.Value;
            if (value is CheckState cs) value = cs == CheckState.Indeterminate ? null : (object)(cs == CheckState.Checked);
            var pd = PropertyOf(col.FieldName);
            if (pd != null && value is string str)
            {
                var t = Nullable.GetUnderlyingType(pd.PropertyType) ?? pd.PropertyType;
                if (str.Length == 0 && t != typeof(string)) value = null;
                else if (t != typeof(string) && t != typeof(object))
                    try { value = Convert.ChangeType(str, t, System.Globalization.CultureInfo.CurrentCulture); } catch (Exception) { }
            }
            var ve = new BaseContainerValidateEditorEventArgs(value);
            ValidatingEditor?.Invoke(this, ve);
            if (!ve.Valid) { if (!string.IsNullOrEmpty(ve.ErrorText)) MessageBox.Show(ve.ErrorText); return; }
            try { SetRowCellValue(e.RowIndex, col, ve.Value); }
            catch (Exception ex) { HandleRowException(ex); }
        }
        void OnRowValidating(object sender, DataGridViewCellCancelEventArgs e)
        {
            if (syncing) return;
            var row = GetRow(e.RowIndex);
            if (row is DataRowView drv && (drv.IsEdit || drv.IsNew))
            {
                var ve = new ValidateRowEventArgs(e.RowIndex, row);
                ValidateRow?.Invoke(this, ve);
                if (!ve.Valid) { e.Cancel = !HandleRowException(new Exception(ve.ErrorText)); return; }
                try
                {
                    bool wasNew = drv.IsNew;
                    syncing = true;
                    try { drv.EndEdit(); } finally { syncing = false; }
                    if (wasNew) controller.RaiseEndNewItemRow();
                }
                catch (Exception ex) { e.Cancel = !HandleRowException(ex); }
            }
        }
        void OnCurrentCellChanged(object sender, EventArgs e)
        {
            if (syncing) return;
            var s = Surface; if (s == null || s.CurrentCell == null) return;
            var col = s.Columns[s.CurrentCell.ColumnIndex].Tag as GridColumn;
            int row = s.CurrentCell.RowIndex;
            syncing = true;
            try { if (row != focusedRowHandle) FocusedRowHandleInternal(row); } finally { syncing = false; }
            if (col != focusedColumn) { syncing = true; try { FocusedColumn = col; } finally { syncing = false; } }
        }
        void FocusedRowHandleInternal(int row)
        {
            syncing = false;
            FocusedRowHandle = row;
            syncing = true;
        }
        void OnSurfaceSelectionChanged(object sender, EventArgs e)
        {
            if (syncing) return;
            var s = Surface;
            SelectionChanged?.Invoke(this, new SelectionChangedEventArgs(CollectionChangeAction.Refresh, s?.CurrentCell != null ? s.CurrentCell.RowIndex : -1));
        }
        void OnSurfaceColumnWidthChanged(object sender, DataGridViewColumnEventArgs e)
        {
            // Widths that the surface sets while columns are built are not the user's; nor are those of a surface that shows another view.
            if (syncing || building || sender != Surface) return;
            if (e.Column.Tag is GridColumn c) { c.Width = e.Column.Width; ColumnWidthChanged?.Invoke(this, new ColumnEventArgs(c)); }
        }
        void OnCellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right && e.RowIndex >= 0 && e.ColumnIndex >= 0)
            {
                var cell = Surface[e.ColumnIndex, e.RowIndex];
                if (!cell.Selected) { Surface.ClearSelection(); Surface.CurrentCell = cell; cell.Selected = true; }
            }
        }
        // A row indicator focuses its row, keeping the rows selected in row multi-select; in cell multi-select it selects the row's cells, adds to the selection with Ctrl, and keeps the selection that a right click on the row held.
        internal void OnIndicatorMouseDown(int row, bool held)
        {
            var s = Surface;
            var cells = s.Rows[row].Cells.Cast<DataGridViewCell>().Where(c => c.Visible).ToList();
            if (cells.Count == 0) return;
            var selected = s.SelectedCells.Cast<DataGridViewCell>().ToList();
            bool ctrl = (Control.ModifierKeys & Keys.Control) != 0;
            var current = s.CurrentCell != null ? cells.FirstOrDefault(c => c.ColumnIndex == s.CurrentCell.ColumnIndex) : null;
            var rows = s.SelectedRows.Cast<DataGridViewRow>().ToList();
            s.CurrentCell = current ?? cells[0];
            // Setting the current cell clears the rows that the surface selected; in row multi-select they stay.
            if (s.MultiSelect && s.SelectionMode == DataGridViewSelectionMode.FullRowSelect) foreach (var r in rows) r.Selected = true;
            if (!s.MultiSelect || s.SelectionMode != DataGridViewSelectionMode.CellSelect) return;
            s.ClearSelection();
            if (ctrl || held) foreach (var c in selected) c.Selected = true;
            if (ctrl || !held) foreach (var c in cells) c.Selected = true;
        }
        void OnSurfaceMouseDown(object sender, MouseEventArgs e) { RaiseMouseDown(e); }
        void OnSurfaceMouseUp(object sender, MouseEventArgs e)
        {
            RaiseMouseUp(e);
            if (e.Button == MouseButtons.Right) OnRightClick(e);
        }
        internal virtual void OnRightClick(MouseEventArgs e) { }
        void OnSurfaceKeyUp(object sender, KeyEventArgs e) { RaiseKeyUp(e); }
        void OnSurfaceKeyPress(object sender, KeyPressEventArgs e) { RaiseKeyPress(e); }
        void OnSurfaceDoubleClick(object sender, DataGridViewCellEventArgs e) { RaiseDoubleClick(); }
        void OnSurfaceEnter(object sender, EventArgs e) { RaiseGotFocus(); }
        void OnSurfaceLeave(object sender, EventArgs e) { RaiseLostFocus(); }
        internal int ColumnHandleOf(GridColumn column)
        {
            var props = controller.GetItemProperties();
            for (int i = 0; i < props.Count; i++) if (string.Equals(props[i].Name, column.FieldName, StringComparison.OrdinalIgnoreCase)) return i;
            return -1;
        }

        // ------------------------------------------------------------ layout and export
        public void SaveLayoutToStream(Stream stream)
        {
            var doc = new XmlDocument();
            var root = doc.AppendChild(doc.CreateElement("Layout"));
            foreach (var c in columns)
            {
                var e = (XmlElement)root.AppendChild(doc.CreateElement("Column"));
                e.SetAttribute("Name", c.Name); e.SetAttribute("FieldName", c.FieldName ?? "");
                e.SetAttribute("VisibleIndex", c.VisibleIndex.ToString()); e.SetAttribute("Width", c.Width.ToString());
                e.SetAttribute("Fixed", c.Fixed.ToString()); e.SetAttribute("Sort", c.SortOrder.ToString());
            }
            // The layout is a small XML document of its own, with name, field, position, width,
            // fixing and sort per column plus the filter. It is not the serialized layout format
            // that DevExpress writes and reads.
            if (OptionsLayout.StoreDataSettings && !string.IsNullOrEmpty(activeFilterString)) ((XmlElement)root).SetAttribute("Filter", activeFilterString);
            doc.Save(stream);
        }
        public void RestoreLayoutFromStream(Stream stream)
        {
            var doc = new XmlDocument();
            try { doc.Load(stream); } catch (XmlException) { return; }
            loadingColumns = true;
            var sorts = new List<GridColumnSortInfo>();
            try
            {
                foreach (XmlElement e in doc.DocumentElement.SelectNodes("Column"))
                {
                    var c = columns.ColumnByName(e.GetAttribute("Name")) ?? columns.ColumnByFieldName(e.GetAttribute("FieldName"));
                    if (c == null) continue;
                    c.VisibleIndex = int.Parse(e.GetAttribute("VisibleIndex"));
                    c.Width = int.Parse(e.GetAttribute("Width"));
                    FixedStyle fs; if (Enum.TryParse(e.GetAttribute("Fixed"), out fs)) c.Fixed = fs;
                    ColumnSortOrder so; if (Enum.TryParse(e.GetAttribute("Sort"), out so) && so != ColumnSortOrder.None) sorts.Add(new GridColumnSortInfo(c, so));
                }
            }
            finally { loadingColumns = false; }
            // The sort orders gathered above are never applied and the stored filter is not read.
            // DevExpress restores both along with the columns.
            LayoutChanged();
        }
        public void SaveLayoutToRegistry(string path)
        {
            using (var ms = new MemoryStream())
            {
                SaveLayoutToStream(ms);
                using (var key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RegistryPath(path))) key?.SetValue("Layout", Encoding.UTF8.GetString(ms.ToArray()));
            }
        }
        public void RestoreLayoutFromRegistry(string path)
        {
            using (var key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RegistryPath(path)))
            {
                var s = key?.GetValue("Layout") as string;
                if (s != null) using (var ms = new MemoryStream(Encoding.UTF8.GetBytes(s))) RestoreLayoutFromStream(ms);
            }
        }
        static string RegistryPath(string path)
        {
            if (path.StartsWith("HKEY_CURRENT_USER\\", StringComparison.OrdinalIgnoreCase)) path = path.Substring(18);
            return path.TrimStart('\\');
        }

        internal List<string[]> ExportRows(out string[] header)
        {
            var cols = VisibleColumns;
            header = cols.Select(c => c.GetTextCaption()).ToArray();
            var rows = new List<string[]>();
            for (int r = 0; r < RowCount; r++) rows.Add(cols.Select(c => GetRowCellDisplayText(r, c)).ToArray());
            return rows;
        }
        public void ExportToText(string path)
        {
            string[] h; var rows = ExportRows(out h);
            using (var w = new StreamWriter(path, false, Encoding.UTF8))
            {
                w.WriteLine(string.Join("\t", h));
                foreach (var r in rows) w.WriteLine(string.Join("\t", r));
            }
        }
        public void ExportToHtml(string path) { File.WriteAllText(path, HtmlTable(), Encoding.UTF8); }
        /// <summary>
        /// The HTML and MHT exports are a bare bordered table of display texts. The MHT is that
        /// HTML behind a MIME header, not the styled export DevExpress produces.
        /// </summary>
        public void ExportToMht(string path)
        {
            File.WriteAllText(path, "MIME-Version: 1.0\r\nContent-Type: text/html; charset=\"utf-8\"\r\n\r\n" + HtmlTable(), Encoding.UTF8);
        }
        /// <summary>
        /// XLS export writes the same HTML table under the given name, not the Excel workbook that
        /// DevExpress writes.
        /// </summary>
        public void ExportToXls(string path) { File.WriteAllText(path, HtmlTable(), Encoding.UTF8); }
        /// <summary>
        /// The PDF holds only text: the header line, then one line per row with cells joined by
        /// bars, at 60 lines per A4 page in Helvetica. For example, 61 lines give two pages.
        /// DevExpress renders the grid itself.
        /// </summary>
        public void ExportToPdf(string path)
        {
            string[] h; var rows = ExportRows(out h);
            var lines = new List<string> { string.Join("  |  ", h) };
            lines.AddRange(rows.Select(r => string.Join("  |  ", r)));
            SimplePdf.Write(path, lines);
        }
        string HtmlTable()
        {
            string[] h; var rows = ExportRows(out h);
            var sb = new StringBuilder("<html><head><meta charset=\"utf-8\"></head><body><table border=\"1\"><tr>");
            foreach (var c in h) sb.Append("<th>").Append(System.Net.WebUtility.HtmlEncode(c)).Append("</th>");
            sb.Append("</tr>");
            foreach (var r in rows)
            {
                sb.Append("<tr>");
                foreach (var c in r) sb.Append("<td>").Append(System.Net.WebUtility.HtmlEncode(c)).Append("</td>");
                sb.Append("</tr>");
            }
            return sb.Append("</table></body></html>").ToString();
        }
        public void ShowPrintPreview()
        {
            string[] h; var rows = ExportRows(out h);
            SimplePrint.Preview(GridControl?.FindForm()?.Text ?? "", h, rows);
        }
        /// <summary>
        /// Print opens the same preview instead of sending the grid straight to the printer, as
        /// DevExpress does.
        /// </summary>
        public void Print() { ShowPrintPreview(); }
        /// <summary>
        /// The header and every row go to the clipboard, while DevExpress copies only the selected
        /// rows or cells.
        /// </summary>
        public void CopyToClipboard()
        {
            string[] h; var rows = ExportRows(out h);
            Clipboard.SetText(string.Join("\t", h) + Environment.NewLine + string.Join(Environment.NewLine, rows.Select(r => string.Join("\t", r))));
        }
        protected override void Dispose(bool disposing) { if (disposing) { Detach(); controller.Dispose(); } base.Dispose(disposing); }
    }

    /// <summary>Writes lines of text as a plain one-font PDF.</summary>
    internal static class SimplePdf
    {
        public static void Write(string path, IList<string> lines)
        {
            const int perPage = 60;
            int pages = Math.Max(1, (lines.Count + perPage - 1) / perPage);
            var objs = new List<string>();
            string kids = string.Join(" ", Enumerable.Range(0, pages).Select(i => (4 + i * 2) + " 0 R"));
            objs.Add("<< /Type /Catalog /Pages 2 0 R >>");
            objs.Add("<< /Type /Pages /Kids [" + kids + "] /Count " + pages + " >>");
            objs.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>");
            for (int p = 0; p < pages; p++)
            {
                var sb = new StringBuilder("BT /F1 9 Tf 12 TL 36 806 Td\n");
                foreach (var l in lines.Skip(p * perPage).Take(perPage))
                    sb.Append('(').Append(l.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)")).Append(") '\n");
                sb.Append("ET");
                var content = sb.ToString();
                objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " + (5 + p * 2) + " 0 R >>");
                objs.Add("<< /Length " + Encoding.GetEncoding(1252).GetByteCount(content) + " >>\nstream\n" + content + "\nendstream");
            }
            var enc = Encoding.GetEncoding(1252);
            using (var f = File.Create(path))
            {
                var offsets = new List<long>();
                Action<string> put = s => { var b = enc.GetBytes(s); f.Write(b, 0, b.Length); };
                put("%PDF-1.4\n");
                for (int i = 0; i < objs.Count; i++) { offsets.Add(f.Position); put((i + 1) + " 0 obj\n" + objs[i] + "\nendobj\n"); }
                long xref = f.Position;
                put("xref\n0 " + (objs.Count + 1) + "\n0000000000 65535 f \n");
                foreach (var o in offsets) put(o.ToString("D10") + " 00000 n \n");
                put("trailer\n<< /Size " + (objs.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            }
        }
    }

    /// <summary>Print preview of a table of text.</summary>
    internal static class SimplePrint
    {
        public static void Preview(string title, string[] header, List<string[]> rows)
        {
            var doc = new System.Drawing.Printing.PrintDocument { DocumentName = title };
            int next = 0;
            doc.BeginPrint += (s, e) => next = 0;
            doc.PrintPage += (s, e) =>
            {
                var font = new Font(FontFamily.GenericSansSerif, 8);
                float y = e.MarginBounds.Top, lh = font.GetHeight(e.Graphics) + 2;
                var all = new List<string[]> { header }; all.AddRange(rows);
                float colW = e.MarginBounds.Width / (float)Math.Max(1, header.Length);
                while (next < all.Count && y + lh < e.MarginBounds.Bottom)
                {
                    for (int i = 0; i < all[next].Length; i++)
                        e.Graphics.DrawString(all[next][i], font, Brushes.Black, new RectangleF(e.MarginBounds.Left + i * colW, y, colW, lh));
                    y += lh; next++;
                }
                e.HasMorePages = next < all.Count;
            };
            using (var d = new PrintPreviewDialog { Document = doc }) d.ShowDialog();
        }
    }
}

namespace DevExpress.XtraGrid.Views.Base.Handler
{
    /// <summary>Gets the keys and mouse of a view.</summary>
    public class BaseViewHandler
    {
        public BaseViewHandler(BaseView view) { View = view; }
        protected BaseView View { get; private set; }
        /// <summary>
        /// Only key-down reaches the handler in this stub, so OnKeyUp and OnMouseDown are never
        /// called. DevExpress also routes key-up and mouse input through the view's handler.
        /// </summary>
        internal void ProcessKeyDown(KeyEventArgs e) { OnKeyDown(e); }
        protected virtual void OnKeyDown(KeyEventArgs e) { }
        protected virtual void OnKeyUp(KeyEventArgs e) { }
        protected virtual void OnMouseDown(MouseEventArgs e) { }
    }
}

namespace DevExpress.XtraGrid.Views.Base.ViewInfo
{
    public class BaseViewInfo
    {
        public BaseViewInfo(BaseView view) { View = view; }
        public BaseView View { get; private set; }
    }
}

namespace DevExpress.XtraGrid.Views.Card
{
    public class CardView : ColumnView
    {
        public CardView() { }
        public CardView(GridControl grid) : base(grid) { }
        /// <summary>
        /// A CardView's rows appear as table rows on the DataGridView, not as the separate cards
        /// DevExpress draws.
        /// </summary>
        protected override string ViewName { get { return "CardView"; } }
    }
}
