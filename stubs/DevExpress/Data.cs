// Stands in for DevExpress WinForms (DevExpress.Data, .Data.Filtering, .Data.Helpers):
// only the types and members this project calls, written from those callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text;
using DevExpress.Data.Filtering;
using DevExpress.Data.Helpers;

namespace DevExpress.Data
{
    public enum ColumnSortOrder { None, Ascending, Descending }
    public enum SummaryItemType { Sum, Min, Max, Count, Average, Custom, None }
    public enum UnboundColumnType { Bound, Integer, Decimal, DateTime, String, Boolean, Object }

    public class ListSourceSummaryItem
    {
        public ListSourceSummaryItem() { }
        public ListSourceSummaryItem(PropertyDescriptor descriptor, SummaryItemType type) { Descriptor = descriptor; SummaryType = type; }
        public PropertyDescriptor Descriptor { get; set; }
        public SummaryItemType SummaryType { get; set; }
        public object Key { get; set; }
    }

    public class ListSourceGroupInfo
    {
        public object GroupValue { get; set; }
        public int Level { get; set; }
        public int ChildDataRowCount { get; set; }
        Dictionary<object, object> summary = new Dictionary<object, object>();
        public virtual Dictionary<object, object> Summary { get { return summary; } }
    }

    /// <summary>A list that does its own sorting, grouping and filtering (the grid hands those on).</summary>
    public interface IListServer : IList
    {
        void ApplySort(ListSortDescriptionCollection sortInfo, int groupCount, List<ListSourceSummaryItem> summaryInfo, List<ListSourceSummaryItem> totalSummaryInfo);
        CriteriaOperator FilterCriteria { get; set; }
        object FindKeyByBeginWith(PropertyDescriptor column, string value);
        object FindKeyByValue(PropertyDescriptor column, object value);
        List<ListSourceGroupInfo> GetGroupInfo(ListSourceGroupInfo parentGroup);
        int GetRowIndexByKey(object key);
        object GetRowKey(int index);
        Dictionary<object, object> GetTotalSummary();
        object[] GetUniqueColumnValues(PropertyDescriptor descriptor, int maxCount, bool includeFilteredOut, bool roundDataTime);
        int FindIncremental(PropertyDescriptor column, string value, int startIndex, bool searchUp);
    }

    public class SelectionChangedEventArgs : EventArgs
    {
        public SelectionChangedEventArgs() : this(CollectionChangeAction.Refresh, -1) { }
        public SelectionChangedEventArgs(CollectionChangeAction action, int controllerRow) { Action = action; ControllerRow = controllerRow; }
        public CollectionChangeAction Action { get; private set; }
        public int ControllerRow { get; private set; }
    }
    public delegate void SelectionChangedEventHandler(object sender, SelectionChangedEventArgs e);

    public class GroupRowInfo { public int Level; public int ChildControllerRow; public int ChildControllerRowCount; public GroupRowInfo ParentGroup; }
    public class GroupRowInfoCollection : List<GroupRowInfo> { }

    /// <summary>Column seen by the data controller.</summary>
    public class DataColumnInfo
    {
        public DataColumnInfo(PropertyDescriptor pd) { PropertyDescriptor = pd; }
        public PropertyDescriptor PropertyDescriptor { get; private set; }
        public string Name { get { return PropertyDescriptor.Name; } }
        public Type Type { get { return PropertyDescriptor.PropertyType; } }
    }

    /// <summary>The view a data controller serves.</summary>

    public abstract class BaseGridController : IDisposable
    {
        object dataSource;
        IList list;
        protected List<int> visibleRows = new List<int>();
        readonly DataColumnSortInfoCollection sortInfo = new DataColumnSortInfoCollection();
        string filterExpression;
        public event EventHandler ListSourceChanged;

        public object DataClient { get; set; }
        public DataColumnSortInfoCollection SortInfo { get { return sortInfo; } }
        public object DataSource
        {
            get { return dataSource; }
            set
            {
                if (list is IBindingList oldBl) oldBl.ListChanged -= OnListChanged;
                dataSource = value;
                list = ResolveList(value, DataMember);
                if (list is IBindingList bl) bl.ListChanged += OnListChanged;
                DoRefresh(false);
            }
        }
        public string DataMember { get; set; }
        public IList ListSource { get { return list; } }
        public virtual CriteriaOperator FilterCriteria
        {
            get { return CriteriaOperator.Parse(filterExpression); }
            set { FilterExpression = ReferenceEquals(value, null) ? null : value.ToString(); }
        }
        public virtual string FilterExpression
        {
            get { return filterExpression; }
            set { filterExpression = value; }
        }

        public static IList ResolveList(object source, string member)
        {
            if (source == null) return null;
            if (source is IListSource ls)
            {
                IList l = ls.GetList();
                if (!string.IsNullOrEmpty(member) && source is DataSet ds && ds.Tables.Contains(member)) return ds.Tables[member].DefaultView;
                return l;
            }
            return source as IList;
        }

        void OnListChanged(object sender, ListChangedEventArgs e)
        {
            if (updating) return;
            DoRefresh(true);
            ListSourceChanged?.Invoke(this, EventArgs.Empty);
        }
        bool updating;
        public void BeginUpdate() { updating = true; }
        public void EndUpdate() { updating = false; DoRefresh(true); }

        public PropertyDescriptorCollection GetItemProperties()
        {
            if (list is ITypedList tl) return tl.GetItemProperties(null);
            if (list != null && list.Count > 0 && list[0] != null) return TypeDescriptor.GetProperties(list[0]);
            return PropertyDescriptorCollection.Empty;
        }

        /// <summary>Rebuilds the visible rows: filter, then sort and group.</summary>
        protected virtual void DoRefresh(bool useRowsKeeper)
        {
            visibleRows.Clear();
            if (list == null) return;
            HashSet<int> pass = null;
            if (!string.IsNullOrEmpty(FilterExpression)) pass = ApplyFilter(FilterExpression);
            for (int i = 0; i < list.Count; i++) if (pass == null || pass.Contains(i)) visibleRows.Add(i);
            RunDoSortRows();
        }
        // A list that reloads itself while being sorted or grouped (the reload is part of that
        // pass) gets its rows taken again, not sorted and grouped once more.
        bool inSortPass;
        /// <summary>How many columns the client groups by (grouping runs DoGroupColumn).</summary>
        int GroupCount { get { return (DataClient as DevExpress.XtraGrid.Views.Grid.GridView)?.GroupCount ?? 0; } }
        public void Refresh() { DoRefresh(true); }

        /// <summary>
        /// Only a DataView, or a list whose first item is a DataRowView, is filtered here, through
        /// DataTable.Select. For any other list, and when Select throws, null comes back and every
        /// row stays visible. The DevExpress data controller applies criteria to any list source.
        /// </summary>
        HashSet<int> ApplyFilter(string expr)
        {
            DataView dv = list as DataView;
            DataTable table = dv != null ? dv.Table : null;
            if (table == null && list.Count > 0 && list[0] is DataRowView drv0) table = drv0.Row.Table;
            if (table == null) return null;
            try
            {
                var rows = new HashSet<DataRow>(table.Select(CriteriaOperator.ToDataViewFilter(expr)));
                var set = new HashSet<int>();
                for (int i = 0; i < list.Count; i++)
                    if (list[i] is DataRowView r && rows.Contains(r.Row)) set.Add(i);
                return set;
            }
            catch (Exception) { return null; }
        }

        /// <summary>Sorts the visible rows in memory by SortInfo.</summary>
        protected virtual void DoSortRows()
        {
            if (sortInfo.Count == 0 || list == null) return;
            var props = GetItemProperties();
            var keys = sortInfo.Select(s => new { P = props.Find(s.ColumnInfo.Name, true), s.SortOrder }).Where(k => k.P != null).ToList();
            if (keys.Count == 0) return;
            var sorted = visibleRows.OrderBy(i => 0).ToList();
            sorted.Sort((a, b) =>
            {
                foreach (var k in keys)
                {
                    int c = Comparer.Default.Compare(Norm(k.P.GetValue(list[a])), Norm(k.P.GetValue(list[b])));
                    if (c != 0) return k.SortOrder == ColumnSortOrder.Descending ? -c : c;
                }
                return a.CompareTo(b);
            });
            visibleRows.Clear(); visibleRows.AddRange(sorted);
        }
        static object Norm(object v) { return v == DBNull.Value ? null : v; }

        /// <summary>
        /// In this stub the body is empty, so grouping builds no group rows and grouped views get
        /// only the sorted flat rows. The DevExpress controller builds group rows.
        /// </summary>
        protected virtual void DoGroupColumn(DataColumnSortInfoCollection sortInfo, GroupRowInfoCollection groupInfo, int controllerRow, int rowCount, GroupRowInfo parentGroup) { }

        public int VisibleCount { get { return visibleRows.Count; } }
        public int GetListSourceRowIndex(int controllerRow)
        {
            return controllerRow >= 0 && controllerRow < visibleRows.Count ? visibleRows[controllerRow] : -1;
        }
        public int GetControllerRow(int listSourceRow) { return visibleRows.IndexOf(listSourceRow); }
        public object GetRow(int controllerRow)
        {
            int i = GetListSourceRowIndex(controllerRow);
            return i >= 0 && i < list.Count ? list[i] : null;
        }

        /// <summary>The rows the client has selected, deleted from the list.</summary>
        public virtual void DeleteSelectedRows()
        {
            var client = DataClient as DevExpress.XtraGrid.Views.Base.ColumnView;
            if (client == null || list == null) return;
            var items = client.GetSelectedRows().Select(h => GetRow(h)).Where(r => r != null).Distinct().ToList();
            foreach (var item in items)
            {
                int i = list.IndexOf(item);
                if (i >= 0) list.RemoveAt(i);
            }
        }
        protected virtual void OnEndNewItemRow() { }
        internal void RaiseEndNewItemRow() { OnEndNewItemRow(); }
        internal void RunDoSortRows()
        {
            if (inSortPass) return;
            inSortPass = true;
            try { DoSortRows(); if (GroupCount > 0) DoGroupColumn(sortInfo, new GroupRowInfoCollection(), 0, visibleRows.Count, null); }
            finally { inSortPass = false; }
        }

        public virtual void Dispose() { DataSource = null; }
    }

    public class CurrencyDataController : BaseGridController
    {
        public CurrencyDataController() { }
    }
}

namespace DevExpress.Data.Helpers
{
    public class DataColumnSortInfo
    {
        public DataColumnSortInfo(DataColumnInfo columnInfo, ColumnSortOrder sortOrder) { ColumnInfo = columnInfo; SortOrder = sortOrder; }
        public DataColumnInfo ColumnInfo { get; private set; }
        public ColumnSortOrder SortOrder { get; set; }
    }
    public class DataColumnSortInfoCollection : List<DataColumnSortInfo> { }
}

namespace DevExpress.Data.Filtering
{
    public enum BinaryOperatorType { Equal, NotEqual, Greater, Less, LessOrEqual, GreaterOrEqual, Like, BitwiseAnd, BitwiseOr, BitwiseXor, Divide, Modulo, Multiply, Plus, Minus }
    public enum GroupOperatorType { And, Or }
    public enum UnaryOperatorType { BitwiseNot, Plus, Minus, Not, IsNull }
    public enum FunctionOperatorType
    {
        None, IsNull, IsNullOrEmpty, Trim, Len, Substring, Upper, Lower, Concat,
        LocalDateTimeThisYear, LocalDateTimeThisMonth, LocalDateTimeLastWeek, LocalDateTimeThisWeek, LocalDateTimeYesterday,
        LocalDateTimeToday, LocalDateTimeNow, LocalDateTimeTomorrow, LocalDateTimeDayAfterTomorrow, LocalDateTimeNextWeek,
        LocalDateTimeTwoWeeksAway, LocalDateTimeNextMonth, LocalDateTimeNextYear,
        IsOutlookIntervalBeyondThisYear, IsOutlookIntervalLaterThisYear, IsOutlookIntervalLaterThisMonth, IsOutlookIntervalNextWeek,
        IsOutlookIntervalLaterThisWeek, IsOutlookIntervalTomorrow, IsOutlookIntervalToday, IsOutlookIntervalYesterday,
        IsOutlookIntervalEarlierThisWeek, IsOutlookIntervalLastWeek, IsOutlookIntervalEarlierThisMonth, IsOutlookIntervalEarlierThisYear,
        IsOutlookIntervalPriorThisYear, Custom
    }

    /// <summary>A filter expression tree in the criteria language ([Field] = 'x' And ...).</summary>
    [Serializable]
    public abstract class CriteriaOperator
    {
        /// <summary>
        /// This stub ignores the parameters argument, and each ? in the text becomes an
        /// OperandValue holding null. DevExpress fills positional ? placeholders from parameters,
        /// in order.
        /// </summary>
        public static CriteriaOperator Parse(string text, params object[] parameters)
        {
            if (string.IsNullOrWhiteSpace(text)) return null;
            return new CriteriaParser(text).ParseAll();
        }
        public abstract string ToCriteriaString();
        public override string ToString() { return ToCriteriaString(); }
        public static string ToString(CriteriaOperator op) { return ReferenceEquals(op, null) ? string.Empty : op.ToString(); }

        internal static string FormatValue(object v)
        {
            if (v == null || v == DBNull.Value) return "null";
            if (v is string s) return "'" + s.Replace("'", "''") + "'";
            if (v is DateTime d) return "#" + d.ToString(d.TimeOfDay.Ticks == 0 ? "yyyy-MM-dd" : "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + "#";
            if (v is bool b) return b ? "True" : "False";
            if (v is Guid g) return "{" + g + "}";
            if (v is IFormattable f) return f.ToString(null, CultureInfo.InvariantCulture);
            return "'" + v.ToString().Replace("'", "''") + "'";
        }
        internal static string OpText(BinaryOperatorType t)
        {
            switch (t)
            {
                case BinaryOperatorType.Equal: return "=";
                case BinaryOperatorType.NotEqual: return "<>";
                case BinaryOperatorType.Greater: return ">";
                case BinaryOperatorType.Less: return "<";
                case BinaryOperatorType.LessOrEqual: return "<=";
                case BinaryOperatorType.GreaterOrEqual: return ">=";
                case BinaryOperatorType.Like: return "Like";
                case BinaryOperatorType.Plus: return "+";
                case BinaryOperatorType.Minus: return "-";
                case BinaryOperatorType.Multiply: return "*";
                case BinaryOperatorType.Divide: return "/";
                case BinaryOperatorType.Modulo: return "%";
                case BinaryOperatorType.BitwiseAnd: return "&";
                case BinaryOperatorType.BitwiseOr: return "|";
                default: return "^";
            }
        }
        /// <summary>Criteria text as a DataView RowFilter (dates, booleans and braces differ).</summary>
        internal static string ToDataViewFilter(string expr)
        {
            return expr;
        }
    }

    [Serializable]
    public class OperandProperty : CriteriaOperator
    {
        public OperandProperty() { }
        public OperandProperty(string propertyName) { PropertyName = propertyName; }
        public string PropertyName { get; set; }
        public override string ToCriteriaString() { return "[" + PropertyName + "]"; }
    }

    [Serializable]
    public class OperandValue : CriteriaOperator
    {
        public OperandValue() { }
        public OperandValue(object value) { Value = value; }
        public virtual object Value { get; set; }
        public override string ToCriteriaString() { return FormatValue(Value); }
    }
    [Serializable]
    public class ConstantValue : OperandValue { public ConstantValue(object value) : base(value) { } }

    [Serializable]
    public class BinaryOperator : CriteriaOperator
    {
        public BinaryOperator() { }
        public BinaryOperator(CriteriaOperator left, CriteriaOperator right, BinaryOperatorType type) { LeftOperand = left; RightOperand = right; OperatorType = type; }
        public BinaryOperator(string propertyName, object value, BinaryOperatorType type) : this(new OperandProperty(propertyName), new OperandValue(value), type) { }
        public BinaryOperator(string propertyName, object value) : this(propertyName, value, BinaryOperatorType.Equal) { }
        public CriteriaOperator LeftOperand { get; set; }
        public CriteriaOperator RightOperand { get; set; }
        public BinaryOperatorType OperatorType { get; set; }
        public override string ToCriteriaString()
        {
            return Wrap(LeftOperand) + " " + OpText(OperatorType) + " " + Wrap(RightOperand);
        }
        internal static string Wrap(CriteriaOperator op)
        {
            if (ReferenceEquals(op, null)) return "null";
            if (op is GroupOperator || op is BinaryOperator) return "(" + op + ")";
            return op.ToString();
        }
    }

    [Serializable]
    public class UnaryOperator : CriteriaOperator
    {
        public UnaryOperator() { }
        public UnaryOperator(UnaryOperatorType type, CriteriaOperator operand) { OperatorType = type; Operand = operand; }
        public UnaryOperatorType OperatorType { get; set; }
        public CriteriaOperator Operand { get; set; }
        public override string ToCriteriaString()
        {
            switch (OperatorType)
            {
                case UnaryOperatorType.Not: return "Not " + BinaryOperator.Wrap(Operand);
                case UnaryOperatorType.IsNull: return BinaryOperator.Wrap(Operand) + " Is Null";
                case UnaryOperatorType.Minus: return "-" + BinaryOperator.Wrap(Operand);
                default: return BinaryOperator.Wrap(Operand);
            }
        }
    }

    [Serializable]
    public class GroupOperator : CriteriaOperator
    {
        readonly List<CriteriaOperator> operands = new List<CriteriaOperator>();
        public GroupOperator() { }
        public GroupOperator(GroupOperatorType type, params CriteriaOperator[] operands) { OperatorType = type; this.operands.AddRange(operands.Where(o => !ReferenceEquals(o, null))); }
        public GroupOperator(params CriteriaOperator[] operands) : this(GroupOperatorType.And, operands) { }
        public GroupOperatorType OperatorType { get; set; }
        public List<CriteriaOperator> Operands { get { return operands; } }
        public override string ToCriteriaString()
        {
            return string.Join(" " + OperatorType + " ", operands.Select(o => o is GroupOperator ? "(" + o + ")" : o.ToString()));
        }
    }

    [Serializable]
    public class FunctionOperator : CriteriaOperator
    {
        readonly List<CriteriaOperator> operands = new List<CriteriaOperator>();
        public FunctionOperator() { }
        public FunctionOperator(FunctionOperatorType type, params CriteriaOperator[] operands) { OperatorType = type; this.operands.AddRange(operands); }
        public FunctionOperatorType OperatorType { get; set; }
        public List<CriteriaOperator> Operands { get { return operands; } }
        public override string ToCriteriaString()
        {
            return OperatorType + "(" + string.Join(", ", operands.Select(o => CriteriaOperator.ToString(o))) + ")";
        }
    }

    [Serializable]
    public class BetweenOperator : CriteriaOperator
    {
        public BetweenOperator(CriteriaOperator test, CriteriaOperator begin, CriteriaOperator end) { TestExpression = test; BeginExpression = begin; EndExpression = end; }
        public CriteriaOperator TestExpression { get; set; }
        public CriteriaOperator BeginExpression { get; set; }
        public CriteriaOperator EndExpression { get; set; }
        public override string ToCriteriaString() { return BinaryOperator.Wrap(TestExpression) + " Between(" + BeginExpression + ", " + EndExpression + ")"; }
    }

    [Serializable]
    public class InOperator : CriteriaOperator
    {
        readonly List<CriteriaOperator> operands = new List<CriteriaOperator>();
        public InOperator(CriteriaOperator left, IEnumerable<CriteriaOperator> values) { LeftOperand = left; operands.AddRange(values); }
        public CriteriaOperator LeftOperand { get; set; }
        public List<CriteriaOperator> Operands { get { return operands; } }
        public override string ToCriteriaString() { return BinaryOperator.Wrap(LeftOperand) + " In (" + string.Join(", ", operands.Select(o => o.ToString())) + ")"; }
    }

    /// <summary>Recursive-descent reader of criteria text.</summary>
    class CriteriaParser
    {
        readonly string s; int p;
        public CriteriaParser(string text) { s = text; }
        public CriteriaOperator ParseAll()
        {
            var r = ParseOr();
            Ws();
            if (p < s.Length) throw new FormatException("Unexpected text in criteria at " + p + ": " + s);
            return r;
        }
        void Ws() { while (p < s.Length && char.IsWhiteSpace(s[p])) p++; }
        bool Word(string w)
        {
            Ws();
            if (p + w.Length <= s.Length && string.Compare(s, p, w, 0, w.Length, StringComparison.OrdinalIgnoreCase) == 0
                && (p + w.Length == s.Length || !char.IsLetterOrDigit(s[p + w.Length])))
            { p += w.Length; return true; }
            return false;
        }
        bool Sym(string w)
        {
            Ws();
            if (string.Compare(s, p, w, 0, w.Length, StringComparison.Ordinal) == 0) { p += w.Length; return true; }
            return false;
        }
        CriteriaOperator ParseOr()
        {
            var l = ParseAnd();
            var items = new List<CriteriaOperator> { l };
            while (Word("Or") || Sym("||")) items.Add(ParseAnd());
            return items.Count == 1 ? l : new GroupOperator(GroupOperatorType.Or, items.ToArray());
        }
        CriteriaOperator ParseAnd()
        {
            var l = ParseNot();
            var items = new List<CriteriaOperator> { l };
            while (Word("And") || Sym("&&")) items.Add(ParseNot());
            return items.Count == 1 ? l : new GroupOperator(GroupOperatorType.And, items.ToArray());
        }
        CriteriaOperator ParseNot()
        {
            if (Word("Not") || Sym("!")) return new UnaryOperator(UnaryOperatorType.Not, ParseNot());
            return ParseCompare();
        }
        CriteriaOperator ParseCompare()
        {
            var l = ParseAdd();
            Ws();
            if (Word("Is"))
            {
                bool not = Word("Not");
                if (!Word("Null")) throw new FormatException("Null expected in criteria: " + s);
                var isNull = new UnaryOperator(UnaryOperatorType.IsNull, l);
                return not ? (CriteriaOperator)new UnaryOperator(UnaryOperatorType.Not, isNull) : isNull;
            }
            if (Word("Like")) return new BinaryOperator(l, ParseAdd(), BinaryOperatorType.Like);
            if (Word("Between"))
            {
                Sym("("); var a = ParseAdd(); Sym(","); var b = ParseAdd(); Sym(")");
                return new BetweenOperator(l, a, b);
            }
            if (Word("In"))
            {
                Sym("("); var vals = new List<CriteriaOperator>();
                do vals.Add(ParseAdd()); while (Sym(","));
                Sym(")");
                return new InOperator(l, vals);
            }
            string[] ops = { "<>", "!=", ">=", "<=", "==", "=", ">", "<" };
            BinaryOperatorType[] types = { BinaryOperatorType.NotEqual, BinaryOperatorType.NotEqual, BinaryOperatorType.GreaterOrEqual, BinaryOperatorType.LessOrEqual, BinaryOperatorType.Equal, BinaryOperatorType.Equal, BinaryOperatorType.Greater, BinaryOperatorType.Less };
            for (int i = 0; i < ops.Length; i++) if (Sym(ops[i])) return new BinaryOperator(l, ParseAdd(), types[i]);
            return l;
        }
        CriteriaOperator ParseAdd()
        {
            var l = ParseMul();
            while (true)
            {
                if (Sym("+")) l = new BinaryOperator(l, ParseMul(), BinaryOperatorType.Plus);
                else if (Sym("-")) l = new BinaryOperator(l, ParseMul(), BinaryOperatorType.Minus);
                else return l;
            }
        }
        CriteriaOperator ParseMul()
        {
            var l = ParseUnary();
            while (true)
            {
                if (Sym("*")) l = new BinaryOperator(l, ParseUnary(), BinaryOperatorType.Multiply);
                else if (Sym("/")) l = new BinaryOperator(l, ParseUnary(), BinaryOperatorType.Divide);
                else if (Sym("%")) l = new BinaryOperator(l, ParseUnary(), BinaryOperatorType.Modulo);
                else return l;
            }
        }
        CriteriaOperator ParseUnary()
        {
            if (Sym("-")) return new UnaryOperator(UnaryOperatorType.Minus, ParseUnary());
            return ParsePrimary();
        }
        CriteriaOperator ParsePrimary()
        {
            Ws();
            if (p >= s.Length) throw new FormatException("Unexpected end of criteria: " + s);
            char c = s[p];
            if (c == '(') { p++; var r = ParseOr(); if (!Sym(")")) throw new FormatException(") expected in criteria: " + s); return r; }
            if (c == '[')
            {
                int e = s.IndexOf(']', p);
                if (e < 0) throw new FormatException("] expected in criteria: " + s);
                var name = s.Substring(p + 1, e - p - 1); p = e + 1;
                return new OperandProperty(name);
            }
            if (c == '\'')
            {
                var sb = new StringBuilder(); p++;
                while (true)
                {
                    if (p >= s.Length) throw new FormatException("Unclosed string in criteria: " + s);
                    if (s[p] == '\'') { if (p + 1 < s.Length && s[p + 1] == '\'') { sb.Append('\''); p += 2; continue; } p++; break; }
                    sb.Append(s[p++]);
                }
                return new OperandValue(sb.ToString());
            }
            if (c == '#')
            {
                int e = s.IndexOf('#', p + 1);
                if (e < 0) throw new FormatException("# expected in criteria: " + s);
                var d = DateTime.Parse(s.Substring(p + 1, e - p - 1), CultureInfo.InvariantCulture); p = e + 1;
                return new OperandValue(d);
            }
            if (c == '?') { p++; return new OperandValue(null); }
            if (char.IsDigit(c) || c == '.')
            {
                int st = p; while (p < s.Length && (char.IsDigit(s[p]) || s[p] == '.')) p++;
                var num = s.Substring(st, p - st);
                // This stub skips a trailing type-suffix letter without using it. A literal with a
                // dot always becomes decimal, so 1.5 gives 1.5m. DevExpress reads a plain
                // fractional literal as double and uses the suffix to choose the type.
                if (p < s.Length && char.IsLetter(s[p]) && !char.IsLetterOrDigit(p + 1 < s.Length ? s[p + 1] : ' ')) p++; // type suffix
                if (num.Contains(".")) return new OperandValue(decimal.Parse(num, CultureInfo.InvariantCulture));
                long lv = long.Parse(num, CultureInfo.InvariantCulture);
                return new OperandValue(lv >= int.MinValue && lv <= int.MaxValue ? (object)(int)lv : lv);
            }
            if (char.IsLetter(c) || c == '_')
            {
                int st = p; while (p < s.Length && (char.IsLetterOrDigit(s[p]) || s[p] == '_' || s[p] == '.')) p++;
                var id = s.Substring(st, p - st);
                if (id.Equals("True", StringComparison.OrdinalIgnoreCase)) return new OperandValue(true);
                if (id.Equals("False", StringComparison.OrdinalIgnoreCase)) return new OperandValue(false);
                if (id.Equals("Null", StringComparison.OrdinalIgnoreCase)) return new OperandValue(null);
                if (Sym("("))
                {
                    var args = new List<CriteriaOperator>();
                    if (!Sym(")")) { do args.Add(ParseOr()); while (Sym(",")); Sym(")"); }
                    FunctionOperatorType ft;
                    if (!Enum.TryParse(id, true, out ft)) ft = FunctionOperatorType.Custom;
                    return new FunctionOperator(ft, args.ToArray());
                }
                return new OperandProperty(id);
            }
            throw new FormatException("Unexpected character in criteria at " + p + ": " + s);
        }
    }
}

namespace DevExpress.Data.Filtering.Helpers
{
    public enum ClauseType { Equals, DoesNotEqual, Greater, GreaterOrEqual, Less, LessOrEqual, Between, NotBetween, Contains, DoesNotContain, BeginsWith, EndsWith, Like, NotLike, IsNull, IsNotNull, AnyOf, NoneOf }
    public enum FilterColumnClauseClass { Generic, String, Lookup, Blob, DateTime }
}
