// Stand-in for the Janus.Windows.GridEX types GridEXLayout and GridEXLayoutCollection; it is not them.
// LayoutString format: plain text, one "Name=Value" line each; blank lines and lines starting with '#'
// are skipped. Items after the first value are "; Attr=Value" pairs. A layout in ChildLayouts is
// applied on top of its parent: the parent's lines first, then its own.
//   DataMember=Customers          root table data member (a table of the bound DataSet); Key= sets its key
//   View=TableView | CardView     GroupByBoxVisible=True|False   CellLayoutMode=UseColumnSets|FixedCells
//       (View and GroupByBoxVisible, when no line names them, fall back to the grid's own setting)
//   Filter=Country = 'Germany'    row filter (DataView.RowFilter syntax) of the current table
//   GridLines=Both   Font=Tahoma, 8.25pt     grid lines and font (when no line names them, the grid's own)
//   FilterCondition=Country; Operator=Equal; Value=Germany     a condition that hides the rows not matching it
//   FormatCondition=Country; Operator=Equal; Value=Germany; ForeColor=Red; BackColor=#FFFFC0; Bold=True
//       rows matching it get its colours; the first such line of a string replaces the earlier ones
//   Column=Country; Caption=Country; Width=90; Visible=False; DataMember=Country; Format=d;
//          TextAlignment=Far; ColumnType=ImageAndText; EditType=DropDownList; HasValueList=True; DropDown=Customers
//       Columns of the current table, in display order. Only Key is required. DataMember defaults to Key;
//       DataMember=Relation.Column reads a parent (or first child) row; a DataMember that names no
//       data column makes the column unbound (its value is what the code sets, e.g. in LoadingRow).
//       The first Column line of a layout string restarts the order: columns named by earlier
//       strings but not again are kept hidden. Bound data columns named by no line are added hidden;
//       a table whose layout names no columns gets one visible column per data column.
//   ValueListItem=ShipVia; Value=1; Text=Speedy Express      a fixed value-list item of a column
//   Group=Country; SortOrder=Descending; Interval=Month       groups in order (Interval: Value|Text|Day|Month|Year)
//   SortKey=CompanyName; SortOrder=Ascending                 sort keys in order
//       The first Group (SortKey) line of a layout string replaces the earlier ones; "Group=" alone clears.
//   DropDown=Customers; ValueMember=CustomerID; DisplayMember=CompanyName
//       defines GridEX.DropDowns(Customers); a column with DropDown=Customers shows the DisplayMember
//       of the drop-down row whose ValueMember equals the cell value
//   Table=OrdersOrderDetails; DataMember=Orders_OrderDetails; Caption=Details
//       starts a child table (DataMember = the DataRelation from its parent table); the following
//       Column/Group/SortKey/Filter lines belong to it until "EndTable" (Table lines nest).
// Example: DataMember=Orders / Column=OrderID / Column=ShipVia; HasValueList=True / Group=OrderDate; Interval=Month
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using Janus.Windows.Common;
using Janus.Windows.Common.Layouts;

namespace Janus.Windows.GridEX;

public class GridEXLayout
{
    private readonly GridEXLayoutCollection childLayouts;
    internal GridEXLayout Parent;
    internal GridEX Grid;

    public GridEXLayout() { childLayouts = new GridEXLayoutCollection(this); }

    public GridEXLayoutCollection ChildLayouts => childLayouts;
    public string Key { get; set; }
    public string Description { get; set; }
    public object Tag { get; set; }
    public string LayoutString { get; set; }
    public bool IsCurrentLayout { get; set; }
    public object DataSource { get; set; }
    public string DataMember { get; set; }
    [Browsable(false)]
    public JanusCollection<JanusLayoutReference> LayoutReferences { get; } = new JanusCollection<JanusLayoutReference>();

    public void SetDataBinding(object dataSource, string dataMember)
    {
        DataSource = dataSource;
        DataMember = dataMember;
        GridEX g = OwnerGrid;
        if (g != null && g.CurrentLayout == this) g.RebuildView();
    }

    // Stores the grid's current state (root table, view, drop-downs) into LayoutString.
    public void Update()
    {
        GridEX g = OwnerGrid;
        if (g != null) LayoutString = LayoutText.Write(g);
    }

    internal GridEX OwnerGrid => Grid ?? (Parent != null ? Parent.OwnerGrid : null);

    internal object EffectiveDataSource => DataSource ?? (Parent != null ? Parent.EffectiveDataSource : null);
    internal string EffectiveDataMember => DataMember ?? (Parent != null ? Parent.EffectiveDataMember : null);

    // Layout strings from the top ancestor down to this layout.
    internal IEnumerable<string> Chain()
    {
        var list = new List<string>();
        for (GridEXLayout l = this; l != null; l = l.Parent) list.Insert(0, l.LayoutString ?? "");
        return list;
    }
}

public class GridEXLayoutCollection : JanusCollection<GridEXLayout>
{
    internal GridEX Grid;

    internal GridEXLayoutCollection(GridEXLayout owner)
    {
        ItemAdded = layout => { layout.Parent = owner; layout.Grid = Grid; layout.OwnerGrid?.OnLayoutsChanged(); };
    }

    internal IEnumerable<GridEXLayout> All()
    {
        foreach (var l in this)
        {
            yield return l;
            foreach (var c in l.ChildLayouts.All()) yield return c;
        }
    }
}

// Reads and writes the LayoutString format described at the top of this file.
internal static class LayoutText
{
    internal static string[] SplitLines(string text)
    {
        return (text ?? "").Replace("\r\n", "\n").Split('\n');
    }

    // Parses "Name=First; A=B; C=D" into its name, first value and attributes.
    internal static bool ParseLine(string line, out string name, out string first, out Dictionary<string, string> attrs)
    {
        name = first = null;
        attrs = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        line = line.Trim();
        if (line.Length == 0 || line[0] == '#') return false;
        int eq = line.IndexOf('=');
        name = (eq < 0 ? line : line.Substring(0, eq)).Trim();
        string rest = eq < 0 ? "" : line.Substring(eq + 1);
        if (name.Equals("Filter", StringComparison.OrdinalIgnoreCase)) { first = rest.Trim(); return true; }
        string[] parts = rest.Split(';');
        first = parts[0].Trim();
        for (int i = 1; i < parts.Length; i++)
        {
            int e = parts[i].IndexOf('=');
            if (e > 0) attrs[parts[i].Substring(0, e).Trim()] = parts[i].Substring(e + 1).Trim();
        }
        return true;
    }

    internal static T Enum<T>(string s, T def) where T : struct
    {
        T v;
        return System.Enum.TryParse(s, true, out v) ? v : def;
    }

    internal static bool Bool(string s) { return string.Equals(s, "True", StringComparison.OrdinalIgnoreCase); }

    // Applies the layout strings, in order, to a fresh root table of the grid.
    internal static void Apply(GridEX grid, GridEXTable root, IEnumerable<string> strings)
    {
        foreach (string text in strings)
        {
            var restarted = new HashSet<object>();
            GridEXTable t = root;
            foreach (string raw in SplitLines(text))
            {
                string name, first; Dictionary<string, string> a;
                if (!ParseLine(raw, out name, out first, out a)) continue;
                string v;
                switch (name.ToLowerInvariant())
                {
                    case "datamember": t.DataMember = first; if (t.Key == null) t.Key = first; break;
                    case "key": t.Key = first; break;
                    case "view": grid.View = Enum(first, View.TableView); break;
                    case "groupbyboxvisible": grid.GroupByBoxVisible = Bool(first); break;
                    case "celllayoutmode": t.CellLayoutMode = Enum(first, CellLayoutMode.UseColumnSets); break;
                    case "filter": t.RowFilter = first; break;
                    case "gridlines": grid.GridLines = Enum(first, GridLines.Both); break;
                    case "font": grid.Font = (System.Drawing.Font)FontText.ConvertFromInvariantString(first); break;
                    case "filtercondition":
                        t.FilterCondition = t.Columns[first] == null ? null : new GridEXFilterCondition(t.Columns[first], Enum(Get(a, "Operator"), ConditionOperator.Equal), Get(a, "Value"));
                        break;
                    case "formatcondition":
                        if (restarted.Add(t.FormatConditions)) t.FormatConditions.Clear();
                        if (t.Columns[first] == null) break;
                        var fc = new GridEXFormatCondition(t.Columns[first], Enum(Get(a, "Operator"), ConditionOperator.Equal), Get(a, "Value"));
                        fc.FormatStyle.ForeColor = System.Drawing.ColorTranslator.FromHtml(Get(a, "ForeColor") ?? "");
                        fc.FormatStyle.BackColor = System.Drawing.ColorTranslator.FromHtml(Get(a, "BackColor") ?? "");
                        fc.FormatStyle.FontBold = Bool(Get(a, "Bold")) ? TriState.True : TriState.Empty;
                        t.FormatConditions.Add(fc);
                        break;
                    case "table":
                        GridEXTable child = t.Children.Find(x => x.Key == first);
                        if (child == null) { child = new GridEXTable(grid, t) { Key = first }; t.Children.Add(child); }
                        if (a.TryGetValue("DataMember", out v)) child.DataMember = v;
                        if (a.TryGetValue("Caption", out v)) child.Caption = v;
                        t = child;
                        break;
                    case "endtable": if (t.ParentTable != null) t = t.ParentTable; break;
                    case "column":
                        if (restarted.Add(t.Columns)) t.Columns.RestartOrder();
                        GridEXColumn c = t.Columns[first];
                        if (c == null) { c = new GridEXColumn { Key = first }; t.Columns.Add(c); }
                        else t.Columns.MoveToOrderEnd(c);
                        c.Visible = true;
                        ApplyColumn(c, a);
                        break;
                    case "valuelistitem":
                        GridEXColumn vc = t.Columns[first];
                        if (vc != null) vc.ValueList.Add(Get(a, "Value"), Get(a, "Text"));
                        break;
                    case "group":
                        if (restarted.Add(t.Groups)) t.Groups.Clear();
                        if (first.Length > 0 && t.Columns[first] != null)
                            t.Groups.Add(new GridEXGroup(t.Columns[first], Enum(Get(a, "SortOrder"), SortOrder.Ascending))
                            { Interval = Enum(Get(a, "Interval"), GroupInterval.Value) });
                        break;
                    case "sortkey":
                        if (restarted.Add(t.SortKeys)) t.SortKeys.Clear();
                        if (first.Length > 0 && t.Columns[first] != null)
                            t.SortKeys.Add(new GridEXSortKey(t.Columns[first], Enum(Get(a, "SortOrder"), SortOrder.Ascending)));
                        break;
                    case "dropdown":
                        GridEX dd = grid.DropDowns[first];
                        dd.ValueMember = Get(a, "ValueMember");
                        dd.DisplayMember = Get(a, "DisplayMember");
                        break;
                }
            }
        }
    }

    private static readonly TypeConverter FontText = TypeDescriptor.GetConverter(typeof(System.Drawing.Font));

    private static string Get(Dictionary<string, string> a, string k)
    {
        string v;
        return a.TryGetValue(k, out v) ? v : null;
    }

    private static void ApplyColumn(GridEXColumn c, Dictionary<string, string> a)
    {
        foreach (var p in a)
        {
            switch (p.Key.ToLowerInvariant())
            {
                case "caption": c.Caption = p.Value; break;
                case "width": int w; if (int.TryParse(p.Value, out w)) c.Width = w; break;
                case "visible": c.Visible = Bool(p.Value); break;
                case "datamember": c.DataMember = p.Value; break;
                case "format": c.FormatString = p.Value; break;
                case "textalignment": c.TextAlignment = Enum(p.Value, TextAlignment.Empty); break;
                case "columntype": c.ColumnType = Enum(p.Value, ColumnType.Text); break;
                case "edittype": c.EditType = Enum(p.Value, EditType.TextBox); break;
                case "hasvaluelist": c.HasValueList = Bool(p.Value); break;
                case "dropdown": c.DropDown = p.Value; break;
            }
        }
    }

    internal static string Write(GridEX grid)
    {
        var sb = new StringBuilder();
        GridEXTable root = grid.RootTable;
        if (root.DataMember != null) sb.Append($"DataMember={root.DataMember}\n");
        if (root.Key != null) sb.Append($"Key={root.Key}\n");
        sb.Append($"View={grid.View}\nGroupByBoxVisible={grid.GroupByBoxVisible}\nGridLines={grid.GridLines}\n");
        sb.Append($"Font={FontText.ConvertToInvariantString(grid.Font)}\n");
        WriteTable(sb, root);
        foreach (GridEX dd in grid.DropDowns.Items)
            sb.Append($"DropDown={dd.Name}; ValueMember={dd.ValueMember}; DisplayMember={dd.DisplayMember}\n");
        return sb.ToString();
    }

    private static void WriteTable(StringBuilder sb, GridEXTable t)
    {
        sb.Append($"CellLayoutMode={t.CellLayoutMode}\nFilter={t.RowFilter}\n");
        var cols = t.Columns.InOrder();
        foreach (GridEXColumn c in cols)
        {
            sb.Append("Column=" + c.Key);
            if (c.Caption != c.Key) sb.Append("; Caption=" + c.Caption);
            if (c.Width > 0) sb.Append("; Width=" + c.Width);
            if (!c.Visible) sb.Append("; Visible=False");
            if (c.DataMember != c.Key) sb.Append("; DataMember=" + c.DataMember);
            if (!string.IsNullOrEmpty(c.FormatString)) sb.Append("; Format=" + c.FormatString);
            if (c.TextAlignment != TextAlignment.Empty) sb.Append("; TextAlignment=" + c.TextAlignment);
            if (c.ColumnType != ColumnType.Text) sb.Append("; ColumnType=" + c.ColumnType);
            if (c.EditType != EditType.TextBox) sb.Append("; EditType=" + c.EditType);
            if (c.HasValueList) sb.Append("; HasValueList=True");
            if (!string.IsNullOrEmpty(c.DropDown)) sb.Append("; DropDown=" + c.DropDown);
            sb.Append('\n');
        }
        foreach (GridEXColumn c in cols)
            foreach (GridEXValueListItem i in c.ValueList.Items)
                sb.Append($"ValueListItem={c.Key}; Value={Convert.ToString(i.Value, CultureInfo.InvariantCulture)}; Text={i.Text}\n");
        sb.Append("Group=\n");
        foreach (GridEXGroup g in t.Groups) sb.Append($"Group={g.Column.Key}; SortOrder={g.SortOrder}; Interval={g.Interval}\n");
        GridEXFilterCondition f = t.FilterCondition;
        sb.Append("FilterCondition=" + (f == null ? "" : $"{f.Column.Key}; Operator={f.ConditionOperator}; Value={Convert.ToString(f.Value1, CultureInfo.InvariantCulture)}") + "\nFormatCondition=\n");
        foreach (GridEXFormatCondition c in t.FormatConditions)
            sb.Append($"FormatCondition={c.Column.Key}; Operator={c.ConditionOperator}; Value={Convert.ToString(c.Value1, CultureInfo.InvariantCulture)}; " +
                $"ForeColor={System.Drawing.ColorTranslator.ToHtml(c.FormatStyle.ForeColor)}; BackColor={System.Drawing.ColorTranslator.ToHtml(c.FormatStyle.BackColor)}; Bold={c.FormatStyle.FontBold == TriState.True}\n");
        sb.Append("SortKey=\n");
        foreach (GridEXSortKey k in t.SortKeys) sb.Append($"SortKey={k.Column.Key}; SortOrder={k.SortOrder}\n");
        foreach (GridEXTable c in t.ChildTables)
        {
            sb.Append($"Table={c.Key}; DataMember={c.DataMember}" + (c.Caption != null ? "; Caption=" + c.Caption : "") + "\n");
            WriteTable(sb, c);
            sb.Append("EndTable\n");
        }
    }

    // Layout file: "GridEXLayoutFile 1", then per layout (depth first) the lines "Layout=<key>",
    // "Parent=<key>", "Description=", "Tag=", "Current=", "Lines=<n>", n layout lines, "EndLayout".
    internal static void SaveFile(GridEX grid, Stream stream)
    {
        var sb = new StringBuilder("GridEXLayoutFile 1\n");
        foreach (GridEXLayout l in grid.Layouts.All())
        {
            string[] lines = string.IsNullOrEmpty(l.LayoutString) ? new string[0] : SplitLines(l.LayoutString);
            sb.Append($"Layout={l.Key}\nParent={l.Parent?.Key}\nDescription={l.Description}\nTag={l.Tag as string}\n");
            sb.Append($"Current={l == grid.CurrentLayout}\nLines={lines.Length}\n");
            foreach (string s in lines) sb.Append(s).Append('\n');
            sb.Append("EndLayout\n");
        }
        byte[] bytes = Encoding.UTF8.GetBytes(sb.ToString());
        stream.Write(bytes, 0, bytes.Length);
    }

    internal static void LoadFile(GridEX grid, Stream stream)
    {
        string[] lines = SplitLines(new StreamReader(stream, Encoding.UTF8).ReadToEnd());
        if (lines.Length == 0 || !lines[0].StartsWith("GridEXLayoutFile")) throw new InvalidDataException("Not a layout file.");
        GridEXLayout current = null;
        int i = 1;
        while (i + 6 < lines.Length && lines[i].StartsWith("Layout="))
        {
            var f = lines.Skip(i).Take(6).ToDictionary(x => x.Substring(0, x.IndexOf('=')), x => x.Substring(x.IndexOf('=') + 1));
            int n = int.Parse(f["Lines"], CultureInfo.InvariantCulture);
            string text = string.Join("\n", lines, i + 6, n);
            i += n + 7;
            GridEXLayout l = grid.FindLayout(f["Layout"]);
            if (l == null)
            {
                l = new GridEXLayout { Key = f["Layout"] };
                GridEXLayout p = f["Parent"].Length > 0 ? grid.FindLayout(f["Parent"]) : null;
                if (p != null) p.ChildLayouts.Add(l); else grid.Layouts.Add(l);
            }
            l.Description = f["Description"];
            l.Tag = f["Tag"].Length == 0 ? null : f["Tag"];
            l.LayoutString = text;
            if (Bool(f["Current"])) current = l;
        }
        if (current != null) grid.CurrentLayout = current;
    }
}
