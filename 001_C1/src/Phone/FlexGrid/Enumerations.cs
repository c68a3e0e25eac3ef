using System;
using System.Windows.Controls;
using System.Windows;
using System.Windows.Input;
using C1.Util;
using System.Windows.Controls.Primitives;
using System.ComponentModel;
using System.Windows.Media.Animation;
using System.Windows.Markup;
using System.Linq.Expressions;
using System.Windows.Threading;
using C1.Phone;

namespace C1.Phone.FlexGrid
{
    /// <summary>
    /// Aggregate functions the grid can compute over a group of values. Std and Var are sample
    /// statistics, while StdPop and VarPop are population statistics.
    /// </summary>
    public enum Aggregate
    {
        /// <summary>
        /// No aggregate type.
        /// </summary>
        None,
        /// <summary>
        /// Sum aggregate data type.
        /// </summary>
        Sum,
        /// <summary>
        /// Count aggregate data type.
        /// </summary>
        Count,
        /// <summary>
        /// Average aggregate data type.
        /// </summary>
        Average,
        /// <summary>
        /// Maximum aggregate data type.
        /// </summary>
        Maximum,
        /// <summary>
        /// Minimum aggregate data type.
        /// </summary>
        Minimum,
        /// <summary>
        /// Range aggregate data type.
        /// </summary>
        Range,
        /// <summary>
        /// Standard Deviation aggregate data type.
        /// </summary>
        Std,
        /// <summary>
        /// Variance aggregate data type.
        /// </summary>
        Var,
        /// <summary>
        /// Population Standard Deviation aggregate data type.
        /// </summary>
        StdPop,
        /// <summary>
        /// Population Variance aggregate data type.
        /// </summary>
        VarPop
    }
    /// <summary>
    /// Specifies the permitted direction for dragging columns and rows.
    /// </summary>
    public enum AllowDragging
    {
        /// <summary>
        /// Users cannot drag columns or rows.
        /// </summary>
        None,
        /// <summary>
        /// Users can drag columns.
        /// </summary>
        Columns,
        /// <summary>
        /// Users can drag rows.
        /// </summary>
        Rows,
        /// <summary>
        /// Users can drag both columns and rows.
        /// </summary>
        Both
    }
    /// <summary>
    /// Specifies which parts of the grid may have their cells merged.
    /// </summary>
    [Flags]
    public enum AllowMerging
    {
        /// <summary>
        /// Merging is not allowed.
        /// </summary>
        None = 0,
        /// <summary>
        /// Cell merging is allowed.
        /// </summary>
        Cells = 0x0001,
        /// <summary>
        /// Column header merging is allowed.
        /// </summary>
        ColumnHeaders = 0x0002,
        /// <summary>
        /// Row header merging is allowed.
        /// </summary>
        RowHeaders = 0x0004,
        /// <summary>
        /// All headers can be merged.
        /// </summary>
        AllHeaders = ColumnHeaders | RowHeaders,
        /// <summary>
        /// All the grid can be merged.
        /// </summary>
        All = AllHeaders | Cells
    }
    /// <summary>
    /// Specifies whether to allow users to resize cells by dragging borders.
    /// </summary>
    public enum AllowResizing
    {
        /// <summary>
        /// Users cannot resize any cells.
        /// </summary>
        None,
        /// <summary>
        /// Users can resize columns.
        /// </summary>
        Columns,
        /// <summary>
        /// Users can resize rows.
        /// </summary>
        Rows,
        /// <summary>
        /// Users can resize columns and rows.
        /// </summary>
        Both
    }
    /// <summary>
    /// Identifies which grid panel a cell belongs to. Unbound storage converts values to the column
    /// type only for Cell in both rows and columns.
    /// </summary>
    public enum CellType
    {
        /// <summary>
        /// No cell type
        /// </summary>
        None,
        /// <summary>
        /// Normal cell type.
        /// </summary>
        Cell,
        /// <summary>
        /// Column header type.
        /// </summary>
        ColumnHeader,
        /// <summary>
        /// Row header type.
        /// </summary>
        RowHeader,
        /// <summary>
        /// Top left type.
        /// </summary>
        TopLeft,
        /// <summary>
        /// Bottom right cell type.
        /// </summary>
        BottomRight,
        /// <summary>
        /// Column footer cell type.
        /// </summary>
        ColumnFooter,
        /// <summary>
        /// Bottom left cell type.
        /// </summary>
        BottomLeft
    }
    /// <summary>
    /// Specifies whether the header text is included in the clipboard.
    /// </summary>
    [Flags]
    public enum ClipboardCopyMode
    {
        /// <summary>
        /// No copy mode.
        /// </summary>
        None = 0x0000,
        /// <summary>
        /// The headers are all excluded.
        /// </summary>
        ExcludeHeader = 0x0001,
        /// <summary>
        /// All headers are included.
        /// </summary>
        IncludeAllHeaders = 0x0006,
        /// <summary>
        /// Column headers are included.
        /// </summary>
        IncludeColumnHeaders = 0x0002,
        /// <summary>
        /// Row headers are included.
        /// </summary>
        IncludeRowHeaders = 0x0004
    }
     /// <summary>
    /// Determines if the grid delays layout updates when the user scrolls.
    /// </summary>
    [Flags]
    public enum DeferScrolling
    {
        /// <summary>
        /// All scrolling occurs in real time.
        /// </summary>
        None,
        /// <summary>
        /// Defers layout updates in the vertical direction.
        /// </summary>
        DeferVertical,
        /// <summary>
        /// Defers layout updates in the horizontal direction.
        /// </summary>
        DeferHorizontal,
        /// <summary>
        /// Defers layout updates in both the vertical and horizontal directions.
        /// </summary>
        DeferBoth
    }

    /// <summary>
    /// Specifies the format in which to save the grid.
    /// </summary>
    public enum FileFormat
    {
        /// <summary>
        /// Format the data as columns separated by commas and variable-width
        /// rows separated by newlines. 
        /// </summary>
        Csv,
        /// <summary>
        /// Format the data as columns separated by tab characters and newlines.
        /// </summary>
        Text,
        /// <summary>
        /// Format the data as cells in an HTML table.
        /// </summary>
        Html
    }
    /// <summary>
    /// Implicit values 0 through 3 mean All equals Horizontal | Vertical.
    /// </summary>
    [Flags]
    public enum GridLinesVisibility
    {
        /// <summary>
        /// No visibility
        /// </summary>
        None,
        /// <summary>
        /// Horizontal visibility
        /// </summary>
        Horizontal,
        /// <summary>
        /// Vertical visibility
        /// </summary>
        Vertical,
        /// <summary>
        /// All visibilities.
        /// </summary>
        All
    }
    /// <summary>
    /// Specifies where the outline tree bullets are positioned.
    /// </summary>
    public enum GroupRowPosition
    {
        /// <summary>
        /// Group rows are placed above the items they summarize.
        /// </summary>
        AboveData,
        /// <summary>
        /// Group rows are placed below the items they summarize.
        /// </summary>
        BelowData,
        /// <summary>
        /// Group rows and outline tree are not displayed.
        /// </summary>
        None
    }
    /// <summary>
    /// Specifies which headers are visible.
    /// </summary>
    [Flags]
    public enum HeadersVisibility
    {
        /// <summary>
        /// No visibility
        /// </summary>
        None,
        /// <summary>
        /// Column visibility
        /// </summary>
        Column,
        /// <summary>
        /// Row visibility
        /// </summary>
        Row,
        /// <summary>
        /// All visibility
        /// </summary>
        All
    }

    /// <summary>
    /// Holds flags that describe row and column behavior. 
    /// </summary>
    [Flags]
    enum RowColFlags : ushort
    {
        /// <summary>
        /// Per-row and per-column bits packed into a ushort. A row and a column both read their
        /// behavior from these bits.
        /// </summary>
        Visible = 0x0001,
        AllowResizing = 0x0002,
        AllowDragging = 0x0004,
        AllowMerging = 0x0008,
        AllowSorting = 0x0010,
        Collapsed = 0x0020,
        /// <summary>
        /// Kept separate from Collapsed so a row hidden by a collapsed ancestor keeps its own
        /// collapsed state.
        /// </summary>
        ParentCollapsed = 0x0040,
        Selected = 0x0080,
        ReadOnly = 0x0100,

        /// <summary>
        /// New rows are visible and can be resized and dragged. Merging, sorting and read-only are
        /// off.
        /// </summary>
        RowDefault = Visible | AllowResizing | AllowDragging,                       // default row settings
        /// <summary>
        /// Columns differ from rows only by also allowing sorting.
        /// </summary>
        ColumnDefault = Visible | AllowResizing | AllowDragging | AllowSorting  // default column settings
    }
    /// <summary>
    /// Specifies the options to include when saving the grid to files or the clipboard.
    /// </summary>
    [Flags]
    public enum SaveOptions
    {
        /// <summary>
        /// Not save.
        /// </summary>
        None = 0x0000,
        /// <summary>
        /// Save ColumnHeaders.
        /// </summary>
        SaveColumnHeaders = 0x0001,
        /// <summary>
        /// Save ColumnFooters
        /// </summary>
        SaveColumnFooters = 0x0002,
        /// <summary>
        /// Save RowHeaders
        /// </summary>
        SaveRowHeaders = 0x0004,
        /// <summary>
        /// Save Header.
        /// </summary>
        SaveHeaders = SaveColumnHeaders | SaveColumnFooters | SaveRowHeaders,
        /// <summary>
        /// Save VisibleRows
        /// </summary>
        VisibleRows = 0x0008,
        /// <summary>
        /// Save VisibleColumns.
        /// </summary>
        VisibleColumns = 0x0010,
        /// <summary>
        /// Save VisibleOnly.
        /// </summary>
        VisibleOnly = VisibleRows | VisibleColumns,
        /// <summary>
        /// Save Formatted
        /// </summary>
        Formatted = 0x0020
    }
    // move selection
    enum SelMove
    {
        /// <summary>
        /// No move.
        /// </summary>
        None,
        /// <summary>
        /// Move next.
        /// </summary>
        Next,
        /// <summary>
        /// Move previous.
        /// </summary>
        Previous,
        /// <summary>
        /// Move next page.
        /// </summary>
        NextPage,
        /// <summary>
        /// Move previous page.
        /// </summary>
        PreviousPage,
        /// <summary>
        /// Move home.
        /// </summary>
        Home,
        /// <summary>
        /// Move end.
        /// </summary>
        End,
        /// <summary>
        /// Move next cell.
        /// </summary>
        NextCell,
        /// <summary>
        /// Move previous cell.
        /// </summary>
        PreviousCell
    }
    /// <summary>
    /// Specifies how a row or cell should be colored.
    /// </summary>
    public enum SelectedState
    {
        /// <summary>
        /// No selection.
        /// </summary>
        None,
        /// <summary>
        /// Row or cell is selected.
        /// </summary>
        Selected,
        /// <summary>
        /// Row or cell has focus.
        /// </summary>
        Cursor
    }
    /// <summary>
    /// Specifies which items get highlighted when the user selects cells.
    /// </summary>
    public enum SelectionMode
    {
        /// <summary>
        /// Select cells.
        /// </summary>
        Cell,
            /// <summary>
            /// Selected cell range.
            /// </summary>
        CellRange,
            /// <summary>
            /// Select row.
            /// </summary>
        Row,
            /// <summary>
            /// Select row range.
            /// </summary>
        RowRange,
            /// <summary>
            /// Select listbox item.
            /// </summary>
        ListBox 
    }
}
