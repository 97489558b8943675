// Stand-in for the accessibility tree of Janus.Windows.GridEX.GridEX; it is not it. Grid (Window) >
// table > column headers and rows ("Row" + row index) > expand button and cells (named by column
// caption, value readable and writable) > drop-down button, which opens the cell's list in the grid.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using R = System.Windows.Forms.AccessibleRole;

namespace Janus.Windows.GridEX
{
    public partial class GridEX
    {
        private DropDownList cellDropDown;
        private GridPart dropDownCell;

        protected override AccessibleObject CreateAccessibilityInstance() => new GridAccessible(this);

        private GridEXColumn ShownColumn(GridEXRow row, int index)
        {
            var cols = row.Table.Columns.VisibleInOrder();
            return index >= 0 && index < cols.Count && index < Columns.Count ? cols[index] : null;
        }

        private sealed class GridAccessible : ControlAccessibleObject
        {
            private readonly GridEX grid;
            public GridAccessible(GridEX grid) : base(grid) { this.grid = grid; }
            public override R Role => R.Window;
            public override string Name => grid.Name;
            public override int GetChildCount() => 1;
            public override AccessibleObject GetChild(int index) => index == 0 ? new GridPart(grid, R.Table, -1, -1) : null;
            // The current cell: where keys go, and the parent the editing control reports.
            public override AccessibleObject GetFocused() => grid.CurrentCell == null ? null : new GridPart(grid, R.Cell, grid.CurrentCell.RowIndex, grid.CurrentCell.ColumnIndex);
            // A point on no header or row of the table is the grid's own.
            public override AccessibleObject HitTest(int x, int y) => GetChild(0).HitTest(x, y) ?? this;
        }

        private sealed class GridPart : AccessibleObject
        {
            private readonly GridEX grid;
            private readonly R role;
            private readonly int row, col;

            public GridPart(GridEX grid, R role, int row, int col) { this.grid = grid; this.role = role; this.row = row; this.col = col; }

            private GridEXRow Row => row >= 0 && row < grid.shown.Count ? grid.shown[row] : null;
            private GridEXColumn Column => Row == null ? null : grid.ShownColumn(Row, col);
            private int Headers => grid.ColumnHeadersVisible ? grid.Columns.Count : 0;
            private bool Expandable => Row != null && (Row.RowType == RowType.GroupHeader || Row.RowType == RowType.Record && Row.Table.ChildTables.Count > 0);
            private bool IsCurrent => grid.CurrentCell != null && grid.CurrentCell.RowIndex == row && grid.CurrentCell.ColumnIndex == col;

            public override R Role => role;

            public override string Name =>
                role == R.Table ? grid.RootTable.Caption ?? grid.RootTable.Key ?? "Table"
                : role == R.ColumnHeader ? grid.Columns[col].HeaderText
                : role == R.Row ? "Row" + row
                : role == R.PushButton ? "ExpandButton"
                : role == R.Cell ? Column?.Caption : "DropDownButton";

            public override string Value
            {
                get
                {
                    if (role != R.Cell || Column == null) return null;
                    return grid.IsCurrentCellInEditMode && IsCurrent ? grid.EditingControl.Text : Row.Cells[Column.Key].Text;
                }
                set
                {
                    if (role != R.Cell || Column == null || Row.RowType != RowType.Record) return;
                    Row.Cells[Column.Key].Value = Column.ParseText(value);
                    grid.Refetch();
                }
            }

            public override AccessibleObject Parent =>
                role == R.Table ? grid.AccessibilityObject
                : role == R.ColumnHeader || role == R.Row ? new GridPart(grid, R.Table, -1, -1)
                : role == R.ButtonDropDown ? new GridPart(grid, R.Cell, row, col) : (AccessibleObject)new GridPart(grid, R.Row, row, -1);

            public override int GetChildCount()
            {
                if (role == R.Table) return Headers + grid.shown.Count;
                if (role == R.Row) return (Expandable ? 1 : 0) + (Row.RowType == RowType.GroupHeader ? 0 : Math.Min(Row.Table.Columns.VisibleInOrder().Count, grid.Columns.Count));
                return role == R.Cell && Column != null && Column.HasValueList && Row.RowType == RowType.Record ? 1 : 0;
            }

            public override AccessibleObject GetChild(int index)
            {
                if (index < 0 || index >= GetChildCount()) return null;
                if (role == R.Table) return index < Headers ? new GridPart(grid, R.ColumnHeader, -1, index) : new GridPart(grid, R.Row, index - Headers, -1);
                if (role == R.Row) return Expandable && index-- == 0 ? new GridPart(grid, R.PushButton, row, -1) : new GridPart(grid, R.Cell, row, index);
                return new GridPart(grid, R.ButtonDropDown, row, col);
            }

            public override AccessibleStates State =>
                role != R.Cell ? AccessibleStates.None : AccessibleStates.Focusable | AccessibleStates.Selectable
                    | (IsCurrent ? AccessibleStates.Selected | (grid.Focused ? AccessibleStates.Focused : 0) : 0);

            public override Rectangle Bounds
            {
                get
                {
                    var r = role == R.Table ? grid.ClientRectangle : role == R.Row ? grid.GetRowDisplayRectangle(row, false)
                        : grid.GetCellDisplayRectangle(role == R.PushButton ? -1 : col, role == R.ColumnHeader ? -1 : row, false);
                    return grid.RectangleToScreen(role == R.ButtonDropDown ? new Rectangle(r.Right - 16, r.Top, 16, r.Height) : r);
                }
            }

            // The deepest part whose bounds hold the point, as MSAA's hit test answers; the table holds no point of its own.
            public override AccessibleObject HitTest(int x, int y)
            {
                if (!Bounds.Contains(x, y)) return null;
                for (int i = 0, n = GetChildCount(); i < n; i++)
                    if (GetChild(i).HitTest(x, y) is AccessibleObject hit) return hit;
                return role == R.Table ? null : this;
            }

            // Selecting a row or cell makes it current, which scrolls it into view.
            public override void Select(AccessibleSelection flags)
            {
                if ((role == R.Row || role == R.Cell) && row < grid.Rows.Count && grid.Columns.Count > 0)
                    grid.CurrentCell = grid.Rows[row].Cells[Math.Max(0, col)];
            }

            // A cell opens its editor, an expand button toggles its row, a drop-down button opens the list.
            public override void DoDefaultAction()
            {
                if (role == R.PushButton) grid.ToggleExpanded(Row);
                else if (role == R.ButtonDropDown)
                {
                    var cell = grid.dropDownCell = (GridPart)Parent;
                    if (grid.cellDropDown == null) grid.cellDropDown = new DropDownList(() => grid.dropDownCell, t => grid.dropDownCell.Value = t);
                    grid.cellDropDown.Open(grid, cell.Bounds, cell.Column.ValueList.Items.Select(i => i.Text), cell.Value);
                }
                else if (role == R.Cell)
                {
                    Select(AccessibleSelection.TakeFocus);
                    grid.Focus();
                    grid.BeginEdit(true);
                }
            }

            public override bool Equals(object obj) => obj is GridPart o && o.grid == grid && o.role == role && o.row == row && o.col == col;
            public override int GetHashCode() => grid.GetHashCode() ^ (int)role ^ (row << 8) ^ (col << 20);
        }
    }
}
