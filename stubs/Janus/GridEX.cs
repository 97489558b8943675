// Stand-in for the Janus.Windows.GridEX control GridEX; it is not it. A DataGridView that shows the
// rows of its bound DataTable as its root table's state (columns, groups, sort keys, filter, child
// tables, card or table view) says; RebuildView is the one place that turns that state into rows.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using JBorderStyle = Janus.Windows.GridEX.BorderStyle;
using JSelectionMode = Janus.Windows.GridEX.SelectionMode;
using JView = Janus.Windows.GridEX.View;
using JGridLines = Janus.Windows.GridEX.GridLines;
using JSortOrder = Janus.Windows.GridEX.SortOrder;

namespace Janus.Windows.GridEX;

public partial class GridEX : DataGridView, ISupportInitialize
{
    private readonly GridEXLayoutCollection layouts;
    private GridEXTable rootTable;
    private GridEXLayout currentLayout, designTimeLayout;
    private object dataSource;
    private string dataMember;
    private JView view, baseView;
    private bool groupByBoxVisible = true, baseGroupBox = true, initializing, rebuilding, alternating;
    private int suspend, recordCount;
    private List<GridEXRow> shown = new List<GridEXRow>();
    private readonly HashSet<DataRow> expanded = new HashSet<DataRow>();
    private readonly HashSet<string> collapsedGroups = new HashSet<string>();
    private JBorderStyle borderStyle = JBorderStyle.Sunken;
    private JSelectionMode selectionMode;
    private JGridLines gridLines = JGridLines.Both, baseLines = JGridLines.Both;
    private Font baseFont;
    private Form fieldChooser;
    internal string ValueMember, DisplayMember;

    public GridEX()
    {
        layouts = new GridEXLayoutCollection(null) { Grid = this };
        rootTable = new GridEXTable(this, null);
        DropDowns = new GridEXDropDownCollection();
        AutoGenerateColumns = false;
        AllowUserToAddRows = false;
        AllowUserToDeleteRows = false;
        AllowUserToResizeRows = false;
        base.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
        MultiSelect = false;
        RowHeadersWidth = 28;
        BackgroundColor = SystemColors.Window;
        ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
        ApplyHeaderHeight();
    }

    public InheritableBoolean AllowDelete { get; set; }
    public InheritableBoolean AllowRemoveColumns { get; set; }
    public string BuiltInTextsData { get; set; }
    public string CardCaptionPrefix { get; set; }
    public int CardInnerSpacing { get; set; }
    public int CardSpacing { get; set; }
    public CardViewGridlines CardViewGridlines { get; set; }
    public CellToolTip CellToolTip { get; set; }
    public bool DelayEditionOnClick { get; set; }
    public FocusStyle FocusStyle { get; set; }
    public int FrozenColumns { get; set; }
    public GroupMode GroupMode { get; set; }
    public GroupTotals GroupTotals { get; set; }
    public HideSelection HideSelection { get; set; }
    public ImageList ImageList { get; set; }
    public bool SaveSettings { get; set; }
    public int ScrollBarWidth { get; set; }
    public InheritableBoolean TotalRow { get; set; }
    public TotalRowPosition TotalRowPosition { get; set; }
    public VisualStyle VisualStyle { get; set; }
    public GridEXFormatStyle AlternatingRowFormatStyle { get; } = new GridEXFormatStyle();
    public GridEXFormatStyle CardCaptionFormatStyle { get; } = new GridEXFormatStyle();
    public GridEXFormatStyle GroupByBoxFormatStyle { get; } = new GridEXFormatStyle { BackColor = SystemColors.ControlDark };
    public GridEXFormatStyle HeaderFormatStyle { get; } = new GridEXFormatStyle();
    public GridEXFormatStyle RowFormatStyle { get; } = new GridEXFormatStyle();
    public GridEXFormatStyle SelectedFormatStyle { get; } = new GridEXFormatStyle();
    public GridEXFormatStyle SelectedInactiveFormatStyle { get; } = new GridEXFormatStyle();
    public GridEXFormatStyle TotalRowFormatStyle { get; } = new GridEXFormatStyle();
    public GridEXEditorsControlStyle EditorsControlStyle { get; } = new GridEXEditorsControlStyle();
    public GridEXWatermarkImage WatermarkImage { get; } = new GridEXWatermarkImage();

    public InheritableBoolean AllowEdit
    {
        get { return ReadOnly ? InheritableBoolean.False : InheritableBoolean.True; }
        set { ReadOnly = value == InheritableBoolean.False; }
    }

    public bool AlternatingColors
    {
        get { return alternating; }
        // Alternating rows get one fixed light colour in this stub, while Janus GridEX takes the
        // alternating row colours from AlternatingRowFormatStyle.
        set { alternating = value; AlternatingRowsDefaultCellStyle.BackColor = value ? Color.FromArgb(240, 244, 250) : Color.Empty; }
    }

    public new JBorderStyle BorderStyle
    {
        get { return borderStyle; }
        set
        {
            borderStyle = value;
            base.BorderStyle = value == JBorderStyle.None ? System.Windows.Forms.BorderStyle.None
                : value == JBorderStyle.Flat ? System.Windows.Forms.BorderStyle.FixedSingle : System.Windows.Forms.BorderStyle.Fixed3D;
        }
    }

    public new JSelectionMode SelectionMode
    {
        get { return selectionMode; }
        set { selectionMode = value; MultiSelect = value == JSelectionMode.MultipleSelection; }
    }

    public JGridLines GridLines
    {
        get { return gridLines; }
        set
        {
            gridLines = value;
            if (suspend == 0) baseLines = value;
            CellBorderStyle = value == JGridLines.Both ? DataGridViewCellBorderStyle.Single
                : value == JGridLines.Vertical ? DataGridViewCellBorderStyle.SingleVertical
                : value == JGridLines.Horizontal ? DataGridViewCellBorderStyle.SingleHorizontal : DataGridViewCellBorderStyle.None;
        }
    }

    public JView View
    {
        get { return view; }
        set
        {
            if (suspend == 0) baseView = value;
            if (view != value) { view = value; ApplyHeaderHeight(); StateChanged(); }
        }
    }

    public override Font Font
    {
        get { return base.Font; }
        set { if (suspend == 0) baseFont = value; base.Font = value; }
    }

    public bool GroupByBoxVisible
    {
        get { return groupByBoxVisible; }
        set
        {
            if (suspend == 0) baseGroupBox = value;
            if (groupByBoxVisible != value) { groupByBoxVisible = value; ApplyHeaderHeight(); Invalidate(); }
        }
    }

    public new object DataSource
    {
        get { return dataSource; }
        set { dataSource = value; StateChanged(); }
    }

    public new string DataMember
    {
        get { return dataMember; }
        set { dataMember = value; StateChanged(); }
    }

    public void SetDataBinding(object dataSource, string dataMember)
    {
        this.dataSource = dataSource;
        this.dataMember = dataMember;
        if (currentLayout != null) { currentLayout.DataSource = dataSource; currentLayout.DataMember = dataMember; }
        StateChanged();
    }

    public GridEXLayoutCollection Layouts => layouts;
    public GridEXDropDownCollection DropDowns { get; private set; }
    public GridEXTable RootTable => rootTable;
    public bool Hierarchical => rootTable.ChildTables.Count > 0;
    public int RecordCount => recordCount;

    public IReadOnlyList<GridEXTable> Tables
    {
        get
        {
            var all = new List<GridEXTable> { rootTable };
            for (int i = 0; i < all.Count; i++) all.AddRange(all[i].ChildTables);
            return all;
        }
    }

    public GridEXLayout CurrentLayout
    {
        get { return currentLayout; }
        set
        {
            currentLayout = value;
            foreach (var l in layouts.All()) l.IsCurrentLayout = l == value;
            if (value != null) value.IsCurrentLayout = true;
            ApplyLayout(value);
        }
    }

    public GridEXLayout DesignTimeLayout
    {
        get { return designTimeLayout; }
        set
        {
            designTimeLayout = value;
            if (value != null) value.Grid = this;
            if (currentLayout == null || currentLayout == designTimeLayout) CurrentLayout = value;
        }
    }

    public GridEXLayout FindLayout(string key)
    {
        return layouts.All().FirstOrDefault(l => l.Key == key);
    }

    internal void OnLayoutsChanged()
    {
        if (currentLayout == null && !initializing)
        {
            var l = layouts.All().FirstOrDefault(x => x.IsCurrentLayout);
            if (l != null) CurrentLayout = l;
        }
    }

    private void ApplyLayout(GridEXLayout layout)
    {
        suspend++;
        try
        {
            rootTable = new GridEXTable(this, null);
            expanded.Clear();
            collapsedGroups.Clear();
            View = baseView;
            GroupByBoxVisible = baseGroupBox;
            GridLines = baseLines;
            Font = baseFont;
            if (layout != null) LayoutText.Apply(this, rootTable, layout.Chain());
        }
        finally { suspend--; }
        RebuildView();
    }

    public void SaveLayoutFile(Stream stream) { LayoutText.SaveFile(this, stream); }
    public void LoadLayoutFile(Stream stream) { LayoutText.LoadFile(this, stream); }

    void ISupportInitialize.BeginInit() { initializing = true; }

    void ISupportInitialize.EndInit()
    {
        initializing = false;
        if (currentLayout == null) OnLayoutsChanged();
        RebuildView();
    }

    public event EventHandler<RowLoadEventArgs> LoadingRow;
    public event EventHandler RowCountChanged;
    public new event EventHandler SelectionChanged;

    internal void StateChanged() { if (suspend == 0 && !initializing) RebuildView(); }

    public void Refetch() { RebuildView(); }

    // The shown rows in display order (group headers, records, child-table headers and records).
    public GridEXRow[] GetRows() { return shown.ToArray(); }

    public GridEXRow GetRow()
    {
        var cell = CurrentCell;
        return cell != null && cell.RowIndex >= 0 && cell.RowIndex < shown.Count ? shown[cell.RowIndex] : null;
    }

    public IReadOnlyList<GridEXSelectedItem> SelectedItems
    {
        get
        {
            var rows = SelectedRows.Cast<DataGridViewRow>().Select(r => r.Index).Where(i => i >= 0 && i < shown.Count)
                .OrderBy(i => i).Select(i => shown[i]).ToList();
            if (rows.Count == 0 && GetRow() != null) rows.Add(GetRow());
            return rows.Select(r => new GridEXSelectedItem(r)).ToList();
        }
    }

    public void ExpandRecords()
    {
        collapsedGroups.Clear();
        DataView v = BoundView();
        if (v != null) foreach (DataRowView r in v) expanded.Add(r.Row);
        foreach (var r in shown.Where(x => x.RowType == RowType.Record)) expanded.Add(((DataRowView)r.DataRow).Row);
        RebuildView();
    }

    public bool UpdateData()
    {
        try
        {
            EndEdit();
            foreach (var r in shown)
            {
                var drv = r.DataRow as DataRowView;
                if (drv != null && drv.IsEdit) drv.EndEdit();
            }
            return true;
        }
        catch (Exception) { return false; }
    }

    // Deletes the selected records from the data source.
    public void Delete()
    {
        OwnEdit = true;
        try
        {
            foreach (GridEXSelectedItem item in SelectedItems)
            {
                var drv = item.GetRow().DataRow as DataRowView;
                if (item.RowType == RowType.Record && drv != null && drv.Row.RowState != DataRowState.Deleted
                    && drv.Row.RowState != DataRowState.Detached) drv.Row.Delete();
            }
        }
        finally { OwnEdit = false; }
        RebuildView();
    }

    internal DataTable BoundTable() { object d = BoundData(); return d as DataTable ?? (d as DataView)?.Table; }

    private DataView BoundView() { object d = BoundData(); return d as DataView ?? (d is DataTable t ? new DataView(t) : null); }

    // The bound DataView or DataTable; BoundTable (drop-down look-ups, per cell) needs no DataView of its own.
    private object BoundData()
    {
        object src = (currentLayout != null ? currentLayout.EffectiveDataSource : null) ?? dataSource;
        string member = currentLayout != null ? currentLayout.EffectiveDataMember : null;
        if (string.IsNullOrEmpty(member)) member = rootTable.DataMember;
        if (string.IsNullOrEmpty(member)) member = dataMember;
        if (src is DataView || src is DataTable) return src;
        var ds = src as DataSet;
        if (ds == null) return null;
        return string.IsNullOrEmpty(member) ? (ds.Tables.Count > 0 ? ds.Tables[0] : null)
            : ds.Tables.Contains(member) ? ds.Tables[member] : null;
    }

    private static void EnsureColumns(GridEXTable t, DataTable data)
    {
        if (data == null) return;
        t.EnsureColumns(data);
        foreach (GridEXTable c in t.ChildTables)
            if (c.DataMember != null && data.ChildRelations.Contains(c.DataMember))
                EnsureColumns(c, data.ChildRelations[c.DataMember].ChildTable);
    }

    private static DataView Filtered(DataView v, string filter)
    {
        if (string.IsNullOrEmpty(filter)) return v;
        string f = string.IsNullOrEmpty(v.RowFilter) ? filter : "(" + v.RowFilter + ") AND (" + filter + ")";
        try { return new DataView(v.Table, f, v.Sort, v.RowStateFilter); }
        catch (Exception) { return v; }
    }

    // Rebuilds the shown rows from the bound data and the tables' state.
    internal void RebuildView()
    {
        if (initializing || suspend > 0 || rebuilding) return;
        rebuilding = true;
        int records = 0;
        try
        {
            var old = GetRow();
            object keep = old == null ? null : old.DataRow != null ? (object)((DataRowView)old.DataRow).Row : old.GroupPath;
            var list = new List<GridEXRow>();
            DataView source = BoundView();
            if (source != null)
            {
                Watch(source.Table);
                EnsureColumns(rootTable, source.Table);
                var recs = rootTable.Order(Filtered(source, rootTable.RowFilter).Cast<DataRowView>());
                records = recs.Count;
                Emit(list, rootTable, recs, 0, 0, "");
            }
            for (int i = 0; i < list.Count; i++) list[i].RowIndex = i;
            shown = list;
            FillGrid();
            int at = keep == null ? -1 : list.FindIndex(r => r.DataRow != null ? ((DataRowView)r.DataRow).Row == keep : Equals(r.GroupPath, keep));
            if (at >= 0 && Columns.Count > 0)
            {
                try { CurrentCell = Rows[at].Cells[0]; } catch (Exception) { }
            }
        }
        finally { rebuilding = false; }
        if (records != recordCount)
        {
            recordCount = records;
            var h = RowCountChanged;
            if (h != null) h(this, EventArgs.Empty);
        }
        OnGridSelectionChanged();
    }

    private DataTable watched;
    private bool queued, stale;
    internal bool OwnEdit;

    // Changes made to the bound table outside the grid show after one coalesced rebuild.
    private void Watch(DataTable t)
    {
        if (watched == t) return;
        if (watched != null) { watched.RowChanged -= DataChanged; watched.RowDeleted -= DataChanged; watched.TableCleared -= DataChanged; }
        watched = t;
        t.RowChanged += DataChanged; t.RowDeleted += DataChanged; t.TableCleared += DataChanged;
    }

    private void DataChanged(object sender, EventArgs e)
    {
        if (rebuilding || OwnEdit || queued) return;
        if (!IsHandleCreated) { stale = true; return; }
        queued = true;
        BeginInvoke(new Action(() => { queued = false; RebuildView(); }));
    }

    protected override void OnHandleCreated(EventArgs e)
    {
        base.OnHandleCreated(e);
        if (stale) { stale = false; RebuildView(); }
    }

    private void Emit(List<GridEXRow> list, GridEXTable t, List<DataRowView> recs, int gi, int level, string path)
    {
        if (gi >= t.Groups.Count)
        {
            foreach (var r in recs) EmitRecord(list, t, r, level);
            return;
        }
        GridEXGroup g = t.Groups[gi];
        int i = 0;
        while (i < recs.Count)
        {
            object v = GridEXTable.GroupValue(g.Column, g.Column.RawValue(recs[i]), g.Interval);
            int j = i + 1;
            while (j < recs.Count && ValueComparer.Instance.Compare(v, GridEXTable.GroupValue(g.Column, g.Column.RawValue(recs[j]), g.Interval)) == 0) j++;
            string text = GridEXTable.GroupText(g, v);
            var header = new GridEXRow(this, t, RowType.GroupHeader, null, level)
            {
                GroupPath = path + "/" + g.Column.Key + "=" + text,
                GroupText = g.Column.Caption + ": " + text + " (" + (j - i) + (j - i == 1 ? " item)" : " items)")
            };
            header.Expanded = !collapsedGroups.Contains(header.GroupPath);
            list.Add(header);
            if (header.Expanded) Emit(list, t, recs.GetRange(i, j - i), gi + 1, level + 1, header.GroupPath);
            i = j;
        }
    }

    private void EmitRecord(List<GridEXRow> list, GridEXTable t, DataRowView r, int level)
    {
        var row = new GridEXRow(this, t, RowType.Record, r, level) { Expanded = expanded.Contains(r.Row) };
        list.Add(row);
        var h = LoadingRow;
        if (h != null) h(this, new RowLoadEventArgs(row));
        if (!row.Expanded) return;
        foreach (GridEXTable c in t.ChildTables)
        {
            DataView cv;
            try { cv = r.CreateChildView(c.DataMember); } catch (Exception) { continue; }
            list.Add(new GridEXRow(this, c, RowType.TableHeader, null, level + 1) { GroupText = c.Caption ?? c.Key });
            Emit(list, c, c.Order(Filtered(cv, c.RowFilter).Cast<DataRowView>()), 0, level + 1, c.Key + "#" + r.Row.GetHashCode());
        }
    }

    private int GroupBoxHeight => Font.Height + 12;
    private bool GroupBoxShown => groupByBoxVisible && view == JView.TableView;

    private void ApplyHeaderHeight()
    {
        int h = Font.Height + 9;
        ColumnHeadersHeight = GroupBoxShown ? h + GroupBoxHeight : h;
        ColumnHeadersVisible = view == JView.TableView;
    }

    protected override void OnFontChanged(EventArgs e) { base.OnFontChanged(e); ApplyHeaderHeight(); }

    // The columns of table t shown in grid columns 0, 1, ...
    private static List<GridEXColumn> Shown(GridEXTable t) { return t.Columns.VisibleInOrder(); }

    private GridEXColumn ColumnAt(GridEXRow row, int index)
    {
        if (view == JView.CardView || index < 0) return null;
        var cols = Shown(row.Table);
        return index < cols.Count ? cols[index] : null;
    }

    private void FillGrid()
    {
        Rows.Clear();
        Columns.Clear();
        var rootCols = Shown(rootTable);
        if (view == JView.CardView)
        {
            // Card view here is a single grid column in which each row holds one whole record as
            // "caption: value" lines, one card per grid row. Janus GridEX instead draws cards as
            // separate boxes laid out side by side.
            Columns.Add(new DataGridViewTextBoxColumn
            {
                Name = "Card", HeaderText = rootTable.Caption ?? rootTable.Key, SortMode = DataGridViewColumnSortMode.NotSortable,
                AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill, ReadOnly = true
            });
            Columns[0].DefaultCellStyle.WrapMode = DataGridViewTriState.True;
        }
        else
        {
            int n = Math.Max(rootCols.Count, Tables.Max(t => Shown(t).Count));
            for (int i = 0; i < n; i++)
            {
                var c = i < rootCols.Count ? rootCols[i] : null;
                var gc = new DataGridViewTextBoxColumn
                {
                    Name = c != null ? c.Key : "_" + i, HeaderText = c != null ? c.Caption : "", Tag = c,
                    Width = c != null && c.Width > 0 ? c.Width : 100, SortMode = DataGridViewColumnSortMode.Programmatic
                };
                if (c != null)
                {
                    gc.DefaultCellStyle.Alignment = Align(c.TextAlignment);
                    gc.HeaderCell.SortGlyphDirection = c.SortOrder == JSortOrder.Ascending ? System.Windows.Forms.SortOrder.Ascending
                        : c.SortOrder == JSortOrder.Descending ? System.Windows.Forms.SortOrder.Descending : System.Windows.Forms.SortOrder.None;
                }
                Columns.Add(gc);
            }
        }
        if (Columns.Count == 0) return;
        var rows = new DataGridViewRow[shown.Count];
        for (int i = 0; i < shown.Count; i++)
        {
            var dr = new DataGridViewRow();
            dr.CreateCells(this);
            rows[i] = dr;
            FillRow(dr, shown[i]);
        }
        Rows.AddRange(rows);
    }

    private void FillRow(DataGridViewRow dr, GridEXRow row)
    {
        string indent = new string(' ', 3 * row.Level);
        bool expandable = row.RowType == RowType.GroupHeader || (row.RowType == RowType.Record && row.Table.ChildTables.Count > 0);
        // Expandable group headers and parent records are marked only with "+" or "-" text in the
        // row header, and a left click on that header toggles them through OnMouseClick and
        // ToggleExpanded. Janus GridEX draws its own expand and collapse buttons instead.
        dr.HeaderCell.Value = expandable ? (row.Expanded ? "-" : "+") : "";
        dr.ReadOnly = row.RowType != RowType.Record || view == JView.CardView;
        if (row.RowType == RowType.GroupHeader)
        {
            dr.Cells[0].Value = indent + row.GroupText;
            dr.DefaultCellStyle.BackColor = SystemColors.Control;
            dr.DefaultCellStyle.Font = new Font(Font, FontStyle.Bold);
            return;
        }
        var cols = Shown(row.Table);
        if (row.RowType == RowType.Record)
        {
            var st = dr.DefaultCellStyle;
            st.ForeColor = st.BackColor = Color.Empty;
            st.Font = null;
            foreach (var f in row.Table.FormatConditions.Where(f => f.Matches((DataRowView)row.DataRow)))
            {
                if (!f.FormatStyle.ForeColor.IsEmpty) st.ForeColor = f.FormatStyle.ForeColor;
                if (!f.FormatStyle.BackColor.IsEmpty) st.BackColor = f.FormatStyle.BackColor;
                if (f.FormatStyle.FontBold == TriState.True) st.Font = new Font(Font, FontStyle.Bold);
            }
        }
        if (view == JView.CardView)
        {
            var lines = cols.Select(c => c.Caption + ": " + c.DisplayText(row.GetValue(c))).ToList();
            if (lines.Count > 0 && !string.IsNullOrEmpty(CardCaptionPrefix)) lines[0] = CardCaptionPrefix + " " + cols[0].DisplayText(row.GetValue(cols[0]));
            dr.Cells[0].Value = string.Join(Environment.NewLine, lines);
            dr.Height = Math.Max(1, lines.Count) * (Font.Height + 2) + 8;
            return;
        }
        for (int i = 0; i < cols.Count && i < dr.Cells.Count; i++)
        {
            string text = row.RowType == RowType.TableHeader ? cols[i].Caption : cols[i].DisplayText(row.GetValue(cols[i]));
            dr.Cells[i].Value = (i == 0 ? indent : "") + text;
            if (row.Table != rootTable) dr.Cells[i].Style.Alignment = Align(row.RowType == RowType.Record ? cols[i].TextAlignment : TextAlignment.Near);
        }
        if (row.RowType == RowType.TableHeader)
        {
            dr.DefaultCellStyle.BackColor = SystemColors.ControlLight;
            dr.DefaultCellStyle.Font = new Font(Font, FontStyle.Bold);
        }
    }

    private static DataGridViewContentAlignment Align(TextAlignment a)
    {
        return a == TextAlignment.Far ? DataGridViewContentAlignment.MiddleRight
            : a == TextAlignment.Center ? DataGridViewContentAlignment.MiddleCenter : DataGridViewContentAlignment.MiddleLeft;
    }

    internal void RefreshRow(GridEXRow row)
    {
        if (rebuilding || row.RowIndex < 0 || row.RowIndex >= shown.Count || shown[row.RowIndex] != row || row.RowIndex >= Rows.Count) return;
        FillRow(Rows[row.RowIndex], row);
    }

    internal int MeasureColumn(GridEXColumn col)
    {
        int w = TextRenderer.MeasureText(col.Caption, Font).Width;
        foreach (var r in shown.Where(x => x.RowType == RowType.Record && x.Table == col.Table))
            w = Math.Max(w, TextRenderer.MeasureText(col.DisplayText(r.GetValue(col)), Font).Width + 3 * r.Level * 4);
        return w + 16;
    }

    protected override void OnRowPostPaint(DataGridViewRowPostPaintEventArgs e)
    {
        base.OnRowPostPaint(e);
        if (e.RowIndex < 0 || e.RowIndex >= shown.Count || shown[e.RowIndex].RowType != RowType.GroupHeader) return;
        var b = e.RowBounds;
        var r = new Rectangle(RowHeadersVisible ? RowHeadersWidth : 0, b.Top, Math.Max(0, b.Width - (RowHeadersVisible ? RowHeadersWidth : 0)), b.Height - 1);
        bool sel = Rows[e.RowIndex].Selected;
        e.Graphics.FillRectangle(sel ? SystemBrushes.Highlight : SystemBrushes.Control, r);
        using (var f = new Font(Font, FontStyle.Bold))
            TextRenderer.DrawText(e.Graphics, (string)Rows[e.RowIndex].Cells[0].Value, f, r,
                sel ? SystemColors.HighlightText : SystemColors.ControlText, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
    }

    protected override void OnCellPainting(DataGridViewCellPaintingEventArgs e)
    {
        base.OnCellPainting(e);
        if (e.Handled || e.ColumnIndex < 0) return;
        if (e.RowIndex == -1) { PaintHeader(e); return; }
        if (e.RowIndex >= shown.Count) return;
        var row = shown[e.RowIndex];
        var col = ColumnAt(row, e.ColumnIndex);
        if (row.RowType != RowType.Record || col == null) return;
        Image img = col.DisplayImage(row.GetValue(col));
        if (img == null) return;
        bool sel = (e.State & DataGridViewElementStates.Selected) != 0;
        var b = e.CellBounds;
        Color back = sel ? e.CellStyle.SelectionBackColor : e.CellStyle.BackColor;
        using (var br = new SolidBrush(back.IsEmpty ? (sel ? SystemColors.Highlight : SystemColors.Window) : back))
            e.Graphics.FillRectangle(br, b);
        e.Paint(b, DataGridViewPaintParts.Border);
        int h = Math.Min(img.Height, b.Height - 2);
        e.Graphics.DrawImage(img, b.Left + 2, b.Top + (b.Height - h) / 2, img.Width * h / Math.Max(1, img.Height), h);
        if (col.ColumnType == ColumnType.ImageAndText)
            TextRenderer.DrawText(e.Graphics, Convert.ToString(e.FormattedValue), e.CellStyle.Font,
                new Rectangle(b.Left + img.Width + 4, b.Top, Math.Max(0, b.Width - img.Width - 4), b.Height),
                sel ? (e.CellStyle.SelectionForeColor.IsEmpty ? SystemColors.HighlightText : e.CellStyle.SelectionForeColor) : e.CellStyle.ForeColor,
                TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
        e.Handled = true;
    }

    // Header text goes below the group-by box, with an arrow for the sort direction.
    private void PaintHeader(DataGridViewCellPaintingEventArgs e)
    {
        e.PaintBackground(e.CellBounds, false);
        var c = Columns[e.ColumnIndex].Tag as GridEXColumn;
        int top = GroupBoxShown ? GroupBoxHeight : 0;
        var r = new Rectangle(e.CellBounds.X + 2, e.CellBounds.Y + top, Math.Max(0, e.CellBounds.Width - 4), e.CellBounds.Height - top);
        string glyph = c == null || c.SortOrder == JSortOrder.None ? "" : c.SortOrder == JSortOrder.Ascending ? " \u25B2" : " \u25BC";
        using (var f = HeaderFormatStyle.FontBold == TriState.True ? new Font(Font, FontStyle.Bold) : new Font(Font, FontStyle.Regular))
            TextRenderer.DrawText(e.Graphics, Columns[e.ColumnIndex].HeaderText + glyph, f, r, SystemColors.ControlText,
                TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
        e.Handled = true;
    }

    protected override void OnPaint(PaintEventArgs e)
    {
        base.OnPaint(e);
        if (!GroupBoxShown) return;
        var r = new Rectangle(0, 0, ClientSize.Width, GroupBoxHeight);
        using (var b = new SolidBrush(GroupByBoxFormatStyle.BackColor.IsEmpty ? SystemColors.ControlDark : GroupByBoxFormatStyle.BackColor))
            e.Graphics.FillRectangle(b, r);
        TextRenderer.DrawText(e.Graphics, GroupBoxText(), Font, new Rectangle(6, 0, r.Width - 6, r.Height), SystemColors.ControlLightLight,
            TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
    }

    private string GroupBoxText()
    {
        if (rootTable.Groups.Count == 0) return "Drag a column header here to group by that column.";
        return "Grouped by: " + string.Join("  >  ", rootTable.Groups.Select(g => g.Column.Caption + (g.SortOrder == JSortOrder.Descending ? " (desc)" : "")));
    }

    public GridArea HitTest() { Point p = PointToClient(MousePosition); return HitTest(p.X, p.Y); }

    public new GridArea HitTest(int x, int y)
    {
        if (GroupBoxShown && y >= 0 && y < GroupBoxHeight)
            return rootTable.Groups.Count == 0 && x < 6 + TextRenderer.MeasureText(GroupBoxText(), Font).Width ? GridArea.GroupByBoxInfoText : GridArea.GroupByBox;
        var h = base.HitTest(x, y);
        switch (h.Type)
        {
            case DataGridViewHitTestType.ColumnHeader: return GridArea.ColumnHeader;
            case DataGridViewHitTestType.RowHeader: return GridArea.RecordSelector;
            case DataGridViewHitTestType.Cell:
                return h.RowIndex < shown.Count && shown[h.RowIndex].RowType == RowType.Record ? GridArea.Cell : GridArea.Row;
            default: return GridArea.Nowhere;
        }
    }

    public GridEXColumn ColumnFromPoint(int x, int y)
    {
        if (GroupBoxShown && y < GroupBoxHeight) return null;
        var h = base.HitTest(x, y);
        if (h.ColumnIndex < 0) return null;
        if (h.Type == DataGridViewHitTestType.ColumnHeader) return Columns[h.ColumnIndex].Tag as GridEXColumn;
        return h.Type == DataGridViewHitTestType.Cell && h.RowIndex < shown.Count ? ColumnAt(shown[h.RowIndex], h.ColumnIndex) : null;
    }

    protected override void OnColumnHeaderMouseClick(DataGridViewCellMouseEventArgs e)
    {
        base.OnColumnHeaderMouseClick(e);
        var c = e.Button == MouseButtons.Left && e.ColumnIndex >= 0 ? Columns[e.ColumnIndex].Tag as GridEXColumn : null;
        if (c == null || e.Y < (GroupBoxShown ? GroupBoxHeight : 0)) return;
        if (c.Group != null) c.Group.SortOrder = c.Group.SortOrder == JSortOrder.Ascending ? JSortOrder.Descending : JSortOrder.Ascending;
        else if (c.SortKey != null) c.SortKey.SortOrder = c.SortKey.SortOrder == JSortOrder.Ascending ? JSortOrder.Descending : JSortOrder.Ascending;
        else { rootTable.SortKeys.Clear(); rootTable.SortKeys.Add(new GridEXSortKey(c, JSortOrder.Ascending)); }
    }

    protected override void OnMouseClick(MouseEventArgs e)
    {
        base.OnMouseClick(e);
        var h = base.HitTest(e.X, e.Y);
        if (e.Button == MouseButtons.Left && h.Type == DataGridViewHitTestType.RowHeader && h.RowIndex >= 0 && h.RowIndex < shown.Count)
            ToggleExpanded(shown[h.RowIndex]);
    }

    // Expands or collapses a group row or a record of a table with child tables.
    internal void ToggleExpanded(GridEXRow row)
    {
        if (row.RowType == RowType.GroupHeader)
        {
            if (!collapsedGroups.Remove(row.GroupPath)) collapsedGroups.Add(row.GroupPath);
        }
        else if (row.RowType == RowType.Record && row.Table.ChildTables.Count > 0)
        {
            var dr = ((DataRowView)row.DataRow).Row;
            if (!expanded.Remove(dr)) expanded.Add(dr);
        }
        else return;
        RebuildView();
    }

    protected override void OnCellEndEdit(DataGridViewCellEventArgs e)
    {
        base.OnCellEndEdit(e);
        if (rebuilding || e.RowIndex < 0 || e.RowIndex >= shown.Count) return;
        var row = shown[e.RowIndex];
        var col = ColumnAt(row, e.ColumnIndex);
        if (row.RowType != RowType.Record || col == null) return;
        string text = Convert.ToString(Rows[e.RowIndex].Cells[e.ColumnIndex].Value).TrimStart();
        if (text == col.DisplayText(row.GetValue(col))) return;
        try { row.SetValue(col, col.ParseText(text)); }
        catch (Exception) { RefreshRow(row); }
    }

    protected override void OnColumnWidthChanged(DataGridViewColumnEventArgs e)
    {
        base.OnColumnWidthChanged(e);
        var c = e.Column.Tag as GridEXColumn;
        if (!rebuilding && c != null) c.Width = e.Column.Width;
    }

    protected override void OnSelectionChanged(EventArgs e)
    {
        base.OnSelectionChanged(e);
        if (!rebuilding) OnGridSelectionChanged();
    }

    private void OnGridSelectionChanged()
    {
        var h = SelectionChanged;
        if (h != null) h(this, EventArgs.Empty);
    }

    public bool IsFieldChooserVisible => fieldChooser != null && fieldChooser.Visible;

    public void HideFieldChooser()
    {
        if (fieldChooser != null) fieldChooser.Close();
    }

    // A small window listing the root table's hidden columns; double-click one to show it again.
    public void ShowFieldChooser(Form owner)
    {
        if (IsFieldChooserVisible) return;
        var list = new ListBox { Dock = DockStyle.Fill, IntegralHeight = false };
        var form = new Form
        {
            Text = "Field Chooser", FormBorderStyle = FormBorderStyle.SizableToolWindow, ShowInTaskbar = false,
            Size = new Size(180, 240), StartPosition = FormStartPosition.Manual, Owner = owner
        };
        Action fill = () =>
        {
            list.Items.Clear();
            foreach (var c in rootTable.Columns.InOrder().Where(c => !c.Visible)) list.Items.Add(c.Caption);
        };
        list.DoubleClick += (s, e) =>
        {
            var c = rootTable.Columns.InOrder().Where(x => !x.Visible).ElementAtOrDefault(list.SelectedIndex);
            if (c != null) { c.Visible = true; fill(); }
        };
        fill();
        form.Controls.Add(list);
        form.FormClosed += (s, e) => { if (fieldChooser == form) fieldChooser = null; };
        Point p = PointToScreen(Point.Empty);
        form.Location = new Point(p.X + Math.Max(0, Width - form.Width - 20), p.Y + 20);
        fieldChooser = form;
        form.Show();
    }
}
