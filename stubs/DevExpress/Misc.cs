// Stands in for DevExpress WinForms (DevExpress.XtraTab, XtraTreeList, XtraVerticalGrid,
// XtraNavBar, XtraPivotGrid): each control is the nearest WinForms control (TabControl, TreeView,
// a DataGridView, a Panel of links); only the types and members this project calls, written
// from those callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using DevExpress.Utils;
using DevExpress.Utils.Menu;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraTab
{
    public class TabPageChangedEventArgs : EventArgs
    {
        public TabPageChangedEventArgs(XtraTabPage prevPage, XtraTabPage page) { PrevPage = prevPage; Page = page; }
        public XtraTabPage PrevPage { get; private set; }
        public XtraTabPage Page { get; private set; }
    }
    public delegate void TabPageChangedEventHandler(object sender, TabPageChangedEventArgs e);

    public class XtraTabPage : TabPage
    {
        readonly AppearanceObject appearance = new AppearanceObject();
        public XtraTabPage() { appearance.Bind(this); UseVisualStyleBackColor = true; }
        public AppearanceObject Appearance { get { return appearance; } }
        public XtraTabControl TabControl { get { return Parent as XtraTabControl; } }
        public bool PageVisible
        {
            get { return pageVisible; }
            set { pageVisible = value; TabControl?.SetPageVisible(this, value); }
        }
        bool pageVisible = true;
        /// <summary>
        /// Image is only stored: no image is drawn on the tab header, whereas a DevExpress tab page
        /// shows this image there.
        /// </summary>
        public Image Image { get; set; }
        public string Tooltip { get { return ToolTipText; } set { ToolTipText = value; } }
    }

    public class XtraTabPageCollection : IEnumerable<XtraTabPage>
    {
        readonly XtraTabControl owner;
        internal XtraTabPageCollection(XtraTabControl owner) { this.owner = owner; }
        internal readonly List<XtraTabPage> all = new List<XtraTabPage>();
        public XtraTabPage this[int index] { get { return all[index]; } }
        public int Count { get { return all.Count; } }
        public XtraTabPage Add(string text) { var p = new XtraTabPage { Text = text }; Add(p); return p; }
        public void Add(XtraTabPage page) { all.Add(page); if (page.PageVisible) owner.TabPages0.Add(page); }
        public void AddRange(XtraTabPage[] pages) { foreach (var p in pages) Add(p); }
        public void Remove(XtraTabPage page) { all.Remove(page); owner.TabPages0.Remove(page); }
        public void RemoveAt(int index) { Remove(all[index]); }
        public void Insert(int index, XtraTabPage page) { all.Insert(index, page); owner.RebuildPages(); }
        public bool Contains(XtraTabPage page) { return all.Contains(page); }
        public int IndexOf(XtraTabPage page) { return all.IndexOf(page); }
        public void Clear() { all.Clear(); owner.TabPages0.Clear(); }
        public IEnumerator<XtraTabPage> GetEnumerator() { return all.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class XtraTabControl : TabControl, ISupportInitialize
    {
        readonly XtraTabPageCollection pages;
        readonly AppearanceObject appearance = new AppearanceObject();
        XtraTabPage lastPage;
        public event TabPageChangedEventHandler SelectedPageChanged;
        public event TabPageChangingEventHandler SelectedPageChanging;
        public XtraTabControl() { pages = new XtraTabPageCollection(this); appearance.Bind(this); }
        public new XtraTabPageCollection TabPages { get { return pages; } }
        internal TabPageCollection TabPages0 { get { return base.TabPages; } }
        public AppearanceObject Appearance { get { return appearance; } }
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel();
        public DevExpress.XtraEditors.Controls.BorderStyles BorderStyle { get; set; }
        public object Images { get; set; }
        public XtraTabPage SelectedTabPage
        {
            get { return SelectedTab as XtraTabPage; }
            set { if (value != null && base.TabPages.Contains(value)) SelectedTab = value; }
        }
        public int SelectedTabPageIndex { get { return pages.IndexOf(SelectedTabPage); } set { if (value >= 0 && value < pages.Count) SelectedTabPage = pages[value]; } }
        internal void SetPageVisible(XtraTabPage page, bool visible)
        {
            if (visible && !base.TabPages.Contains(page)) RebuildPages();
            else if (!visible)
            {
                base.TabPages.Remove(page);
                // Mono keeps a removed selected page's index but leaves the page that moves into it
                // hidden; DevExpress shows that page and raises SelectedPageChanged.
                if (SelectedTab != null && !SelectedTab.Visible && IsHandleCreated) { ((Control)SelectedTab).Visible = true; OnSelectedIndexChanged(EventArgs.Empty); }
            }
        }
        internal void RebuildPages()
        {
            var sel = SelectedTabPage;
            base.TabPages.Clear();
            foreach (var p in pages.all) if (p.PageVisible) base.TabPages.Add(p);
            if (sel != null && base.TabPages.Contains(sel)) SelectedTab = sel;
        }
        protected override void OnSelecting(TabControlCancelEventArgs e)
        {
            base.OnSelecting(e);
            var ce = new TabPageChangingEventArgs(lastPage, e.TabPage as XtraTabPage);
            SelectedPageChanging?.Invoke(this, ce);
            e.Cancel = ce.Cancel;
        }
        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            var page = SelectedTabPage;
            SelectedPageChanged?.Invoke(this, new TabPageChangedEventArgs(lastPage, page));
            lastPage = page;
        }
        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (lastPage == null) lastPage = SelectedTabPage;
            if (e.Control is XtraTabPage p && !pages.all.Contains(p)) pages.all.Add(p);
        }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class TabPageChangingEventArgs : CancelEventArgs
    {
        public TabPageChangingEventArgs(XtraTabPage prevPage, XtraTabPage page) { PrevPage = prevPage; Page = page; }
        public XtraTabPage PrevPage { get; private set; }
        public XtraTabPage Page { get; private set; }
    }
    public delegate void TabPageChangingEventHandler(object sender, TabPageChangingEventArgs e);
}

namespace DevExpress.XtraTreeList.Columns
{
    [DesignTimeVisible(false), ToolboxItem(false)]
    public class TreeListColumn : Component
    {
        public string Caption { get; set; }
        public string FieldName { get; set; }
        public string Name { get; set; }
        public bool Visible { get; set; } = true;
        public int VisibleIndex { get; set; }
        public int Width { get; set; } = 100;
        public int MinWidth { get; set; }
        public int AbsoluteIndex { get; internal set; }
        public DevExpress.XtraTreeList.Columns.TreeListOptionsColumn OptionsColumn { get; } = new TreeListOptionsColumn();
        public AppearanceObject AppearanceCell { get; } = new AppearanceObject();
    }
    public class TreeListOptionsColumn { public bool AllowEdit { get; set; } = true; public bool AllowSort { get; set; } = true; public bool ReadOnly { get; set; } }
    public class TreeListColumnCollection : Collection<TreeListColumn>
    {
        public void AddRange(TreeListColumn[] columns) { foreach (var c in columns) { c.AbsoluteIndex = Count; Add(c); } }
        public TreeListColumn this[string fieldName] { get { return this.FirstOrDefault(c => c.FieldName == fieldName || c.Name == fieldName); } }
    }
}

namespace DevExpress.XtraTreeList.Nodes
{
    /// <summary>A node of a TreeList: the values of its columns, shown by a TreeNode.</summary>
    public class TreeListNode
    {
        internal readonly TreeNode view;
        internal object[] values;
        readonly TreeListNodes nodes;
        internal TreeListNode(DevExpress.XtraTreeList.TreeList owner, object[] values, TreeListNode parent)
        {
            TreeList = owner; this.values = values ?? new object[0]; ParentNode = parent;
            view = new TreeNode(Convert.ToString(this.values.FirstOrDefault())) { Tag = this };
            nodes = new TreeListNodes(owner, this);
        }
        public DevExpress.XtraTreeList.TreeList TreeList { get; private set; }
        public TreeListNode ParentNode { get; private set; }
        public TreeListNode RootNode { get { var n = this; while (n.ParentNode != null) n = n.ParentNode; return n; } }
        public TreeListNodes Nodes { get { return nodes; } }
        public int Level { get { return ParentNode == null ? 0 : ParentNode.Level + 1; } }
        public int Id { get; internal set; }
        public object Tag { get; set; }
        public bool Expanded { get { return view.IsExpanded; } set { if (value) view.Expand(); else view.Collapse(); } }
        public bool Selected { get { return view.IsSelected; } }
        public bool Checked { get { return view.Checked; } set { view.Checked = value; } }
        public object GetValue(object column)
        {
            int i = column is int n ? n : column is DevExpress.XtraTreeList.Columns.TreeListColumn c ? c.AbsoluteIndex : TreeList.Columns.IndexOf(TreeList.Columns[Convert.ToString(column)]);
            return i >= 0 && i < values.Length ? values[i] : null;
        }
        public void SetValue(object column, object value)
        {
            int i = column is int n ? n : column is DevExpress.XtraTreeList.Columns.TreeListColumn c ? c.AbsoluteIndex : TreeList.Columns.IndexOf(TreeList.Columns[Convert.ToString(column)]);
            if (i < 0) return;
            if (i >= values.Length) Array.Resize(ref values, i + 1);
            values[i] = value;
            if (i == 0) view.Text = Convert.ToString(value);
        }
        public string GetDisplayText(object column) { return Convert.ToString(GetValue(column)); }
        public object this[object column] { get { return GetValue(column); } set { SetValue(column, value); } }
    }

    public class TreeListNodes : IEnumerable<TreeListNode>
    {
        readonly DevExpress.XtraTreeList.TreeList owner;
        readonly TreeListNode parent;
        internal readonly List<TreeListNode> list = new List<TreeListNode>();
        internal TreeListNodes(DevExpress.XtraTreeList.TreeList owner, TreeListNode parent) { this.owner = owner; this.parent = parent; }
        public int Count { get { return list.Count; } }
        public TreeListNode this[int index] { get { return list[index]; } }
        public TreeListNode ParentNode { get { return parent; } }
        internal void AddNode(TreeListNode n)
        {
            list.Add(n);
            if (parent == null) owner.View.Nodes.Add(n.view); else parent.view.Nodes.Add(n.view);
        }
        internal void RemoveNode(TreeListNode n) { list.Remove(n); n.view.Remove(); }
        public IEnumerator<TreeListNode> GetEnumerator() { return list.ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}

namespace DevExpress.XtraTreeList
{
    using DevExpress.XtraTreeList.Nodes;
    using DevExpress.XtraTreeList.Columns;

    public class NodeEventArgs : EventArgs
    {
        public NodeEventArgs(TreeListNode node) { Node = node; }
        public TreeListNode Node { get; private set; }
    }
    public class BeforeExpandEventArgs : NodeEventArgs
    {
        public BeforeExpandEventArgs(TreeListNode node) : base(node) { CanExpand = true; }
        public bool CanExpand { get; set; }
    }
    public delegate void BeforeExpandEventHandler(object sender, BeforeExpandEventArgs e);
    public class FocusedNodeChangedEventArgs : NodeEventArgs
    {
        public FocusedNodeChangedEventArgs(TreeListNode oldNode, TreeListNode node) : base(node) { OldNode = oldNode; }
        public TreeListNode OldNode { get; private set; }
    }
    public delegate void FocusedNodeChangedEventHandler(object sender, FocusedNodeChangedEventArgs e);

    public class TreeListOptionsBehavior { public bool Editable { get; set; } = true; public bool PopulateServiceColumns { get; set; } }
    public class TreeListOptionsSelection { public bool InvertSelection { get; set; } public bool MultiSelect { get; set; } public bool EnableAppearanceFocusedCell { get; set; } = true; }
    public class TreeListOptionsView
    {
        public bool ShowColumns { get; set; } = true;
        public bool ShowHorzLines { get; set; } = true;
        public bool ShowVertLines { get; set; } = true;
        public bool ShowIndicator { get; set; } = true;
        public bool ShowButtons { get; set; } = true;
    }

    /// <summary>A tree of nodes with column values; shown by a TreeView (first column's text).</summary>
    public class TreeList : Control, ISupportInitialize
    {
        internal readonly TreeView View = new TreeView { Dock = DockStyle.Fill, HideSelection = false };
        readonly TreeListNodes nodes;
        TreeListNode focused;
        int nextId;
        public event BeforeExpandEventHandler BeforeExpand;
        public event FocusedNodeChangedEventHandler FocusedNodeChanged;
        public event EventHandler AfterExpand;
        public TreeList()
        {
            nodes = new TreeListNodes(this, null);
            Controls.Add(View);
            View.BeforeExpand += (s, e) =>
            {
                var n = e.Node.Tag as TreeListNode; if (n == null) return;
                var be = new BeforeExpandEventArgs(n);
                BeforeExpand?.Invoke(this, be);
                e.Cancel = !be.CanExpand;
            };
            View.AfterExpand += (s, e) => AfterExpand?.Invoke(this, EventArgs.Empty);
            View.AfterSelect += (s, e) =>
            {
                var old = focused; focused = e.Node?.Tag as TreeListNode;
                FocusedNodeChanged?.Invoke(this, new FocusedNodeChangedEventArgs(old, focused));
            };
            View.KeyDown += (s, e) => OnKeyDown(e);
            View.MouseDown += (s, e) => OnMouseDown(e);
            View.DoubleClick += (s, e) => OnDoubleClick(e);
        }
        public TreeListColumnCollection Columns { get; } = new TreeListColumnCollection();
        public TreeListNodes Nodes { get { return nodes; } }
        public TreeListOptionsBehavior OptionsBehavior { get; } = new TreeListOptionsBehavior();
        public TreeListOptionsSelection OptionsSelection { get; } = new TreeListOptionsSelection();
        public TreeListOptionsView OptionsView { get; } = new TreeListOptionsView();
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel();
        /// <summary>
        /// DataSource is only stored, and no nodes are built from it, unlike the DevExpress
        /// TreeList, which creates its nodes from a bound source; here nodes exist only through
        /// AppendNode.
        /// </summary>
        public object DataSource { get; set; }
        public TreeListNode FocusedNode
        {
            get { return focused; }
            set { View.SelectedNode = value?.view; }
        }
        public TreeListNode AppendNode(object nodeData, TreeListNode parentNode)
        {
            var values = nodeData as object[] ?? new[] { nodeData };
            var n = new TreeListNode(this, values, parentNode) { Id = nextId++ };
            (parentNode == null ? nodes : parentNode.Nodes).AddNode(n);
            return n;
        }
        public TreeListNode AppendNode(object nodeData, int parentNodeId)
        {
            return AppendNode(nodeData, parentNodeId < 0 ? null : FindNodeByID(parentNodeId));
        }
        public TreeListNode AppendNode(object nodeData, int parentNodeId, int imageIndex, int selectImageIndex, int stateImageIndex)
        {
            // Only imageIndex reaches the TreeNode. selectImageIndex and stateImageIndex are
            // ignored, while DevExpress sets the node's select and state images from them.
            var n = AppendNode(nodeData, parentNodeId);
            if (imageIndex >= 0) n.view.ImageIndex = imageIndex;
            return n;
        }
        public TreeListNode AppendNode(object nodeData, TreeListNode parentNode, object tag) { var n = AppendNode(nodeData, parentNode); n.Tag = tag; return n; }
        public TreeListNode FindNodeByID(int id) { return All(nodes).FirstOrDefault(n => n.Id == id); }
        static IEnumerable<TreeListNode> All(TreeListNodes list) { foreach (var n in list) { yield return n; foreach (var c in All(n.Nodes)) yield return c; } }
        public void DeleteNode(TreeListNode node)
        {
            if (node == null) return;
            (node.ParentNode == null ? nodes : node.ParentNode.Nodes).RemoveNode(node);
        }
        public void ClearNodes() { nodes.list.Clear(); View.Nodes.Clear(); }
        public void BeginUpdate() { View.BeginUpdate(); }
        public void EndUpdate() { View.EndUpdate(); }
        public void ExpandAll() { View.ExpandAll(); }
        public void CollapseAll() { View.CollapseAll(); }
        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace DevExpress.XtraVerticalGrid.Rows
{
    public class RowProperties
    {
        public RowProperties() { }
        public RowProperties(string fieldName) { FieldName = fieldName; }
        public string FieldName { get; set; }
        public string Caption { get; set; }
        public RepositoryItem RowEdit { get; set; }
        public BaseRow Row { get; internal set; }
    }
    public class BaseRow : Component
    {
        public BaseRow() { Properties = new RowProperties { Row = this }; }
        public RowProperties Properties { get; private set; }
        public DevExpress.XtraVerticalGrid.VGridControl Grid { get; internal set; }
        public string Name { get; set; }
        public bool Visible { get; set; } = true;
    }
    public class EditorRow : BaseRow { }
    public class VGridRows : Collection<BaseRow>
    {
        public void AddRange(BaseRow[] rows) { foreach (var r in rows) Add(r); }
    }
}

namespace DevExpress.XtraVerticalGrid.Events
{
    using DevExpress.XtraVerticalGrid.Rows;
    public class GetCustomRowCellEditEventArgs : EventArgs
    {
        public GetCustomRowCellEditEventArgs(BaseRow row, int recordIndex, RepositoryItem item) { Row = row; RecordIndex = recordIndex; RepositoryItem = item; }
        public BaseRow Row { get; private set; }
        public int RecordIndex { get; private set; }
        public RepositoryItem RepositoryItem { get; set; }
    }
    public delegate void GetCustomRowCellEditEventHandler(object sender, GetCustomRowCellEditEventArgs e);
}

namespace DevExpress.XtraVerticalGrid
{
    using DevExpress.XtraVerticalGrid.Rows;
    using DevExpress.XtraVerticalGrid.Events;

    /// <summary>Records shown as columns, fields as rows (a DataGridView, one column per record).</summary>
    public class VGridControl : Control, ISupportInitialize
    {
        readonly DataGridView view = new DataGridView { Dock = DockStyle.Fill, AllowUserToAddRows = false, AllowUserToDeleteRows = false, RowHeadersWidth = 120 };
        object dataSource;
        public event GetCustomRowCellEditEventHandler CustomRecordCellEdit;
        public VGridControl()
        {
            Controls.Add(view);
            Rows = new VGridRows();
            view.CellValueChanged += (s, e) => { if (e.RowIndex >= 0 && e.ColumnIndex >= 0) SetCellValue(Rows[e.RowIndex], e.ColumnIndex, view[e.ColumnIndex, e.RowIndex].Value); };
        }
        /// <summary>
        /// Rows added after DataSource is set are not shown until DataSource is set again or
        /// EndInit runs, because only Fill builds the view; the DevExpress grid shows an added row
        /// at once.
        /// </summary>
        public VGridRows Rows { get; private set; }
        public object DataSource { get { return dataSource; } set { dataSource = value; Fill(); } }
        IList List { get { return DevExpress.Data.BaseGridController.ResolveList(dataSource, null); } }
        void Fill()
        {
            view.Columns.Clear(); view.Rows.Clear();
            var list = List; if (list == null) return;
            for (int r = 0; r < list.Count; r++) view.Columns.Add("r" + r, "#" + (r + 1));
            // Every row is drawn, including rows whose Visible is false, unlike DevExpress, which
            // hides such rows.
            foreach (var row in Rows)
            {
                row.Grid = this;
                var i = view.Rows.Add();
                view.Rows[i].HeaderCell.Value = row.Properties.Caption ?? row.Properties.FieldName;
                for (int r = 0; r < list.Count; r++)
                {
                    // Any RepositoryItem a handler puts on the args is dropped, and so is RowEdit,
                    // so each cell stays a plain DataGridView text cell; in DevExpress the item
                    // chosen in this event becomes that cell's editor.
                    CustomRecordCellEdit?.Invoke(this, new GetCustomRowCellEditEventArgs(row, r, row.Properties.RowEdit));
                    view[r, i].Value = GetCellValue(row, r);
                }
            }
        }
        public object GetCellValue(BaseRow row, int recordIndex)
        {
            var list = List; if (list == null || recordIndex < 0 || recordIndex >= list.Count) return null;
            var pd = TypeDescriptor.GetProperties(list[recordIndex]).Find(row.Properties.FieldName ?? "", true);
            return pd?.GetValue(list[recordIndex]);
        }
        public void SetCellValue(BaseRow row, int recordIndex, object value)
        {
            var list = List; if (list == null || recordIndex < 0 || recordIndex >= list.Count) return;
            var pd = TypeDescriptor.GetProperties(list[recordIndex]).Find(row.Properties.FieldName ?? "", true);
            if (pd != null && !Equals(pd.GetValue(list[recordIndex]), value)) pd.SetValue(list[recordIndex], value ?? DBNull.Value);
        }
        public void BeginInit() { }
        public void EndInit() { Fill(); }
    }
}

namespace DevExpress.XtraNavBar
{
    public enum NavBarImage { Default, Large, Small }
    public enum NavBarGroupStyle { Default, LargeIconsText, SmallIconsText, LargeIconsList, SmallIconsList, ControlContainer }

    public class NavElement : Component
    {
        public string Caption { get; set; }
        public string Name { get; set; }
        public object Tag { get; set; }
        public bool Visible { get; set; } = true;
        public Image SmallImage { get; set; }
        public Image LargeImage { get; set; }
        public int LargeImageIndex { get; set; } = -1;
        public string Hint { get; set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
    }
    public class NavBarItem : NavElement
    {
        public NavBarItem() { }
        public NavBarItem(string caption) { Caption = caption; }
        public event NavBarLinkEventHandler LinkClicked;
        internal void RaiseLinkClicked(NavBarItemLink link) { LinkClicked?.Invoke(this, new NavBarLinkEventArgs(link)); }
    }
    public class NavBarItemLink
    {
        public NavBarItemLink(NavBarItem item) { Item = item; }
        public NavBarItem Item { get; private set; }
        public NavBarGroup Group { get; internal set; }
        public string Caption { get { return Item.Caption; } }
    }
    public class NavBarLinkEventArgs : EventArgs
    {
        public NavBarLinkEventArgs(NavBarItemLink link) { Link = link; }
        public NavBarItemLink Link { get; private set; }
    }
    public delegate void NavBarLinkEventHandler(object sender, NavBarLinkEventArgs e);

    public class NavLinkCollection : Collection<NavBarItemLink>
    {
        internal Action Changed; internal NavBarGroup group;
        public void AddRange(NavBarItemLink[] links) { foreach (var l in links) Add(l); }
        public NavBarItemLink Add(NavBarItem item) { var l = new NavBarItemLink(item); Add(l); return l; }
        protected override void InsertItem(int index, NavBarItemLink item) { item.Group = group; base.InsertItem(index, item); Changed?.Invoke(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Changed?.Invoke(); }
        protected override void ClearItems() { base.ClearItems(); Changed?.Invoke(); }
    }
    public class NavBarGroup : NavElement
    {
        public NavBarGroup() { ItemLinks = new NavLinkCollection { group = this }; }
        public NavBarGroup(string caption) : this() { Caption = caption; }
        public NavLinkCollection ItemLinks { get; private set; }
        public bool Expanded { get; set; }
        public NavBarImage GroupCaptionUseImage { get; set; }
        public NavBarGroupStyle GroupStyle { get; set; }
        public NavBarControl NavBar { get; internal set; }
    }
    public class NavGroupCollection : Collection<NavBarGroup>
    {
        internal Action Changed; internal NavBarControl owner;
        public void AddRange(NavBarGroup[] groups) { foreach (var g in groups) Add(g); }
        /// <summary>
        /// Only inserts call Changed. Removing or clearing groups leaves their captions and links
        /// on the panel until another change rebuilds it, whereas DevExpress takes a removed group
        /// off the control.
        /// </summary>
        protected override void InsertItem(int index, NavBarGroup item) { item.NavBar = owner; item.ItemLinks.Changed = Changed; base.InsertItem(index, item); Changed?.Invoke(); }
    }
    public class NavItemCollection : Collection<NavBarItem>
    {
        public void AddRange(NavBarItem[] items) { foreach (var i in items) Add(i); }
    }
    public class OptionsNavPane { public int ExpandedWidth { get; set; } }

    /// <summary>Groups of links; shown as captions and link labels in a scrolling panel.</summary>
    public class NavBarControl : Control, ISupportInitialize
    {
        readonly FlowLayoutPanel panel = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, WrapContents = false, AutoScroll = true };
        int init;
        public event NavBarLinkEventHandler LinkClicked;
        public event NavBarLinkEventHandler SelectedLinkChanged;
        public NavBarControl()
        {
            Groups = new NavGroupCollection { Changed = Rebuild, owner = this };
            Controls.Add(panel);
        }
        public NavGroupCollection Groups { get; private set; }
        public NavItemCollection Items { get; } = new NavItemCollection();
        public NavBarGroup ActiveGroup { get; set; }
        public bool AllowSelectedLink { get; set; }
        public string ContentButtonHint { get; set; }
        public object LargeImages { get; set; }
        public object SmallImages { get; set; }
        public OptionsNavPane OptionsNavPane { get; } = new OptionsNavPane();
        public NavBarItemLink SelectedLink { get; set; }
        void Rebuild()
        {
            if (init > 0) return;
            panel.SuspendLayout();
            panel.Controls.Clear();
            // Groups and links are listed whatever their Visible value, and Expanded and
            // ActiveGroup play no part, so nothing collapses or hides as it would in DevExpress.
            foreach (var g in Groups)
            {
                panel.Controls.Add(new Label { Text = g.Caption, Font = new Font(Font, FontStyle.Bold), AutoSize = true });
                foreach (var l in g.ItemLinks)
                {
                    var link = l;
                    var ll = new LinkLabel { Text = l.Caption, AutoSize = true };
                    ll.LinkClicked += (s, e) =>
                    {
                        SelectedLink = link;
                        SelectedLinkChanged?.Invoke(this, new NavBarLinkEventArgs(link));
                        link.Item.RaiseLinkClicked(link);
                        LinkClicked?.Invoke(this, new NavBarLinkEventArgs(link));
                    };
                    panel.Controls.Add(ll);
                }
            }
            panel.ResumeLayout();
        }
        public void BeginInit() { init++; }
        public void EndInit() { if (--init <= 0) { init = 0; Rebuild(); } }
    }
}

namespace DevExpress.XtraPivotGrid
{
    public enum PivotArea { RowArea, ColumnArea, FilterArea, DataArea }
    public enum PivotSummaryType { Count, Sum, Min, Max, Average }

    [DesignTimeVisible(false), ToolboxItem(false)]
    public class PivotGridField : Component
    {
        PivotArea area = PivotArea.FilterArea;
        internal PivotGridControl owner;
        public PivotGridField() { }
        public PivotGridField(string fieldName, PivotArea area) { FieldName = fieldName; this.area = area; }
        public string FieldName { get; set; }
        public string Caption { get; set; }
        public string Name { get; set; }
        /// <summary>
        /// Only an Area change rebuilds the table. A change to AreaIndex, Visible, Caption or
        /// SummaryType shows only at the next rebuild (a change to the field collection,
        /// DataSource, RefreshData or EndUpdate), while DevExpress updates the grid as soon as such
        /// a property changes.
        /// </summary>
        public PivotArea Area { get { return area; } set { area = value; owner?.Rebuild(); } }
        public int AreaIndex { get; set; }
        public int Width { get; set; } = 100;
        public bool Visible { get; set; } = true;
        public PivotSummaryType SummaryType { get; set; } = PivotSummaryType.Sum;
        public string ToStringCaption() { return string.IsNullOrEmpty(Caption) ? FieldName : Caption; }
        public override string ToString() { return ToStringCaption(); }
    }

    public class PivotGridFieldCollection : Collection<PivotGridField>
    {
        readonly PivotGridControl owner;
        internal PivotGridFieldCollection(PivotGridControl owner) { this.owner = owner; }
        public PivotGridField this[string fieldName] { get { return this.FirstOrDefault(f => string.Equals(f.FieldName, fieldName, StringComparison.OrdinalIgnoreCase) || f.Name == fieldName); } }
        public PivotGridField Add(string fieldName, PivotArea area) { var f = new PivotGridField(fieldName, area); Add(f); return f; }
        public void AddRange(PivotGridField[] fields) { foreach (var f in fields) Add(f); }
        protected override void InsertItem(int index, PivotGridField item) { item.owner = owner; base.InsertItem(index, item); owner.Rebuild(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); owner.Rebuild(); }
        protected override void ClearItems() { base.ClearItems(); owner.Rebuild(); }
    }

    public class PivotGridMenuEventArgs : EventArgs
    {
        public PivotGridMenuEventArgs(DXPopupMenu menu, PivotArea area) { Menu = menu; Area = area; Allow = true; }
        public DXPopupMenu Menu { get; set; }
        public PivotArea Area { get; private set; }
        public bool Allow { get; set; }
    }
    public delegate void PivotGridMenuEventHandler(object sender, PivotGridMenuEventArgs e);

    public class PivotGridOptionsBehavior { public bool CopyToClipboardWithFieldValues { get; set; } = true; }
    public class PivotGridOptionsSelection { public bool MultiSelect { get; set; } = true; }

    public class PivotCellEventArgs : EventArgs
    {
        readonly PivotGridControl owner; readonly int x, y;
        internal PivotCellEventArgs(PivotGridControl owner, int x, int y) { this.owner = owner; this.x = x; this.y = y; }
        public int ColumnIndex { get { return x; } }
        public int RowIndex { get { return y; } }
        public object Value { get { return owner.CellValue(x, y); } }
        public string DisplayText { get { return Convert.ToString(Value); } }
        public PivotGridField[] GetColumnFields() { return owner.AreaFields(PivotArea.ColumnArea); }
        public PivotGridField[] GetRowFields() { return owner.AreaFields(PivotArea.RowArea); }
    }

    public class PivotGridCells
    {
        readonly PivotGridControl owner;
        internal PivotGridCells(PivotGridControl owner) { this.owner = owner; MultiSelection = new MultiSelection(owner); }
        public MultiSelection MultiSelection { get; private set; }
        public Rectangle Selection
        {
            get
            {
                var cells = owner.SelectedPoints();
                if (cells.Count == 0) return Rectangle.Empty;
                int x0 = cells.Min(p => p.X), y0 = cells.Min(p => p.Y), x1 = cells.Max(p => p.X), y1 = cells.Max(p => p.Y);
                return new Rectangle(x0, y0, x1 - x0 + 1, y1 - y0 + 1);
            }
        }
        public Point FocusedCell { get { var c = owner.Surface.CurrentCell; return c == null ? Point.Empty : new Point(owner.DataColumnOf(c.ColumnIndex), c.RowIndex); } }
        public int ColumnCount { get { return owner.ColumnKeys.Count * Math.Max(1, owner.AreaFields(PivotArea.DataArea).Length); } }
        public int RowCount { get { return owner.RowKeys.Count; } }
        public PivotCellEventArgs GetCellInfo(int columnIndex, int rowIndex) { return new PivotCellEventArgs(owner, columnIndex, rowIndex); }
    }

    /// <summary>A pivot table: rows and columns by the row and column fields, data fields summed.</summary>
    public class PivotGridControl : Control, ISupportInitialize
    {
        internal readonly DataGridView Surface = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, AllowUserToDeleteRows = false, SelectionMode = DataGridViewSelectionMode.CellSelect };
        object dataSource;
        int update;
        internal List<object[]> RowKeys = new List<object[]>(), ColumnKeys = new List<object[]>();
        Dictionary<string, decimal> sums = new Dictionary<string, decimal>();
        public event PivotGridMenuEventHandler ShowMenu;
        public event PivotGridMenuEventHandler PopupMenuShowing;
        public PivotGridControl()
        {
            Fields = new PivotGridFieldCollection(this);
            Cells = new PivotGridCells(this);
            Controls.Add(Surface);
            Surface.KeyDown += (s, e) => OnKeyDown(e);
            Surface.MouseUp += (s, e) =>
            {
                if (e.Button != MouseButtons.Right) return;
                var m = new DXPopupMenu();
                // The menu starts empty and its area is always DataArea, wherever the click falls,
                // so it shows only the items that handlers add. DevExpress fills the menu with its
                // own default commands and passes the area under the mouse.
                var a = new PivotGridMenuEventArgs(m, PivotArea.DataArea);
                ShowMenu?.Invoke(this, a); PopupMenuShowing?.Invoke(this, a);
                if (a.Allow && m.Items.Count > 0) m.Show(Surface, e.Location);
            };
        }
        public PivotGridFieldCollection Fields { get; private set; }
        public PivotGridCells Cells { get; private set; }
        public PivotGridOptionsBehavior OptionsBehavior { get; } = new PivotGridOptionsBehavior();
        public PivotGridOptionsSelection OptionsSelection { get; } = new PivotGridOptionsSelection();
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel();
        public object DataSource
        {
            get { return dataSource; }
            set
            {
                var old = (dataSource as IListSource)?.GetList() as IBindingList ?? dataSource as IBindingList;
                if (old != null) old.ListChanged -= OnListChanged;
                dataSource = value;
                var list = (value as IListSource)?.GetList() as IBindingList ?? value as IBindingList;
                if (list != null) list.ListChanged += OnListChanged;
                Rebuild();
            }
        }
        void OnListChanged(object sender, ListChangedEventArgs e) { Rebuild(); }
        public string DataMember { get; set; }
        public void BeginUpdate() { update++; }
        public void EndUpdate() { if (--update <= 0) { update = 0; Rebuild(); } }
        public void RefreshData() { Rebuild(); }
        public void BeginInit() { update++; }
        public void EndInit() { EndUpdate(); }
        internal PivotGridField[] AreaFields(PivotArea area) { return Fields.Where(f => f.Visible && f.Area == area).OrderBy(f => f.AreaIndex).ToArray(); }
        static string Key(object[] k) { return string.Join("\u0001", k.Select(v => Convert.ToString(v))); }

        internal void Rebuild()
        {
            if (update > 0) return;
            RowKeys = new List<object[]>(); ColumnKeys = new List<object[]>(); sums = new Dictionary<string, decimal>();
            Surface.Columns.Clear();
            var list = DevExpress.Data.BaseGridController.ResolveList(dataSource, DataMember);
            if (list == null) return;
            var rows = AreaFields(PivotArea.RowArea); var cols = AreaFields(PivotArea.ColumnArea); var data = AreaFields(PivotArea.DataArea);
            var rk = new Dictionary<string, object[]>(); var ck = new Dictionary<string, object[]>();
            foreach (var item in list)
            {
                var props = TypeDescriptor.GetProperties(item);
                Func<PivotGridField, object> val = f => props.Find(f.FieldName ?? "", true)?.GetValue(item);
                var r = rows.Select(val).ToArray(); var c = cols.Select(val).ToArray();
                string rks = Key(r), cks = Key(c);
                if (!rk.ContainsKey(rks)) rk[rks] = r;
                if (!ck.ContainsKey(cks)) ck[cks] = c;
                foreach (var d in data)
                {
                    var v = val(d);
                    decimal n = 0;
                    // Only Count is handled separately. Min, Max and Average fall through to the
                    // same running sum as Sum, so an Average field over the values 2 and 4 shows 6
                    // here, where DevExpress shows 3.
                    if (d.SummaryType == PivotSummaryType.Count) n = 1;
                    else if (v != null && v != DBNull.Value) try { n = Convert.ToDecimal(v); } catch (Exception) { }
                    var key = rks + "\u0002" + cks + "\u0002" + d.FieldName;
                    decimal cur; sums.TryGetValue(key, out cur); sums[key] = cur + n;
                }
            }
            // Keys are ordered by their joined text, not by value. Row values 9 and 10 give the
            // keys "9" and "10", and "10" sorts first; DevExpress sorts numeric field values as
            // numbers and puts 9 first.
            RowKeys = rk.Values.OrderBy(k => Key(k)).ToList(); ColumnKeys = ck.Values.OrderBy(k => Key(k)).ToList();
            // No grand total rows or columns are built, so the table holds only the combinations
            // found in the data, unlike DevExpress, which adds grand totals by default.
            foreach (var rf in rows) Surface.Columns.Add("r_" + rf.FieldName, rf.ToStringCaption());
            foreach (var c in ColumnKeys)
                foreach (var d in data.DefaultIfEmpty())
                    Surface.Columns.Add("c", string.Join(" | ", c.Select(v => Convert.ToString(v))) + (d == null ? "" : (c.Length > 0 ? " - " : "") + d.ToStringCaption()));
            for (int y = 0; y < RowKeys.Count; y++)
            {
                var cells = new List<object>(RowKeys[y]);
                for (int x = 0; x < ColumnKeys.Count * Math.Max(1, data.Length); x++) cells.Add(CellValue(x, y));
                Surface.Rows.Add(cells.ToArray());
            }
        }
        internal int DataColumnOf(int surfaceColumn) { return surfaceColumn - AreaFields(PivotArea.RowArea).Length; }
        internal object CellValue(int x, int y)
        {
            var data = AreaFields(PivotArea.DataArea);
            if (data.Length == 0 || y < 0 || y >= RowKeys.Count || x < 0) return null;
            int ci = x / data.Length; if (ci >= ColumnKeys.Count) return null;
            var key = Key(RowKeys[y]) + "\u0002" + Key(ColumnKeys[ci]) + "\u0002" + data[x % data.Length].FieldName;
            decimal v; return sums.TryGetValue(key, out v) ? (object)v : null;
        }
        internal List<Point> SelectedPoints()
        {
            return Surface.SelectedCells.Cast<DataGridViewCell>().Select(c => new Point(DataColumnOf(c.ColumnIndex), c.RowIndex)).Where(p => p.X >= 0).ToList();
        }
        public object GetFieldValue(PivotGridField field, int lastLevelIndex)
        {
            int ri = Array.IndexOf(AreaFields(PivotArea.RowArea), field);
            if (ri >= 0) return lastLevelIndex >= 0 && lastLevelIndex < RowKeys.Count ? RowKeys[lastLevelIndex][ri] : null;
            int ci = Array.IndexOf(AreaFields(PivotArea.ColumnArea), field);
            int n = Math.Max(1, AreaFields(PivotArea.DataArea).Length);
            if (ci >= 0 && lastLevelIndex >= 0 && lastLevelIndex / n < ColumnKeys.Count) return ColumnKeys[lastLevelIndex / n][ci];
            return null;
        }
        /// <summary>
        /// The XML written here is this stub's own format, with one Field element of five
        /// attributes per field. DevExpress's RestoreLayoutFromStream cannot read it, and a layout
        /// saved by DevExpress has no Field elements under its root, so loading one here changes no
        /// field.
        /// </summary>
        public void SaveLayoutToStream(Stream stream)
        {
            var doc = new XmlDocument();
            var root = doc.AppendChild(doc.CreateElement("PivotLayout"));
            foreach (var f in Fields)
            {
                var e = (XmlElement)root.AppendChild(doc.CreateElement("Field"));
                e.SetAttribute("FieldName", f.FieldName ?? ""); e.SetAttribute("Area", f.Area.ToString());
                e.SetAttribute("AreaIndex", f.AreaIndex.ToString()); e.SetAttribute("Width", f.Width.ToString()); e.SetAttribute("Visible", f.Visible.ToString());
            }
            doc.Save(stream);
        }
        public void RestoreLayoutFromStream(Stream stream)
        {
            var doc = new XmlDocument();
            try { doc.Load(stream); } catch (XmlException) { return; }
            BeginUpdate();
            try
            {
                foreach (XmlElement e in doc.DocumentElement.SelectNodes("Field"))
                {
                    var f = Fields[e.GetAttribute("FieldName")];
                    if (f == null) { f = new PivotGridField { FieldName = e.GetAttribute("FieldName") }; Fields.Add(f); }
                    PivotArea a; if (Enum.TryParse(e.GetAttribute("Area"), out a)) f.Area = a;
                    int i; if (int.TryParse(e.GetAttribute("AreaIndex"), out i)) f.AreaIndex = i;
                    if (int.TryParse(e.GetAttribute("Width"), out i)) f.Width = i;
                    bool v; if (bool.TryParse(e.GetAttribute("Visible"), out v)) f.Visible = v;
                }
            }
            finally { EndUpdate(); }
        }
        List<string[]> Table(out string[] header)
        {
            header = Surface.Columns.Cast<DataGridViewColumn>().Select(c => c.HeaderText).ToArray();
            return Surface.Rows.Cast<DataGridViewRow>().Select(r => r.Cells.Cast<DataGridViewCell>().Select(c => Convert.ToString(c.Value)).ToArray()).ToList();
        }
        string Html()
        {
            string[] h; var rows = Table(out h);
            return "<html><head><meta charset=\"utf-8\"></head><body><table border=\"1\"><tr>" + string.Concat(h.Select(x => "<th>" + System.Net.WebUtility.HtmlEncode(x) + "</th>")) + "</tr>"
                + string.Concat(rows.Select(r => "<tr>" + string.Concat(r.Select(x => "<td>" + System.Net.WebUtility.HtmlEncode(x) + "</td>")) + "</tr>")) + "</table></body></html>";
        }
        public void ExportToHtml(string path) { File.WriteAllText(path, Html()); }
        public void ExportToMht(string path) { File.WriteAllText(path, "MIME-Version: 1.0\r\nContent-Type: text/html; charset=\"utf-8\"\r\n\r\n" + Html()); }
        /// <summary>
        /// Writes the same HTML as ExportToHtml under the given path, whereas DevExpress writes an
        /// Excel workbook.
        /// </summary>
        public void ExportToXls(string path) { File.WriteAllText(path, Html()); }
        public void ExportToText(string path) { string[] h; var rows = Table(out h); File.WriteAllLines(path, new[] { string.Join("\t", h) }.Concat(rows.Select(r => string.Join("\t", r)))); }
        public void ExportToPdf(string path) { string[] h; var rows = Table(out h); DevExpress.XtraGrid.Views.Base.SimplePdf.Write(path, new[] { string.Join("  |  ", h) }.Concat(rows.Select(r => string.Join("  |  ", r))).ToList()); }
        public void ShowPrintPreview() { string[] h; var rows = Table(out h); DevExpress.XtraGrid.Views.Base.SimplePrint.Preview(Name, h, rows); }
    }
}

namespace DevExpress.XtraPivotGrid
{
    public class ReadOnlyCells : IEnumerable<Point>
    {
        readonly List<Point> points;
        internal ReadOnlyCells(List<Point> points) { this.points = points; }
        public int Count { get { return points.Count; } }
        public Point this[int index] { get { return points[index]; } }
        public IEnumerator<Point> GetEnumerator() { return points.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
    /// <summary>The selected cells of a pivot grid.</summary>
    public class MultiSelection
    {
        readonly DevExpress.XtraPivotGrid.PivotGridControl owner;
        internal MultiSelection(DevExpress.XtraPivotGrid.PivotGridControl owner) { this.owner = owner; }
        public ReadOnlyCells SelectedCells { get { return new ReadOnlyCells(owner.SelectedPoints()); } }
    }
}

namespace DevExpress.XtraPivotGrid.ViewInfo { public class PivotGridViewInfo { } }
namespace DevExpress.XtraLayout { public class LayoutControl : Control { } }
