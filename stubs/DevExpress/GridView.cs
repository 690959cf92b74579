// Stands in for DevExpress WinForms (DevExpress.XtraGrid.Views.Grid and .BandedGrid with their
// Handler, ViewInfo and Drawing namespaces): the grid and banded views, an auto-filter row and
// the column menu; only the types and members this project calls, written from those callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Data.Filtering;
using DevExpress.Utils;
using DevExpress.Utils.Menu;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Localization;
using DevExpress.XtraGrid.Menu;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;

namespace DevExpress.XtraGrid.Views.Grid
{
    /// <summary>
    /// Imitates the DevExpress grid and banded grid views on top of a WinForms DataGridView
    /// surface. Some option setters fire a Changed delegate that reruns ApplyOptions. ApplyOptions
    /// copies header, line, selection and width settings onto the surface and rebuilds a panel of
    /// text boxes that acts as the auto-filter row, whose entries combine into ActiveFilterString.
    /// Right-clicks on the header area build a column menu, and hit tests translate DataGridView
    /// results into GridHitTest values. The banded view reuses all of this without drawing its
    /// bands.
    /// </summary>
    public enum GridState { Normal, Editing, ColumnDragging, ColumnSizing, Selection }
    public enum GridMultiSelectMode { RowSelect, CellSelect }
    public enum NewItemRowPosition { None, Top, Bottom }
    public enum DrawFocusRectStyle { None, CellFocus, RowFocus, RowFullFocus }
    public enum GridMenuType { User, Summary, Column, Group, Row }

    public class GridOptionsView
    {
        internal Action Changed;
        bool showAutoFilterRow, showColumnHeaders = true, showIndicator = true, showGroupPanel = true, showHorz = true, showVert = true;
        public bool ShowAutoFilterRow { get { return showAutoFilterRow; } set { showAutoFilterRow = value; Changed?.Invoke(); } }
        /// <summary>
        /// Stored only, without calling Changed, so the group panel never changes in this stub; in
        /// DevExpress this setting shows or hides the group panel.
        /// </summary>
        public bool ShowGroupPanel { get { return showGroupPanel; } set { showGroupPanel = value; } }
        public bool ShowColumnHeaders { get { return showColumnHeaders; } set { showColumnHeaders = value; Changed?.Invoke(); } }
        public bool ShowIndicator { get { return showIndicator; } set { showIndicator = value; Changed?.Invoke(); } }
        public bool ShowHorzLines { get { return showHorz; } set { showHorz = value; Changed?.Invoke(); } }
        public bool ShowVertLines { get { return showVert; } set { showVert = value; Changed?.Invoke(); } }
        /// <summary>
        /// NewItemRowPosition, ShowFilterPanelMode, EnableAppearanceEvenRow and ShowFooter are only
        /// stored in this stub; in DevExpress they add the new-item row, the filter panel, the
        /// even-row appearance and the footer.
        /// </summary>
        public NewItemRowPosition NewItemRowPosition { get; set; }
        public ShowFilterPanelMode ShowFilterPanelMode { get; set; }
        public bool ColumnAutoWidth { get; set; } = true;
        public bool EnableAppearanceEvenRow { get; set; }
        public bool ShowFooter { get; set; }
    }
    public class GridOptionsSelection
    {
        internal Action Changed;
        GridMultiSelectMode multiSelectMode;
        public bool MultiSelect { get; set; }
        public GridMultiSelectMode MultiSelectMode { get { return multiSelectMode; } set { multiSelectMode = value; Changed?.Invoke(); } }
        public bool EnableAppearanceFocusedCell { get; set; } = true;
        public bool EnableAppearanceFocusedRow { get; set; } = true;
        public bool InvertSelection { get; set; }
    }
    public class GridOptionsNavigation
    {
        public bool EnterMoveNextColumn { get; set; }
        public bool AutoFocusNewRow { get; set; }
    }
    public class GridOptionsCustomization
    {
        public bool AllowGroup { get; set; } = true;
        public bool AllowSort { get; set; } = true;
        public bool AllowFilter { get; set; } = true;
        public bool AllowColumnMoving { get; set; } = true;
        public bool AllowQuickHideColumns { get; set; } = true;
    }
    public class GridOptionsMenu
    {
        public bool EnableColumnMenu { get; set; } = true;
        public bool EnableGroupPanelMenu { get; set; } = true;
        public bool EnableFooterMenu { get; set; } = true;
    }
    public class GridOptionsBehavior : ColumnViewOptionsBehavior
    {
    }

    public class GridMenuEventArgs : EventArgs
    {
        public GridMenuEventArgs(GridMenuType menuType, GridViewMenu menu, GridHitInfo hitInfo) { MenuType = menuType; Menu = menu; HitInfo = hitInfo; Allow = true; }
        public GridMenuType MenuType { get; private set; }
        public GridViewMenu Menu { get; set; }
        public GridHitInfo HitInfo { get; private set; }
        public Point Point { get { return HitInfo.HitPoint; } }
        public bool Allow { get; set; }
    }
    public delegate void GridMenuEventHandler(object sender, GridMenuEventArgs e);

    public class GridMenuItemClickEventArgs : EventArgs
    {
        public GridMenuItemClickEventArgs(GridColumn column, GridMenuType menuType, DXMenuItem item) { Column = column; MenuType = menuType; DXMenuItem = item; }
        public GridColumn Column { get; private set; }
        public GridMenuType MenuType { get; private set; }
        public DXMenuItem DXMenuItem { get; private set; }
        public bool Handled { get; set; }
    }
    public delegate void GridMenuItemClickEventHandler(object sender, GridMenuItemClickEventArgs e);

    public class CustomRowCellEditEventArgs : EventArgs
    {
        public CustomRowCellEditEventArgs(int rowHandle, GridColumn column, RepositoryItem item, object cellValue) { RowHandle = rowHandle; Column = column; RepositoryItem = item; CellValue = cellValue; }
        public int RowHandle { get; private set; }
        public GridColumn Column { get; private set; }
        public RepositoryItem RepositoryItem { get; set; }
        public object CellValue { get; private set; }
    }
    public delegate void CustomRowCellEditEventHandler(object sender, CustomRowCellEditEventArgs e);

    public class FilterDateElement
    {
        public FilterDateElement(string caption, string tooltip, CriteriaOperator criteria) { Caption = caption; Tooltip = tooltip; Criteria = criteria; }
        public string Caption { get; set; }
        public string Tooltip { get; set; }
        public CriteriaOperator Criteria { get; set; }
        public bool Checked { get; set; }
    }
    public class FilterPopupDateEventArgs : EventArgs
    {
        public FilterPopupDateEventArgs(GridColumn column, List<FilterDateElement> list) { Column = column; List = list; }
        public GridColumn Column { get; private set; }
        public List<FilterDateElement> List { get; private set; }
    }
    public delegate void FilterPopupDateEventHandler(object sender, FilterPopupDateEventArgs e);

    public class FilterItem
    {
        public FilterItem(string text, object value) { Text = text; Value = value; }
        public string Text { get; private set; }
        public object Value { get; private set; }
        public override string ToString() { return Text; }
    }

    /// <summary>The values list shown for a column's filter button.</summary>
    public class ColumnFilterPopup : IDisposable
    {
        public ColumnFilterPopup(ColumnView view, GridColumn column, Control ownerControl, object creator) { View = view; Column = column; OwnerControl = ownerControl; }
        public ColumnView View { get; private set; }
        public GridColumn Column { get; private set; }
        public Control OwnerControl { get; private set; }
        public object FilterPopup { get; set; }
        public void Dispose() { }
    }

    /// <summary>The plain grid view: rows and columns, an auto-filter row, column menu.</summary>
    public class GridView : ColumnView
    {
        readonly GridOptionsView optionsView = new GridOptionsView();
        readonly Dictionary<GridColumn, TextBox> filterBoxes = new Dictionary<GridColumn, TextBox>();
        /// <summary>
        /// This stub never raises CustomRowCellEdit; DevExpress raises it for cells so that a
        /// handler can assign a different editor.
        /// </summary>
        public event CustomRowCellEditEventHandler CustomRowCellEdit;
        public event GridMenuEventHandler ShowGridMenu;
        public event GridMenuEventHandler PopupMenuShowing;
        public event GridMenuItemClickEventHandler GridMenuItemClick;
        public event FilterPopupDateEventHandler ShowFilterPopupDate;

        public GridView() { optionsView.Changed = OptionsSelection.Changed = () => ApplyOptions(); }
        public GridView(GridControl ownerGrid) : base(ownerGrid) { optionsView.Changed = OptionsSelection.Changed = () => ApplyOptions(); }
        protected override string ViewName { get { return "GridView"; } }
        public GridOptionsView OptionsView { get { return optionsView; } }
        public GridOptionsSelection OptionsSelection { get; } = new GridOptionsSelection();
        internal override bool MultiSelectRows { get { return OptionsSelection.MultiSelect; } }
        public GridOptionsNavigation OptionsNavigation { get; } = new GridOptionsNavigation();
        public GridOptionsCustomization OptionsCustomization { get; } = new GridOptionsCustomization();
        public GridOptionsMenu OptionsMenu { get; } = new GridOptionsMenu();
        public new GridOptionsBehavior OptionsBehavior { get { return (GridOptionsBehavior)base.OptionsBehavior; } }
        internal override ColumnViewOptionsBehavior CreateOptionsBehavior() { return new GridOptionsBehavior(); }
        public int GroupCount
        {
            get { return Columns.Count(c => c.GroupIndex >= 0); }
            set { int i = 0; foreach (var c in VisibleColumns) c.GroupIndex = i++ < value ? i - 1 : -1; }
        }
        public int DetailHeight { get; set; } = 350;
        public DrawFocusRectStyle FocusRectStyle { get; set; }
        public Rectangle CustomizationFormBounds { get; set; }
        /// <summary>
        /// This value is only stored, and rows take their height from GridViewInfo.CalcRowHeight
        /// instead; in DevExpress a positive value sets the height of the data rows.
        /// </summary>
        public int RowHeight { get; set; } = -1;
        public AppearanceObject AppearanceFocusedRow { get; } = new AppearanceObject();
        /// <summary>
        /// This does nothing in the stub; in DevExpress it expands every group row.
        /// </summary>
        public void ExpandAllGroups() { }

        internal override void ApplyOptions()
        {
            base.ApplyOptions();
            var s = Surface; if (s == null) return;
            s.ColumnHeadersVisible = optionsView.ShowColumnHeaders;
            s.RowHeadersVisible = optionsView.ShowIndicator;
            s.CellBorderStyle = optionsView.ShowHorzLines && optionsView.ShowVertLines ? DataGridViewCellBorderStyle.Single : optionsView.ShowHorzLines ? DataGridViewCellBorderStyle.SingleHorizontal : optionsView.ShowVertLines ? DataGridViewCellBorderStyle.SingleVertical : DataGridViewCellBorderStyle.None;
            s.MultiSelect = OptionsSelection.MultiSelect;
            s.SelectionMode = OptionsSelection.MultiSelectMode == GridMultiSelectMode.RowSelect || !OptionsSelection.EnableAppearanceFocusedCell ? DataGridViewSelectionMode.FullRowSelect : DataGridViewSelectionMode.CellSelect;
            s.AutoSizeColumnsMode = optionsView.ColumnAutoWidth ? DataGridViewAutoSizeColumnsMode.Fill : DataGridViewAutoSizeColumnsMode.None;
            var vi = ViewInfoCore as GridViewInfo;
            if (vi != null) using (var g = s.CreateGraphics()) s.RowTemplate.Height = vi.CalcRowHeight(g, 0, vi.MinRowHeight, 0, false, null);
            BuildFilterRow();
        }

        // ------------------------------------------------------------ auto-filter row
        void BuildFilterRow()
        {
            var grid = GridControl; if (grid == null || grid.MainView != this) return;
            var panel = grid.FilterRow;
            panel.Visible = optionsView.ShowAutoFilterRow;
            if (!optionsView.ShowAutoFilterRow) return;
            var s = Surface;
            panel.SuspendLayout();
            foreach (var tb in filterBoxes.Values) tb.Dispose();
            filterBoxes.Clear();
            panel.Controls.Clear();
            int x = s.RowHeadersVisible ? s.RowHeadersWidth : 0;
            foreach (DataGridViewColumn dc in s.Columns)
            {
                var col = dc.Tag as GridColumn;
                var tb = new TextBox { Left = x, Top = 0, Width = dc.Width, Tag = col, Enabled = col != null && col.OptionsFilter.AllowAutoFilter };
                tb.KeyDown += (o, e) => { if (e.KeyCode == Keys.Enter) { e.SuppressKeyPress = true; OnFilterBoxCommit((TextBox)o); } };
                tb.TextChanged += (o, e) => { var c = (GridColumn)((TextBox)o).Tag; if (c != null && c.OptionsFilter.ImmediateUpdateAutoFilter) OnFilterBoxCommit((TextBox)o); };
                if (col != null) filterBoxes[col] = tb;
                panel.Controls.Add(tb);
                x += dc.Width;
            }
            panel.ResumeLayout();
        }
        bool committing;
        void OnFilterBoxCommit(TextBox box)
        {
            if (committing) return;
            committing = true;
            try
            {
                var col = (GridColumn)box.Tag;
                OnFilterRowValueChanging(col, box.Text);
                var parts = new List<CriteriaOperator>();
                foreach (var kv in filterBoxes)
                {
                    var text = kv.Value.Text;
                    if (string.IsNullOrEmpty(text)) continue;
                    parts.Add(AutoFilterCriteria(kv.Key, text));
                }
                CriteriaOperator crit = parts.Count == 0 ? null : parts.Count == 1 ? parts[0] : new GroupOperator(GroupOperatorType.And, parts.ToArray());
                ActiveFilterString = CriteriaOperator.ToString(crit);
            }
            finally { committing = false; }
        }
        CriteriaOperator AutoFilterCriteria(GridColumn col, string text)
        {
            var t = Nullable.GetUnderlyingType(col.ColumnType) ?? col.ColumnType;
            if (t == typeof(string) || t == typeof(object)) return new BinaryOperator(col.FieldName, text + "%", BinaryOperatorType.Like);
            try
            {
                object v = t == typeof(DateTime) ? DateTime.Parse(text) : t == typeof(Guid) ? (object)new Guid(text) : Convert.ChangeType(text, t);
                return new BinaryOperator(col.FieldName, v, BinaryOperatorType.Equal);
            }
            catch (Exception) { return new BinaryOperator(col.FieldName, text, BinaryOperatorType.Equal); }
        }
        internal override void ClearAutoFilterRow()
        {
            committing = true;
            try { foreach (var tb in filterBoxes.Values) tb.Text = ""; } finally { committing = false; }
        }
        internal override void BuildSurfaceColumns()
        {
            base.BuildSurfaceColumns();
            var s = Surface;
            if (s != null)
            {
                s.ColumnWidthChanged -= OnWidthChanged; s.ColumnWidthChanged += OnWidthChanged;
                s.Scroll -= OnScroll; s.Scroll += OnScroll;
            }
        }
        void OnWidthChanged(object sender, DataGridViewColumnEventArgs e) { BuildFilterRow(); }
        void OnScroll(object sender, ScrollEventArgs e)
        {
            if (e.ScrollOrientation == ScrollOrientation.HorizontalScroll && GridControl != null) GridControl.FilterRow.Left = -e.NewValue;
        }
        protected virtual void OnFilterRowValueChanging(GridColumn column, object value) { }
        protected virtual void ApplyColumnFilter(GridColumn column, FilterItem listBoxItem)
        {
            if (listBoxItem == null) return;
            // This replaces the whole active filter with this one column's condition, so other
            // columns' filters are dropped; DevExpress sets only this column's filter and keeps
            // the others.
            ActiveFilterString = CriteriaOperator.ToString(new BinaryOperator(column.FieldName, listBoxItem.Value, BinaryOperatorType.Equal));
        }
        protected virtual void OnFilterPopupCloseUp(GridColumn column) { }
        protected virtual ColumnFilterPopup CreateFilterPopup(GridColumn column, Control ownerControl, object creator) { return new ColumnFilterPopup(this, column, ownerControl, creator); }
        /// <summary>The distinct values of a column, for its filter list.</summary>
        protected virtual object[] GetFilterPopupValues(GridColumn column, bool showAll)
        {
            var set = new List<object>();
            for (int r = 0; r < RowCount; r++)
            {
                var v = GetRowCellValue(r, column);
                if (v != null && v != DBNull.Value && !set.Contains(v)) set.Add(v);
            }
            set.Sort((a, b) => Comparer.Default.Compare(a, b));
            return set.Select(v => (object)new FilterItem(Convert.ToString(v), v)).ToArray();
        }
        /// <summary>Shows a column's filter list and applies the value picked.</summary>
        public void ShowFilterPopup(GridColumn column)
        {
            using (var popup = CreateFilterPopup(column, GridControl, this))
            {
                var dateList = new List<FilterDateElement>();
                if ((Nullable.GetUnderlyingType(column.ColumnType) ?? column.ColumnType) == typeof(DateTime)) ShowFilterPopupDate?.Invoke(this, new FilterPopupDateEventArgs(column, dateList));
                var values = GetFilterPopupValues(column, true);
                var menu = new ContextMenuStrip();
                menu.Items.Add("(All)", null, (s, e) => { ActiveFilterString = null; OnFilterPopupCloseUp(column); });
                foreach (var d in dateList) { var de = d; menu.Items.Add(de.Caption, null, (s, e) => { ActiveFilterString = CriteriaOperator.ToString(de.Criteria); OnFilterPopupCloseUp(column); }); }
                foreach (var v in values.Take(200)) { var fi = v as FilterItem ?? new FilterItem(Convert.ToString(v), v); menu.Items.Add(fi.Text, null, (s, e) => { ApplyColumnFilter(column, fi); OnFilterPopupCloseUp(column); }); }
                menu.Show(Cursor.Position);
            }
        }
        public virtual void ShowFilterEditor(GridColumn column)
        {
            using (var f = new Form { Text = "Filter", Width = 420, Height = 220, StartPosition = FormStartPosition.CenterParent })
            {
                var fc = new DevExpress.XtraEditors.FilterControl { Dock = DockStyle.Fill, FilterString = ActiveFilterString };
                var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
                f.Controls.Add(fc); f.Controls.Add(ok); f.AcceptButton = ok;
                if (f.ShowDialog(GridControl) == DialogResult.OK) ActiveFilterString = fc.FilterString;
            }
        }


        // ------------------------------------------------------------ hit info and menus
        public GridHitInfo CalcHitInfo(Point pt)
        {
            var info = new GridHitInfo { HitPoint = pt };
            var s = Surface; if (s == null) return info;
            var local = s.ClientRectangle.Contains(pt) ? pt : s.PointToClient(pt);
            var ht = s.HitTest(local.X, local.Y);
            info.HitPoint = local;
            if (ht.ColumnIndex >= 0) info.Column = s.Columns[ht.ColumnIndex].Tag as GridColumn;
            info.RowHandle = ht.RowIndex >= 0 ? ht.RowIndex : GridControl.InvalidRowHandle;
            switch (ht.Type)
            {
                case DataGridViewHitTestType.ColumnHeader: info.HitTest = GridHitTest.Column; break;
                case DataGridViewHitTestType.RowHeader: info.HitTest = GridHitTest.RowIndicator; break;
                case DataGridViewHitTestType.Cell: info.HitTest = GridHitTest.RowCell; break;
                case DataGridViewHitTestType.TopLeftHeader: info.HitTest = GridHitTest.ColumnPanel; break;
                default: info.HitTest = GridHitTest.EmptyRow; break;
            }
            return info;
        }
        public GridHitInfo CalcHitInfo(int x, int y) { return CalcHitInfo(new Point(x, y)); }
        internal override void OnRightClick(MouseEventArgs e)
        {
            var hi = CalcHitInfo(e.Location);
            // Only right-clicks on the column header area open a menu here; DevExpress also raises
            // PopupMenuShowing for the group panel, the footer and rows.
            if (!hi.InColumnPanel || !OptionsMenu.EnableColumnMenu) return;
            var menu = new GridViewColumnMenu(this, hi.Column);
            AddDefaultColumnItems(menu, hi.Column);
            var args = new GridMenuEventArgs(GridMenuType.Column, menu, hi);
            ShowGridMenu?.Invoke(this, args);
            PopupMenuShowing?.Invoke(this, args);
            if (args.Allow && args.Menu != null) args.Menu.Show(Surface, e.Location);
        }
        void AddDefaultColumnItems(GridViewColumnMenu menu, GridColumn column)
        {
            var loc = GridLocalizer.Active;
            Action<GridStringId, EventHandler> add = (id, h) =>
            {
                var item = new DXMenuItem(loc.GetLocalizedString(id)) { Tag = id };
                item.Click += (s, e) =>
                {
                    var ce = new GridMenuItemClickEventArgs(column, GridMenuType.Column, item);
                    GridMenuItemClick?.Invoke(this, ce);
                    if (!ce.Handled) h(s, e);
                };
                menu.Items.Add(item);
            };
            if (column != null)
            {
                add(GridStringId.MenuColumnSortAscending, (s, e) => { if (OptionsCustomization.AllowSort) { ClearSorting(); column.SortOrder = DevExpress.Data.ColumnSortOrder.Ascending; } });
                add(GridStringId.MenuColumnSortDescending, (s, e) => { if (OptionsCustomization.AllowSort) { ClearSorting(); column.SortOrder = DevExpress.Data.ColumnSortOrder.Descending; } });
                add(GridStringId.MenuColumnClearSorting, (s, e) => ClearSorting());
                if (OptionsCustomization.AllowGroup && column.OptionsColumn.AllowGroup != DefaultBoolean.False)
                    add(column.GroupIndex < 0 ? GridStringId.MenuColumnGroup : GridStringId.MenuColumnUnGroup, (s, e) => column.GroupIndex = column.GroupIndex < 0 ? GroupCount : -1);
            }
            add(optionsView.ShowAutoFilterRow ? GridStringId.MenuColumnAutoFilterRowHide : GridStringId.MenuColumnAutoFilterRowShow, (s, e) => optionsView.ShowAutoFilterRow = !optionsView.ShowAutoFilterRow);
            add(GridStringId.MenuColumnFilterEditor, (s, e) => ShowFilterEditor(column));
        }
        internal override bool AllowSortOf(GridColumn c) { return OptionsCustomization.AllowSort && c.OptionsColumn.AllowSort != DefaultBoolean.False; }
    }
}

namespace DevExpress.XtraGrid.Views.Grid.ViewInfo
{
    public enum GridHitTest { None, Column, ColumnEdge, ColumnButton, ColumnFilterButton, ColumnPanel, RowCell, RowIndicator, RowGroupButton, Row, RowPreview, RowDetail, EmptyRow, GroupPanel, GroupPanelColumn, Footer, FilterPanel, VScrollBar, HScrollBar }

    public class GridHitInfo
    {
        public GridHitInfo() { RowHandle = GridControl.InvalidRowHandle; }
        public GridHitTest HitTest { get; set; }
        public Point HitPoint { get; set; }
        public GridColumn Column { get; set; }
        public int RowHandle { get; set; }
        public bool InColumnPanel { get { return HitTest == GridHitTest.Column || HitTest == GridHitTest.ColumnPanel || HitTest == GridHitTest.ColumnEdge || HitTest == GridHitTest.ColumnButton || HitTest == GridHitTest.ColumnFilterButton; } }
        public bool InGroupPanel { get { return HitTest == GridHitTest.GroupPanel || HitTest == GridHitTest.GroupPanelColumn; } }
        public bool InRow { get { return RowHandle != GridControl.InvalidRowHandle; } }
        public bool IsValid { get { return HitTest != GridHitTest.None; } }
    }

    public class GridColumnsInfo : List<GridColumn> { }

    /// <summary>Measures the grid view; the row height comes from CalcRowHeight.</summary>
    public class GridViewInfo : DevExpress.XtraGrid.Views.Base.ViewInfo.BaseViewInfo
    {
        public GridViewInfo(GridView gridView) : base(gridView) { }
        public new GridView View { get { return (GridView)base.View; } }
        public virtual int MinRowHeight { get { return 20; } }
        /// <summary>
        /// This ignores the row, level, cache and column arguments and returns the larger of min
        /// and the font height rounded up plus 6. For example, a font height of 15.3 gives 16 + 6 =
        /// 22. DevExpress measures the row's cells instead.
        /// </summary>
        public virtual int CalcRowHeight(Graphics graphics, int rowHandle, int min, int level, bool useCache, GridColumnsInfo columns)
        {
            int text = View?.GridControl != null ? (int)Math.Ceiling(View.GridControl.Font.GetHeight(graphics)) + 6 : 0;
            return Math.Max(min, text);
        }
    }
}

namespace DevExpress.XtraGrid.Views.Grid.Handler
{
    public class GridHandler : DevExpress.XtraGrid.Views.Base.Handler.BaseViewHandler
    {
        public GridHandler(GridView gridView) : base(gridView) { }
        protected new GridView View { get { return (GridView)base.View; } }
    }
}

namespace DevExpress.XtraGrid.Views.Grid.Drawing
{
    public class GridPainter : BaseViewPainter
    {
        public GridPainter(GridView view) : base(view) { }
        public new GridView View { get { return (GridView)base.View; } }
    }
}

namespace DevExpress.XtraGrid.Views.BandedGrid
{
    public enum BandedGridState { Normal, Editing, BandDragging, BandSizing }

    public class BandedGridColumn : GridColumn
    {
        public BandedGridColumn() { }
        public int RowIndex { get; set; }
        public int ColIndex { get { return VisibleIndex; } }
    }

    public class BandedGridColumnCollection : GridColumnCollection
    {
        public BandedGridColumnCollection(ColumnView view) : base(view) { }
        protected override GridColumn CreateColumn() { return new BandedGridColumn(); }
        public new BandedGridColumn this[int index] { get { return (BandedGridColumn)base[index]; } }
        public new BandedGridColumn this[string fieldName] { get { return (BandedGridColumn)base[fieldName]; } }
    }

    public class GridBandColumnCollection : Collection<BandedGridColumn>
    {
        public void AddRange(BandedGridColumn[] columns) { foreach (var c in columns) Add(c); }
    }

    [DesignTimeVisible(false), ToolboxItem(false)]
    public class GridBand : Component
    {
        public GridBand() { }
        public string Caption { get; set; }
        public string Name { get; set; }
        public bool Visible { get; set; } = true;
        public int VisibleIndex { get; set; }
        public int Width { get; set; }
        public FixedStyle Fixed { get; set; }
        public GridBandColumnCollection Columns { get; } = new GridBandColumnCollection();
        public GridBandCollection Children { get; } = new GridBandCollection();
        public AppearanceObject AppearanceHeader { get; } = new AppearanceObject();
    }
    public class GridBandCollection : Collection<GridBand>
    {
        public void AddRange(GridBand[] bands) { foreach (var b in bands) Add(b); }
        public GridBand this[string name] { get { return this.FirstOrDefault(b => b.Name == name); } }
    }

    /// <summary>A grid view whose columns sit under bands; shown as a grid view.</summary>
    public class BandedGridView : DevExpress.XtraGrid.Views.Grid.GridView
    {
        public BandedGridView() { }
        public BandedGridView(GridControl ownerGrid) : base(ownerGrid) { }
        protected override string ViewName { get { return "BandedGridView"; } }
        internal override string BaseInfoFallback { get { return "BandedGridView"; } }
        // Columns is ColumnView's (a BandedGridColumnCollection): a second, typed Columns would leave
        // Mono's late binder two members and no Columns(name) call.
        protected override GridColumnCollection CreateColumnCollection() { return new BandedGridColumnCollection(this); }
        public GridBandCollection Bands { get; } = new GridBandCollection();
        public new DevExpress.XtraGrid.Views.BandedGrid.ViewInfo.BandedGridHitInfo CalcHitInfo(Point pt)
        {
            var g = base.CalcHitInfo(pt);
            // Band is left null in this stub; DevExpress fills it when the point is over a band
            // header.
            return new DevExpress.XtraGrid.Views.BandedGrid.ViewInfo.BandedGridHitInfo { HitTest = g.HitTest, HitPoint = g.HitPoint, Column = g.Column, RowHandle = g.RowHandle };
        }
        public new DevExpress.XtraGrid.Views.BandedGrid.ViewInfo.BandedGridHitInfo CalcHitInfo(int x, int y) { return CalcHitInfo(new Point(x, y)); }
    }

    public class AdvBandedGridView : BandedGridView
    {
        public AdvBandedGridView() { }
        public AdvBandedGridView(GridControl grid) : base(grid) { }
        protected override string ViewName { get { return "AdvBandedGridView"; } }
    }
}

namespace DevExpress.XtraGrid.Views.BandedGrid.Handler
{
    public class BandedGridHandler : DevExpress.XtraGrid.Views.Grid.Handler.GridHandler
    {
        public BandedGridHandler(BandedGridView view) : base(view) { }
        protected new BandedGridView View { get { return (BandedGridView)base.View; } }
    }
}

namespace DevExpress.XtraGrid.Views.BandedGrid.ViewInfo
{
    public enum BandedGridHitTest { None, Column, Band, BandPanel, RowCell, ColumnPanel }
    public class BandedGridHitInfo : GridHitInfo
    {
        public GridBand Band { get; set; }
        /// <summary>
        /// This is always false in the stub; in DevExpress it is true when the point lies over the
        /// band panel.
        /// </summary>
        public bool InBandPanel { get { return false; } }
    }
    public class BandedGridViewInfo : GridViewInfo
    {
        public BandedGridViewInfo(BandedGridView view) : base(view) { }
    }
}

namespace DevExpress.XtraGrid.Views.BandedGrid.Drawing
{
    public class BandedGridPainter : DevExpress.XtraGrid.Views.Grid.Drawing.GridPainter
    {
        public BandedGridPainter(BandedGridView view) : base(view) { }
    }
}
