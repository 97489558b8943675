// Stand-in for the Janus.Windows.GridEX types GridEXTable, GridEXColumn, GridEXGroup, GridEXSortKey, GridEXRow,
// GridEXSelectedItem, GridEXFilterCondition, GridEXFormatCondition and their helper types (collections, value list, cell, format styles); it is not them.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using Janus.Windows.Common;

namespace Janus.Windows.GridEX;

public class GridEXTable
{
    internal readonly GridEX Grid;
    internal readonly GridEXTable ParentTable;

    internal GridEXTable(GridEX grid, GridEXTable parent)
    {
        Grid = grid;
        ParentTable = parent;
        Columns = new GridEXColumnCollection(this);
        Groups = new GridEXOrderKeyCollection<GridEXGroup>(this);
        SortKeys = new GridEXOrderKeyCollection<GridEXSortKey>(this);
        FormatConditions = new GridEXFormatConditionCollection(this);
    }

    public string Key { get; set; }
    public string Caption { get; set; }
    public string DataMember { get; set; }
    public CellLayoutMode CellLayoutMode { get; set; }
    public GridEXColumnCollection Columns { get; private set; }
    public GridEXOrderKeyCollection<GridEXGroup> Groups { get; private set; }
    public GridEXOrderKeyCollection<GridEXSortKey> SortKeys { get; private set; }
    public IReadOnlyList<GridEXTable> ChildTables => Children;
    internal readonly List<GridEXTable> Children = new List<GridEXTable>();
    internal string RowFilter;
    private GridEXFilterCondition filterCondition;
    public GridEXFilterCondition FilterCondition { get { return filterCondition; } set { filterCondition = value; Changed(); } }
    public GridEXFormatConditionCollection FormatConditions { get; private set; }

    internal void Changed() { if (Grid != null) Grid.StateChanged(); }

    // Adds a column for each data column no column reads; all visible when the table names none.
    internal void EnsureColumns(DataTable data)
    {
        bool none = Columns.Count == 0;
        foreach (DataColumn dc in data.Columns)
        {
            if (Columns.Any(c => string.Equals(c.DataMember, dc.ColumnName, StringComparison.OrdinalIgnoreCase))) continue;
            Columns.Add(new GridEXColumn { Key = dc.ColumnName, Caption = dc.Caption, Visible = none }, false);
        }
    }

    // Orders records: groups first, then sort keys (stable).
    internal List<DataRowView> Order(IEnumerable<DataRowView> rows)
    {
        IOrderedEnumerable<DataRowView> q = null;
        if (filterCondition != null) rows = rows.Where(filterCondition.Matches);
        var keys = Groups.Select(g => Tuple.Create(g.Column, g.SortOrder, g.Interval))
            .Concat(SortKeys.Select(k => Tuple.Create(k.Column, k.SortOrder, GroupInterval.Value))).ToList();
        foreach (var k in keys)
        {
            var col = k.Item1; var iv = k.Item3;
            Func<DataRowView, object> sel = r => GroupValue(col, col.RawValue(r), iv);
            bool desc = k.Item2 == SortOrder.Descending;
            q = q == null ? (desc ? rows.OrderByDescending(sel, ValueComparer.Instance) : rows.OrderBy(sel, ValueComparer.Instance))
                          : (desc ? q.ThenByDescending(sel, ValueComparer.Instance) : q.ThenBy(sel, ValueComparer.Instance));
        }
        return q == null ? rows.ToList() : q.ToList();
    }

    internal static object GroupValue(GridEXColumn col, object v, GroupInterval iv)
    {
        if (v is DateTime)
        {
            DateTime d = (DateTime)v;
            if (iv == GroupInterval.Day) return d.Date;
            if (iv == GroupInterval.Month) return new DateTime(d.Year, d.Month, 1);
            if (iv == GroupInterval.Year) return new DateTime(d.Year, 1, 1);
        }
        if (iv == GroupInterval.Text || col.HasValueList || !string.IsNullOrEmpty(col.DropDown)) return col.DisplayText(v);
        return v;
    }

    internal static string GroupText(GridEXGroup g, object v)
    {
        if (v is DateTime && g.Interval == GroupInterval.Month) return ((DateTime)v).ToString("MMMM yyyy", CultureInfo.CurrentCulture);
        if (v is DateTime && g.Interval == GroupInterval.Year) return ((DateTime)v).Year.ToString(CultureInfo.CurrentCulture);
        return v is string ? (string)v : g.Column.DisplayText(v);
    }
}

internal sealed class ValueComparer : IComparer<object>
{
    internal static readonly ValueComparer Instance = new ValueComparer();
    public int Compare(object a, object b)
    {
        bool na = a == null || a is DBNull, nb = b == null || b is DBNull;
        if (na || nb) return na == nb ? 0 : (na ? -1 : 1);
        if (a.GetType() == b.GetType() && a is IComparable) return ((IComparable)a).CompareTo(b);
        return string.Compare(Convert.ToString(a, CultureInfo.CurrentCulture), Convert.ToString(b, CultureInfo.CurrentCulture), StringComparison.CurrentCultureIgnoreCase);
    }
}

public class GridEXColumn
{
    private string key, caption, dataMember;
    private bool visible = true;
    private TextAlignment alignment;

    public GridEXColumn() { ValueList = new GridEXValueList(this); }

    public GridEXTable Table { get; internal set; }
    public string Key { get { return key; } set { key = value; } }
    public string Caption { get { return caption ?? key; } set { caption = value; Changed(); } }
    public string DataMember { get { return dataMember ?? key; } set { dataMember = value; } }
    public int Width { get; set; }
    public string FormatString { get; set; }
    public ColumnType ColumnType { get; set; }
    public EditType EditType { get; set; } = EditType.TextBox;
    public bool HasValueList { get; set; }
    public GridEXValueList ValueList { get; private set; }
    internal string DropDown;
    internal int Order;

    // Place among the table's columns (visible and hidden) in display order.
    public int Position
    {
        get { return Table == null ? 0 : Table.Columns.InOrder().IndexOf(this); }
        set { if (Table != null) Table.Columns.Move(this, value); }
    }

    public bool Visible { get { return visible; } set { if (visible != value) { visible = value; Changed(); } } }
    public TextAlignment TextAlignment { get { return alignment; } set { alignment = value; Changed(); } }

    public GridEXGroup Group => Table == null ? null : Table.Groups.FirstOrDefault(g => g.Column == this);
    public GridEXSortKey SortKey => Table == null ? null : Table.SortKeys.FirstOrDefault(k => k.Column == this);

    public SortOrder SortOrder
    {
        get
        {
            if (Group != null) return Group.SortOrder;
            return SortKey != null ? SortKey.SortOrder : SortOrder.None;
        }
    }

    // Best fit: the widest of the caption and the shown texts.
    public void AutoSize()
    {
        if (Table == null || Table.Grid == null) return;
        Width = Table.Grid.MeasureColumn(this);
        Changed();
    }

    private void Changed() { if (Table != null) Table.Changed(); }

    internal bool IsBound(DataRowView r)
    {
        return Resolve(r) != null;
    }

    // The row and data column that hold this column's value, or null when unbound.
    private Tuple<DataRow, string> Resolve(DataRowView r)
    {
        if (r == null) return null;
        DataRow row = r.Row;
        string dm = DataMember;
        if (row.Table.Columns.Contains(dm)) return Tuple.Create(row, dm);
        int dot = dm.IndexOf('.');
        if (dot < 0) return null;
        string rel = dm.Substring(0, dot), col = dm.Substring(dot + 1);
        DataRow other = null;
        if (row.Table.ParentRelations.Contains(rel)) other = row.GetParentRow(rel);
        else if (row.Table.ChildRelations.Contains(rel)) other = row.GetChildRows(rel).FirstOrDefault();
        return other != null && other.Table.Columns.Contains(col) ? Tuple.Create(other, col) : null;
    }

    internal object RawValue(DataRowView r)
    {
        var p = Resolve(r);
        if (p == null) return null;
        object v = p.Item1.RowState == DataRowState.Deleted ? null : p.Item1[p.Item2];
        return v is DBNull ? null : v;
    }

    internal void SetRawValue(DataRowView r, object value)
    {
        var p = Resolve(r);
        if (p == null) return;
        DataColumn dc = p.Item1.Table.Columns[p.Item2];
        if (value == null || (value is string && ((string)value).Length == 0 && dc.DataType != typeof(string))) value = DBNull.Value;
        else if (!dc.DataType.IsInstanceOfType(value)) value = Convert.ChangeType(value, dc.DataType, CultureInfo.CurrentCulture);
        p.Item1[p.Item2] = value;
    }

    // The text shown for a value: value-list text, drop-down display member, or formatted value.
    internal string DisplayText(object v)
    {
        if (v == null || v is DBNull) return "";
        if (HasValueList || ValueList.Count > 0)
        {
            var item = ValueList.Find(v);
            if (item != null) return item.Text;
        }
        if (!string.IsNullOrEmpty(DropDown) && Table != null && Table.Grid != null)
        {
            string t = Table.Grid.DropDowns.Lookup(DropDown, v);
            if (t != null) return t;
        }
        if (!string.IsNullOrEmpty(FormatString) && v is IFormattable) return ((IFormattable)v).ToString(FormatString, CultureInfo.CurrentCulture);
        if (v is DateTime && ((DateTime)v).TimeOfDay == TimeSpan.Zero) return ((DateTime)v).ToShortDateString();
        if (v is byte[]) return "";
        return Convert.ToString(v, CultureInfo.CurrentCulture);
    }

    // The value for a typed text: the value-list item with that text, else the text itself.
    internal object ParseText(string text)
    {
        var item = ValueList.Items.FirstOrDefault(i => string.Equals(i.Text, text, StringComparison.CurrentCultureIgnoreCase));
        return item != null ? item.Value : text;
    }

    internal Image DisplayImage(object v)
    {
        if (ColumnType != ColumnType.Image && ColumnType != ColumnType.ImageAndText) return null;
        var item = ValueList.Find(v);
        return item != null ? item.Image : null;
    }
}

public class GridEXColumnCollection : IEnumerable<GridEXColumn>
{
    private readonly List<GridEXColumn> items = new List<GridEXColumn>();
    private readonly GridEXTable table;
    private int next;

    internal GridEXColumnCollection(GridEXTable table) { this.table = table; }

    public int Count => items.Count;
    public GridEXColumn this[string key] => items.FirstOrDefault(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));
    public GridEXColumn this[int index] => items[index];

    public void Add(GridEXColumn column) { Add(column, true); }

    internal void Add(GridEXColumn column, bool notify)
    {
        column.Table = table;
        column.Order = next++;
        items.Add(column);
        if (notify) table.Changed();
    }

    internal void RestartOrder() { foreach (var c in items) { c.Visible = false; c.Order += 100000; } next = 0; }
    internal void MoveToOrderEnd(GridEXColumn c) { c.Order = next++; }

    internal void Move(GridEXColumn c, int position)
    {
        var l = InOrder();
        l.Remove(c);
        l.Insert(Math.Max(0, Math.Min(position, l.Count)), c);
        for (next = 0; next < l.Count; next++) l[next].Order = next;
        table.Changed();
    }

    // Columns in display order (visible and hidden).
    internal List<GridEXColumn> InOrder() { return items.OrderBy(c => c.Order).ToList(); }
    internal List<GridEXColumn> VisibleInOrder() { return items.Where(c => c.Visible).OrderBy(c => c.Order).ToList(); }

    public IEnumerator<GridEXColumn> GetEnumerator() { return items.GetEnumerator(); }
    IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
}

// Base of GridEXGroup and GridEXSortKey: a column and its order; changes reorder the rows.
public abstract class GridEXOrderKey
{
    private SortOrder sortOrder;
    internal GridEXTable Table;
    protected GridEXOrderKey(GridEXColumn column, SortOrder sortOrder) { Column = column; this.sortOrder = sortOrder; }
    public GridEXColumn Column { get; private set; }
    public SortOrder SortOrder { get { return sortOrder; } set { sortOrder = value; if (Table != null) Table.Changed(); } }
}

public class GridEXGroup : GridEXOrderKey
{
    public GridEXGroup(GridEXColumn column) : base(column, SortOrder.Ascending) { }
    public GridEXGroup(GridEXColumn column, SortOrder sortOrder) : base(column, sortOrder) { }
    public GroupInterval Interval { get; set; }
}

public class GridEXSortKey : GridEXOrderKey
{
    public GridEXSortKey(GridEXColumn column, SortOrder sortOrder) : base(column, sortOrder) { }
}

public class GridEXOrderKeyCollection<T> : JanusCollection<T> where T : GridEXOrderKey
{
    internal GridEXOrderKeyCollection(GridEXTable table) { ItemAdded = key => key.Table = table; Changed = table.Changed; }
}

// A rule "column operator value": text operators compare the shown text, the others the value
// (converted to the column's data type when it converts, else the shown text).
public class GridEXFilterCondition
{
    public GridEXFilterCondition(GridEXColumn column, ConditionOperator conditionOperator, object value1)
    {
        Column = column; ConditionOperator = conditionOperator; Value1 = value1;
    }

    public GridEXColumn Column { get; set; }
    public ConditionOperator ConditionOperator { get; set; }
    public object Value1 { get; set; }

    internal bool Matches(DataRowView r)
    {
        object v = Column.RawValue(r), typed = null;
        string text = Column.DisplayText(v), want = Convert.ToString(Value1, CultureInfo.CurrentCulture) ?? "";
        if (ConditionOperator == ConditionOperator.Contains) return text.IndexOf(want, StringComparison.CurrentCultureIgnoreCase) >= 0;
        if (ConditionOperator == ConditionOperator.BeginsWith) return text.StartsWith(want, StringComparison.CurrentCultureIgnoreCase);
        try { if (v != null && !(v is string)) typed = Convert.ChangeType(Value1, v.GetType(), CultureInfo.CurrentCulture); }
        catch (Exception) { }
        int c = typed != null ? ValueComparer.Instance.Compare(v, typed) : string.Compare(text, want, StringComparison.CurrentCultureIgnoreCase);
        switch (ConditionOperator)
        {
            case ConditionOperator.NotEqual: return c != 0;
            case ConditionOperator.GreaterThan: return c > 0;
            case ConditionOperator.LessThan: return c < 0;
            default: return c == 0;
        }
    }
}

// Rows matching the condition are shown in its format style.
public class GridEXFormatCondition : GridEXFilterCondition
{
    public GridEXFormatCondition(GridEXColumn column, ConditionOperator conditionOperator, object value1) : base(column, conditionOperator, value1) { }
    public GridEXFormatStyle FormatStyle { get; } = new GridEXFormatStyle();
}

public class GridEXFormatConditionCollection : JanusCollection<GridEXFormatCondition>
{
    internal GridEXFormatConditionCollection(GridEXTable table) { Changed = table.Changed; }
}

public class GridEXValueListItem
{
    public GridEXValueListItem(object value, string text) { Value = value; Text = text; }
    public object Value { get; private set; }
    public string Text { get; private set; }
    public Image Image { get; set; }
}

public class GridEXValueList
{
    private readonly List<GridEXValueListItem> items = new List<GridEXValueListItem>();
    private readonly GridEXColumn column;
    internal GridEXValueList(GridEXColumn column) { this.column = column; }

    public int Count => items.Count;
    internal IEnumerable<GridEXValueListItem> Items => items;

    public GridEXValueListItem Add(object value, string text)
    {
        var item = new GridEXValueListItem(value, text);
        items.Add(item);
        return item;
    }

    public void Clear() { items.Clear(); }

    public void PopulateValueList(DataView source, string valueMember, string displayMember)
    {
        PopulateValueList(source, valueMember, displayMember, null, Color.Empty, Size.Empty);
    }

    public void PopulateValueList(DataView source, string valueMember, string displayMember, string imageMember, Color transparentColor, Size imageSize)
    {
        items.Clear();
        foreach (DataRowView r in source)
        {
            object v = r[valueMember];
            var item = Add(v is DBNull ? null : v, Convert.ToString(r[displayMember], CultureInfo.CurrentCulture));
            if (!string.IsNullOrEmpty(imageMember)) item.Image = ToImage(r[imageMember], transparentColor, imageSize);
        }
    }

    private static Image ToImage(object data, Color transparent, Size size)
    {
        var img = data as Image;
        var bytes = data as byte[];
        try
        {
            if (img == null && bytes != null && bytes.Length > 0) img = Image.FromStream(new MemoryStream(bytes));
            if (img == null) return null;
            var bmp = new Bitmap(img, size.IsEmpty ? img.Size : size);
            if (!transparent.IsEmpty) bmp.MakeTransparent(transparent);
            return bmp;
        }
        catch (Exception) { return null; }
    }

    internal GridEXValueListItem Find(object v)
    {
        if (v == null || v is DBNull) return null;
        foreach (var i in items)
            if (Equals(i.Value, v)) return i;
        string s = Convert.ToString(v, CultureInfo.InvariantCulture);
        return items.FirstOrDefault(i => Convert.ToString(i.Value, CultureInfo.InvariantCulture) == s);
    }
}

public class GridEXCell
{
    private readonly GridEXRow row;
    internal GridEXCell(GridEXRow row, GridEXColumn column) { this.row = row; Column = column; }

    public GridEXColumn Column { get; private set; }

    public object Value
    {
        get { return row.GetValue(Column); }
        set { row.SetValue(Column, value); }
    }

    public string Text => Column == null ? "" : Column.DisplayText(Value);
}

public class GridEXCellCollection
{
    private readonly GridEXRow row;
    internal GridEXCellCollection(GridEXRow row) { this.row = row; }
    public GridEXCell this[string columnKey] => new GridEXCell(row, row.Table == null ? null : row.Table.Columns[columnKey]);
}

public class GridEXRow
{
    private readonly Dictionary<GridEXColumn, object> unbound = new Dictionary<GridEXColumn, object>();
    internal GridEX Grid;

    internal GridEXRow(GridEX grid, GridEXTable table, RowType type, DataRowView data, int level)
    {
        Grid = grid; Table = table; RowType = type; dataRow = data; Level = level;
        Cells = new GridEXCellCollection(this);
    }

    private readonly DataRowView dataRow;
    public RowType RowType { get; private set; }
    public GridEXTable Table { get; private set; }
    public object DataRow => dataRow;
    public GridEXCellCollection Cells { get; private set; }
    // Index of the row among the grid's shown rows.
    public int RowIndex { get; internal set; }
    public bool Expanded { get; internal set; }
    internal int Level;
    internal string GroupText;
    internal string GroupPath;

    internal object GetValue(GridEXColumn c)
    {
        if (c == null || RowType != RowType.Record) return null;
        object v;
        if (unbound.TryGetValue(c, out v)) return v;
        return c.RawValue(dataRow);
    }

    internal void SetValue(GridEXColumn c, object value)
    {
        if (c == null || RowType != RowType.Record) return;
        if (c.IsBound(dataRow))
        {
            if (Grid != null) Grid.OwnEdit = true;
            try { c.SetRawValue(dataRow, value); unbound.Remove(c); }
            finally { if (Grid != null) Grid.OwnEdit = false; }
        }
        else unbound[c] = value;
        if (Grid != null) Grid.RefreshRow(this);
    }
}

public class GridEXSelectedItem
{
    private readonly GridEXRow row;
    internal GridEXSelectedItem(GridEXRow row) { this.row = row; }
    public RowType RowType => row.RowType;
    public GridEXTable Table => row.Table;
    public GridEXRow GetRow() { return row; }
}

public class GridEXDropDownCollection
{
    private readonly Dictionary<string, GridEX> items = new Dictionary<string, GridEX>(StringComparer.OrdinalIgnoreCase);

    // The drop-down with this key; made on first use.
    public GridEX this[string key]
    {
        get
        {
            GridEX g;
            if (!items.TryGetValue(key, out g)) items[key] = g = new GridEX { Name = key };
            return g;
        }
    }

    internal IEnumerable<GridEX> Items => items.Values;

    internal string Lookup(string key, object value)
    {
        GridEX g;
        if (!items.TryGetValue(key, out g) || string.IsNullOrEmpty(g.ValueMember)) return null;
        DataTable t = g.BoundTable();
        if (t == null || !t.Columns.Contains(g.ValueMember)) return null;
        string dm = string.IsNullOrEmpty(g.DisplayMember) ? g.ValueMember : g.DisplayMember;
        string s = Convert.ToString(value, CultureInfo.InvariantCulture);
        foreach (DataRow r in t.Rows)
            if (r.RowState != DataRowState.Deleted && Convert.ToString(r[g.ValueMember], CultureInfo.InvariantCulture) == s)
                return t.Columns.Contains(dm) ? Convert.ToString(r[dm], CultureInfo.CurrentCulture) : null;
        return null;
    }
}

public class GridEXFormatStyle
{
    public Color BackColor { get; set; }
    public Color ForeColor { get; set; }
    public AlphaMode BackColorAlphaMode { get; set; }
    public float Blend { get; set; }
    public TriState FontBold { get; set; }
}

public class GridEXEditorsControlStyle
{
    public ButtonAppearance ButtonAppearance { get; set; }
}

public class GridEXWatermarkImage
{
    public Image Image { get; set; }
    public Size Size { get; set; }
    public WashMode WashMode { get; set; }
}
