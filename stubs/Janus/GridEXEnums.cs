// Stand-in for the Janus.Windows.GridEX enums and event args (AlphaMode ... WashMode, RowLoadEventArgs);
// it is not them.
using System;

namespace Janus.Windows.GridEX
{
    public enum AlphaMode { Opaque, Colors, VisualStyle }
    public enum BorderStyle { None, Flat, Sunken, RaisedLight3D }
    public enum ButtonAppearance { Regular, Flat, Popup }
    public enum CardViewGridlines { None, Horizontal, Vertical, Both }
    public enum CellLayoutMode { UseColumnSets, FixedCells }
    public enum CellToolTip { NoToolTip, Show, TruncatedText }
    public enum ConditionOperator { Equal, NotEqual, GreaterThan, LessThan, Contains, BeginsWith }
    public enum ColumnType { Text, CheckBox, Image, ImageAndText }
    public enum EditType { NoEdit, TextBox, Combo, DropDownList, CustomValueList, DropDown }
    public enum FocusStyle { None, Dotted, Solid }
    public enum GridArea { Nowhere, Cell, ColumnHeader, GroupByBox, GroupByBoxInfoText, RecordSelector, Row }
    public enum GridLines { None, Horizontal, Vertical, Both }
    public enum GroupMode { Collapsed, Expanded, Disabled }
    public enum GroupTotals { Never, Auto, Always }
    public enum GroupInterval { Value, Text, Day, Month, Year }
    public enum HideSelection { Highlight, WhenFocusLost }
    public enum InheritableBoolean { Default, True, False }
    /// <summary>
    /// Only record, group-header and table-header rows exist here; Janus's RowType also has other
    /// kinds, such as group-footer and new-record rows.
    /// </summary>
    public enum RowType { Record, GroupHeader, TableHeader }
    public enum SelectionMode { SingleSelection, MultipleSelection }
    public enum SortOrder { None, Ascending, Descending }
    public enum TextAlignment { Empty, Near, Center, Far }
    public enum TotalRowPosition { BottomFixed, BottomScrollable }
    public enum TriState { Empty, True, False }
    public enum View { TableView, CardView }
    public enum VisualStyle { Standard, Office2003, Office2007 }
    public enum WashMode { None, Constant }

    public class RowLoadEventArgs : EventArgs
    {
        public RowLoadEventArgs(GridEXRow row) { Row = row; }
        public GridEXRow Row { get; private set; }
    }
}
