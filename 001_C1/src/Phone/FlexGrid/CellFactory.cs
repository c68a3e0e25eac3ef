using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Shapes;
using System.Reflection;
using System.Windows.Data;
using C1.Util;
using System.Windows.Media.Imaging;
using System.ComponentModel;
using System.Windows.Controls.Primitives;
using System.Windows.Threading;

namespace C1.Phone.FlexGrid
{
    /// <summary>
    /// Builds the visual element for each grid cell as a Border, using the Border's brush and
    /// thickness for grid lines and its child for content. Derived classes override the virtual
    /// members to change how cells look or edit; the private helpers are shared by both paths.
    /// </summary>
    public class CellFactory : ICellFactory
    {
        #region ** virtual methods

        /// <summary>
        /// Creates a new element to show in a grid panel cell.
        /// </summary>
        /// <param name="grid">Grid that owns this cell.</param>
        /// <param name="cellType">Type of cell to create.</param>
        /// <param name="range">Range of cell to create.</param>
        /// <returns>An element to show in a grid panel cell.</returns>
        public virtual FrameworkElement CreateCell(C1FlexGrid grid, CellType cellType, CellRange range)
        {
            // create border to show grid lines
            var bdr = CreateCellBorder(grid, cellType, range);
            // An invalid range still gets a border so the panel has an element to place, but there
            // is no row or column to read content or styles from.
            if (!range.IsValid)
            {
                return bdr;
            }

            // small optimization...
            switch (cellType)
            {
                // Each cell type fills the border through its own virtual method, so a derived
                // class can override one panel without touching the others. BottomRight and any
                // unlisted type get only the border.
                case CellType.Cell:
                    CreateCellContent(grid, bdr, range);
                    break;
                case CellType.ColumnHeader:
                    CreateColumnHeaderContent(grid, bdr, range);
                    break;
                case CellType.ColumnFooter:
                    CreateColumnFooterContent(grid, bdr, range);
                    break;
                case CellType.RowHeader:
                    CreateRowHeaderContent(grid, bdr, range);
                    break;
                case CellType.TopLeft:
                    CreateTopLeftContent(grid, bdr, range);
                    break;
                case CellType.BottomLeft:
                    CreateBottomLeftContent(grid, bdr, range);
                    break;
            }

            // customize
            ApplyCellStyles(grid, cellType, range, bdr);

            // done
            return bdr;
        }

        /// <summary>
        /// Creates a new element to edit a grid panel cell.
        /// </summary>
        /// <param name="grid">Grid that owns this cell.</param>
        /// <param name="cellType">Type of cell to create.</param>
        /// <param name="range">Range of cell for which to create the editor.</param>
        /// <returns>An element to edit a grid panel cell.</returns>
        public virtual FrameworkElement CreateCellEditor(C1FlexGrid grid, CellType cellType, CellRange range)
        {
            // create border to show grid lines
            var bdr = CreateCellBorder(grid, cellType, range);

            // apply editing background
            if (grid.EditorBackground != null)
            {
                bdr.Background = grid.EditorBackground;
            }

            // validate range
            if (!grid.IsRangeValid(range))
            {
                return bdr;
            }

            // creata appropriate control
            // Content is created before styles are applied, so CellStyle.Apply sees the editor
            // control as the border child.
            CreateCellContentEditor(grid, bdr, range);

            // apply properties defined in grid
            ApplyCellStyles(grid, cellType, range, bdr);

            // add expand/collapse icons to group rows
            var gr = grid.Rows[range.Row] as GroupRow;
            // The tree glyph is added only in the first visible column. Editing a group cell would
            // otherwise lose the expand/collapse arrow that CreateCell shows there.
            if (gr != null && range.Column <= grid.Columns.FirstVisibleIndex)
            {
                var foreground = grid.Foreground;
                var icon = GetGlyphTree(gr, gr.IsCollapsed, foreground);
                var child = bdr.Child;
                // SetBorderContent replaces bdr.Child, so the editor taken in the line above must
                // be passed back in as the second element or it would be dropped.
                SetBorderContent(bdr, icon, child, 0);
            }

            // done
            return bdr;
        }
        /// <summary>
        /// Applies predefined styles to the cell bacground and the cell content.
        /// </summary>
        /// <param name="grid">Grid that owns this cell.</param>
        /// <param name="cellType">Type of cell to create.</param>
        /// <param name="range">Range of cell to create.</param>
        /// <param name="bdr">Element created by the CreateCell method.</param>
        /// <remarks>
        /// This method allows derived classes to apply customized styles to the 
        /// element created by the <see cref="CreateCell"/> method.
        /// </remarks>
        public virtual void ApplyCellStyles(C1FlexGrid grid, CellType cellType, CellRange range, Border bdr)
        {
            // cancel horizontal alignment for group cells
            if (cellType == CellType.Cell &&
                grid.Rows[range.Row] is GroupRow &&
                range.Column == 0)
            {
                // Only the column-0 cell of a group row is left-aligned. Other group cells keep
                // their alignment, and a child that is not a FrameworkElement is left as is.
                var fe = bdr.Child as FrameworkElement;
                if (fe != null)
                {
                    fe.HorizontalAlignment = HorizontalAlignment.Left;
                }
            }
        }
        /// <summary>
        /// Disposes of a cell.
        /// </summary>
        /// <param name="cellType">Type of cell being disposed.</param>
        /// <param name="cell">Cell to dispose.</param>
        public virtual void DisposeCell(C1FlexGrid grid, CellType cellType, FrameworkElement cell)
        {
            // Only Border cells can carry the tap handler attached in CreateCellContent, so other
            // element types need no cleanup.
            var border = cell as Border;

            if (border != null)
            {
                // The listener is read with GetValue rather than GetGestureListener, so disposing
                // a cell does not create a listener it never had. Unhooking the Tap handler keeps
                // recycled cells from firing it twice.
                var gestureListener = (C1GestureListener)border.GetValue(C1GestureService.GestureListenerProperty);

                // remove handler from FlexGrid cell checkboxes
                if (gestureListener != null)
                    gestureListener.Tap -= gestureListener_Tap;
            }
        }

        /// <summary>
        /// Creates a <see cref="Border"/> to represent a cell,
        /// setting background, foreground, and border styles.
        /// </summary>
        /// <param name="grid">Grid that owns the cell.</param>
        /// <param name="cellType">Type of cell to create.</param>
        /// <param name="range">Range of cell to create.</param>
        /// <returns>A <see cref="Border"/> to represent a cell.</returns>
        public virtual Border CreateCellBorder(C1FlexGrid grid, CellType cellType, CellRange range)
        {
            // Every cell type gets a fresh Border. A type not listed below keeps default
            // thickness, no brush and no padding.
            var border = new Border();
            switch (cellType)
            {
                // BOUNDS, HEADER cell borders
                case CellType.Cell:
                    // DataContext is set to the row's item so bindings and templates placed in the
                    // border resolve against that item.
                    border.DataContext = grid.Rows[range.Row].DataItem;
                    // Odd rows use the alternating brush. Multi-row spans always use the normal
                    // brush, because a span covers both parities. Example: row 3 with RowSpan 1
                    // and an alternate brush set uses AlternatingRowBackground.
                    border.Background = range.Row % 2 == 0 || range.RowSpan > 1 ||
                        grid.AlternatingRowBackground == null
                            ? grid.RowBackground
                            : grid.AlternatingRowBackground;

                    // special background for group rows
                    if (grid.Rows[range.Row] is GroupRow && grid.GroupRowBackground != null)
                    {
                        // The order of overrides sets priority: alternating, then group, then
                        // cursor or selection. The selected state wins over everything set before
                        // it.
                        border.Background = grid.GroupRowBackground;
                    }

                    // special background for selected cells
                    switch (grid.GetSelectedState(range))
                    {
                        case SelectedState.Cursor:
                            if (grid.CursorBackground != null)
                            {
                                border.Background = grid.CursorBackground;
                            }
                            break;
                        case SelectedState.Selected:
                            if (grid.SelectionBackground != null)
                            {
                                border.Background = grid.SelectionBackground;
                            }
                            break;
                    }
                    // Grid lines are drawn only on the right and bottom edges, so neighbouring
                    // cells never double a line.
                    border.BorderThickness = GetBorderThickness(grid, range);
                    border.BorderBrush = grid.GridLinesBrush;
                    border.Padding = GetCellPadding(grid, grid.Cells, range);
                    break;

                case CellType.ColumnHeader:
                case CellType.ColumnFooter:
                    // Header and footer cells always show right and bottom lines whatever
                    // GridLinesVisibility says.
                    border.BorderThickness = _bdrFixed;
                    border.BorderBrush = grid.HeaderGridLinesBrush;
                    border.Padding = GetCellPadding(grid, cellType == CellType.ColumnFooter ? grid.ColumnFooters : grid.ColumnHeaders, range);
                    // The selected-header brush is used only for headers, not footers, and only
                    // when some cell in the column is selected. A row of -1 queries the state of
                    // the whole column.
                    border.Background = cellType == CellType.ColumnFooter || grid.ColumnHeaderSelectedBackground == null || grid.GetSelectedState(new CellRange(-1, range.Column)) == SelectedState.None ? grid.ColumnHeaderBackground : grid.ColumnHeaderSelectedBackground;
                    break;

                case CellType.RowHeader:
                case CellType.BottomLeft:
                    border.BorderThickness = _bdrFixed;
                    border.BorderBrush = grid.HeaderGridLinesBrush;
                    border.Padding = _padding;
                    // A column of -1 queries the selected state of the whole row. BottomLeft cells
                    // never use the selected brush.
                    border.Background = cellType == CellType.BottomLeft || grid.RowHeaderSelectedBackground == null || grid.GetSelectedState(new CellRange(range.Row, -1)) == SelectedState.None ? grid.RowHeaderBackground : grid.RowHeaderSelectedBackground;
                    break;

                // TOP LEFT cell border
                case CellType.TopLeft:
                    border.Background = grid.TopLeftCellBackground;
                    border.BorderThickness = _bdrFixed;
                    border.BorderBrush = grid.HeaderGridLinesBrush;
                    border.Padding = _padding;
                    break;

                // BOTTOM RIGHT
                case CellType.BottomRight:
                    border.Background = grid.BottomRightCellBackground;
                    border.BorderThickness = _bdrFixed;
                    border.BorderBrush = grid.HeaderGridLinesBrush;
                    break;
            }

            // set language so hyphenation works correctly
            border.Language = grid.Language;

            // done
            return border;
        }
        /// <summary>
        /// Gets the padding to use in an element created by the <see cref="CellFactory"/>.
        /// </summary>
        /// <param name="grid">Grid that owns the cell.</param>
        /// <param name="panel">Grid panel being rendered.</param>
        /// <param name="range">Range being rendered.</param>
        /// <returns>A <see cref="Thickness"/> element whose value represents the padding to use for the cell.</returns>
        /// <remarks>
        /// Note that tree indents are handled by the <see cref="CellFactory"/> class. 
        /// Classes that derive from <see cref="CellFactory"/> should add indent in this 
        /// method as follows:
        /// <code lang="cs">
        /// // calculate group indent
        /// int indent = (gr != null) ? Math.Max(0, gr.Level) : grid.Rows.MaxGroupLevel + 1;
        /// thk.Left += grid.TreeIndent * indent;
        /// </code>
        /// </remarks>
        public virtual Thickness GetCellPadding(C1FlexGrid grid, GridPanel panel, CellRange range)
        {
            // Thickness is a struct, so changing thk.Left below does not change the shared
            // _padding.
            Thickness thk = _padding;
            // MaxGroupLevel is -1 when there are no groups, and no indent is added then.
            if (grid.Rows.MaxGroupLevel > -1)
            {
                var gr = panel.Rows[range.Row] as GroupRow;
                if (range.Column <= panel.Columns.FirstVisibleIndex)
                {
                    // Group rows are indented by their level, clamped at 0. Data rows are indented
                    // one level deeper than the deepest group. Example: MaxGroupLevel 1 with
                    // TreeIndent 16 gives a data row 32 extra pixels of left padding.
                    int indent = gr != null ? Math.Max(0, gr.Level) : grid.Rows.MaxGroupLevel + 1;
                    thk.Left += grid.TreeIndent * indent;
                }
            }
            return thk;
        }
        /// <summary>
        /// Gets the thickness of the borders based on the cell type and the grid settings.
        /// </summary>
        /// <param name="grid">Grid that owns the cell.</param>
        /// <param name="range">Range of cell to create.</param>
        /// <returns>A <see cref="Thickness"/> element whose value represents 
        /// the border thickness to use for the cell.</returns>
        public virtual Thickness GetBorderThickness(C1FlexGrid grid, CellRange range)
        {
            // Group rows get a bottom line even when lines are None, and a bottom line as well as
            // the vertical one when lines are Vertical, so groups stay visually separated.
            bool isGrp = grid.Rows[range.Row] is GroupRow;
            switch (grid.GridLinesVisibility)
            {
                case GridLinesVisibility.Vertical:
                    return isGrp ? _brdrA : _brdrV;
                case GridLinesVisibility.Horizontal:
                    return _brdrH;
                case GridLinesVisibility.All:
                    return _brdrA;
                default: // -or- GridLinesVisibility.None
                    return isGrp ? _brdrH : _brdrN;
            }
        }

        /// <summary>
        /// Adds text content to a border representing a column header.
        /// </summary>
        /// <param name="grid">Grid that owns this cell.</param>
        /// <param name="bdr">Border representing the column header cell.</param>
        /// <param name="range">Range associated with the cell content.</param>
        public virtual void CreateColumnHeaderContent(C1FlexGrid grid, Border bdr, CellRange range)
        {
            // add text
            var tb = new TextBlock() { VerticalAlignment = VerticalAlignment.Center };
            // The TextBlock is set as the child before the text is read, so the header always has
            // a child even when the text is empty.
            bdr.Child = tb;

            // get text from columns
            var o = grid.ColumnHeaders[range.Row, range.Column];
            if (o != null)
            {
                tb.Text = o.ToString();
            }

            // get text from columns translated to user-friendly strings
            if (string.IsNullOrEmpty(tb.Text) && range.Row == 0)
            {
                // The column's own header is used only on the first header row, and only when the
                // panel has no explicit text for that cell.
                tb.Text = grid.Columns[range.Column].GetHeader();
            }

            // apply column header foreground
            if (grid.ColumnHeaderForeground != null)
            {
                tb.Foreground = grid.ColumnHeaderForeground;
            }

            // apply header font weight
            if (grid.HeaderFontWeight != null)
            {
                tb.FontWeight = grid.HeaderFontWeight.Value;
            }

            // customize
            ApplyCellStyles(grid, grid.ColumnHeaders, range, bdr, false);

            // The sort glyph goes only on the bottom header row, so stacked header rows show one
            // arrow per column.
            if (grid.ShowSort && IsSortSymbolRow(grid, range))
            {
                // get the FlexGrid that owns the columns - it may not be the same one...
                C1FlexGrid gridCols = grid.Columns.Count > 0 ? grid.Columns[0].Grid : grid;

                // add sorting glyph if needed
                var sort = gridCols.GetColumnSort(range.Column);
                if (sort != null)
                {
                    // The brush is set here and then replaced by the binding below, so the arrow
                    // follows later changes to the grid Foreground.
                    var shape = GetGlyphSort(sort.Value, tb.Foreground) as Shape;
                    shape.SetBinding(Shape.FillProperty, new Binding("Foreground")
                    {
                        Source = grid
                    });
                    shape.SetValue(FrameworkElement.HorizontalAlignmentProperty, HorizontalAlignment.Left);
                    // The text sits in column 0 sized Auto and the arrow in column 1, so the arrow
                    // stays right after the text.
                    SetBorderContent(bdr, tb, shape, 0);
                }
            }
        }

        /// <summary>
        /// Places e1 and e2 side by side in a two-column Grid inside bdr, with e1 in column 0 and
        /// e2 in column 1. autoCol picks which column sizes to its content.
        /// </summary>
        private void SetBorderContent(Border bdr, UIElement e1, UIElement e2, int autoCol)
        {
            var grid = new Grid();
            // A null background is not hit-testable, so a transparent brush lets the empty parts
            // of the grid receive pointer input.
            grid.Background = _brTransparent; // (have to do this to trigger mouse events)
            grid.ColumnDefinitions.Add(new ColumnDefinition());
            grid.ColumnDefinitions.Add(new ColumnDefinition());
            grid.ColumnDefinitions[autoCol].Width = new GridLength(1, GridUnitType.Auto);
            // The border's child is cleared first because an element that still has a parent
            // cannot be added to the new grid.
            bdr.Child = null;
            grid.Children.Add(e1);
            grid.Children.Add(e2);
            e2.SetValue(Grid.ColumnProperty, 1);
            bdr.Child = grid;
        }

        /// <summary>
        /// Defines whether the current cell has a sorting symbol or not
        /// </summary>
        /// <param name="grid">Grid that owns this cell.</param>
        /// <param name="range">Range associated with the cell.</param>
        /// <returns>true if the current column should have a sorting symbol</returns>
        public virtual bool IsSortSymbolRow(C1FlexGrid grid, CellRange range)
        {
            // The check is true only for the range that ends on the last header row. Merged header
            // ranges count by their bottom row.
            return range.BottomRow == grid.ColumnHeaders.Rows.Count - 1;
        }

        /// <summary>
        /// Adds text content to a border representing a row header.
        /// </summary>
        /// <param name="grid">Grid that owns this cell.</param>
        /// <param name="bdr">Border representing the row header cell.</param>
        /// <param name="range">Range associated with the cell content.</param>
        public virtual void CreateRowHeaderContent(C1FlexGrid grid, Border bdr, CellRange range)
        {
            // get cell content
            object o = grid.RowHeaders[range.Row, range.Column];
            // A null value leaves the row header with no child element.
            if (o != null)
            {
                // add text
                var tb = new TextBlock() { VerticalAlignment = VerticalAlignment.Center };
                tb.Text = o.ToString();
                bdr.Child = tb;

                // apply foreground
                if (grid.RowHeaderForeground != null)
                {
                    tb.Foreground = grid.RowHeaderForeground;
                }

                // apply header font weight
                if (grid.HeaderFontWeight != null)
                {
                    tb.FontWeight = grid.HeaderFontWeight.Value;
                }
            }

            // customize
            ApplyCellStyles(grid, grid.RowHeaders, range, bdr, false);
        }
        /// <summary>
        /// Adds text content to a border representing a cell in the TopLeftCells panel.
        /// </summary>
        /// <param name="grid">Grid that owns this cell.</param>
        /// <param name="bdr">Border representing a cell in the TopLeftCells panel.</param>
        /// <param name="range">Range associated with the cell content.</param>
        public virtual void CreateTopLeftContent(C1FlexGrid grid, Border bdr, CellRange range)
        {
            // get cell content
            object o = grid.TopLeftCells[range.Row, range.Column];
            // A null value leaves the cell with no child element. TopLeft uses the column-header
            // foreground.
            if (o != null)
            {
                // add text
                var tb = new TextBlock() { VerticalAlignment = VerticalAlignment.Center };
                tb.Text = o.ToString();
                bdr.Child = tb;

                // apply foreground/font weight
                if (grid.ColumnHeaderForeground != null)
                {
                    tb.Foreground = grid.ColumnHeaderForeground;
                }
                if (grid.HeaderFontWeight != null)
                {
                    tb.FontWeight = grid.HeaderFontWeight.Value;
                }
            }

            // customize
            ApplyCellStyles(grid, grid.TopLeftCells, range, bdr, false);
        }
        /// <summary>
        /// Creates content for a cell in the <see cref="C1FlexGrid.Cells"/> panel. 
        /// </summary>
        /// <param name="grid">Grid that owns this cell.</param>
        /// <param name="bdr">Border representing the cell.</param>
        /// <param name="range">Range associated with the cell.</param>
        public virtual void CreateCellContent(C1FlexGrid grid, Border bdr, CellRange range)
        {
            // update cells
            CreateCellContent(grid, grid.Cells, bdr, range);
        }
        /// <summary>
        /// Creates content for a cell in the <see cref="C1FlexGrid.ColumnFooters"/> panel. 
        /// </summary>
        /// <param name="grid">Grid that owns this cell.</param>
        /// <param name="bdr">Border representing the cell.</param>
        /// <param name="range">Range associated with the cell.</param>
        public virtual void CreateColumnFooterContent(C1FlexGrid grid, Border bdr, CellRange range)
        {
            // update column footers
            CreateCellContent(grid, grid.ColumnFooters, bdr, range);
        }
        /// <summary>
        /// Creates content for a cell in the <see cref="C1FlexGrid.BottomLeftCells" /> panel. 
        /// </summary>
        /// <param name="grid">Grid that owns this cell.</param>
        /// <param name="bdr">Border representing the cell.</param>
        /// <param name="range">Range associated with the cell.</param>
        public virtual void CreateBottomLeftContent(C1FlexGrid grid, Border bdr, CellRange range)
        {
            // update bottom left cells
            CreateCellContent(grid, grid.BottomLeftCells, bdr, range);
        }

        // create content for a cell in a grid panel
        private void CreateCellContent(C1FlexGrid grid, GridPanel panel, Border bdr, CellRange range)
        {
            // These indices are panel-relative, so footer and bottom-left panels read their own
            // rows and columns.
            var r = panel.Rows[range.Row];
            var c = panel.Columns[range.Column];
            var gr = r as GroupRow;

            // use cell template if present and panel is BOUNDS
            if (r.DataItem != null && c.CellTemplate != null && panel.CellType == CellType.Cell)
            {
                // The template controls its own layout, so the default padding and tree indent are
                // dropped here. Only the tree icon is added, and no CellStyle is applied on this
                // path.
                bdr.Padding = C1.Util.Util.ThicknessEmpty;
                bdr.Child = c.CellTemplate.LoadContent() as UIElement;
                AddTreeIcon(grid, range, bdr);
                return;
            }

            // get binding to actual data item
            Binding binding = r.DataItem != null ? c.Binding : null;
            // Only one of binding or data is ever set. Bound rows read through the column Binding,
            // and unbound rows read the panel's stored value.
            object data = r.DataItem == null ? panel[range.Row, range.Column] : null;

            // custom header for group rows
            bool hasChildItems = grid.GetChildItemsPropertyInfo() != null;
            // Group rows show a converted group header in the first visible column, and only when
            // no stored value exists and the grid is not hierarchical.
            if (gr != null && gr.Group != null && data == null && !hasChildItems && range.Column <= grid.Columns.FirstVisibleIndex)
            {
                binding = new Binding();
                binding.Source = gr.Group;
                binding.Converter = grid.GroupHeaderConverter;
                binding.ConverterParameter = r;
            }

            // foreground customization
            var foreground = GetForegroundBrush(grid, r, range);

            // content is a TextBlock or a CheckBox
            Type columnType = c.DataType;
            TextBlock tb = null;
            CheckBox chk = null;
            // Plain group rows never show check boxes. In hierarchical grids, group rows hold data
            // and get them too.
            if (gr == null || hasChildItems)
            {
                if (columnType == typeof(bool) || columnType == typeof(bool?))
                {
                    chk = new CheckBox();
                    // The negative margin lets the check box's large touch template fit inside a
                    // normal row height.
                    chk.Margin = new Thickness(-10);
                    chk.IsThreeState = columnType == typeof(bool?);
                    chk.HorizontalAlignment = HorizontalAlignment.Center;
                    chk.VerticalAlignment = VerticalAlignment.Center;
                    // The check box does not take input itself. Taps go to the border's gesture
                    // listener, which starts editing instead of changing a read-only display
                    // control.
                    chk.IsHitTestVisible = false;
                    chk.IsTabStop = false;
                    if (foreground != null)
                    {
                        chk.Foreground = foreground;
                    }
                    // The transparent host grid lets taps anywhere in the cell reach the listener,
                    // not only on the check box.
                    var grid2 = new Grid() { Background = new SolidColorBrush(Colors.Transparent) };
                    grid2.Children.Add(chk);
                    bdr.Child = grid2;

                    if (binding != null)
                    {
                        // bind controls
                        chk.SetBinding(CheckBox.IsCheckedProperty, binding);
                    }
                    else
                    {
                        // or just populate values
                        bool? b = data as bool?;
                        // A value that is not a bool, including null, shows as unchecked or
                        // indeterminate.
                        chk.IsChecked = b;
                    }

                    // FlexGrid handling for CheckBox interactions 
                    var gestureListener = C1GestureService.GetGestureListener(bdr);
                    // DisposeCell removes this handler. Any path that attaches it must leave the
                    // listener on the border itself.
                    gestureListener.Tap += gestureListener_Tap;
                }
            }

            // no: not checkbox, use TextBlock
            if (chk == null)
            {
                tb = new TextBlock() { VerticalAlignment = VerticalAlignment.Center };

                // use cell binding if provided
                if (foreground != null)
                {
                    tb.Foreground = foreground;
                }
                bdr.Child = tb;
                // A TextBlock with neither binding nor data stays empty.
                if (binding != null)
                {
                    tb.SetBinding(TextBlock.TextProperty, binding);

                    // alignment using binded data
                    if (c.PropertyInfo != null && AlignRight(r, c, c.PropertyInfo.PropertyType))
                    {
                        tb.HorizontalAlignment = HorizontalAlignment.Right;
                        tb.TextAlignment = TextAlignment.Right;
                    }
                }
                else if (data != null)
                {
                    // The formatted text is used, while the raw value's type decides alignment.
                    tb.Text = r.GetDataFormatted(c);

                    // alignment when there is no binding, get content from panel
                    if (AlignRight(r, c, data.GetType()))
                    {
                        tb.HorizontalAlignment = HorizontalAlignment.Right;
                        tb.TextAlignment = TextAlignment.Right;
                    }
                }
            }

            // customize
            ApplyCellStyles(grid, panel, range, bdr, false);

            // tree (group rows)
            if (panel.CellType == CellType.Cell)
            {
                AddTreeIcon(grid, range, bdr);
            }
        }

        /// <summary>
        /// Gets a BitmapImage to use in the cells whenever there is a binding error.
        /// </summary>
        /// <returns>A BitmapImage representing an error indicator.</returns>
        public virtual BitmapImage GetErrorImage()
        {
            return _imgError;
        }

        // gets the foreground brush for the given grid panel/range
        Brush GetForegroundBrush(C1FlexGrid grid, Row r, CellRange range)
        {
            // start with no brush
            Brush br = null;

            // select group row foreground brush
            if (r is GroupRow)
            {
                br = grid.GroupRowForeground;
            }

            // this only applies to cell panels
            if (r.GridPanel.CellType == CellType.Cell)
            {
                // select foreground brushes for selected cells
                switch (grid.GetSelectedState(range))
                {
                    case SelectedState.Cursor:
                        br = grid.CursorForeground;
                        if (br == null)
                        {
                            br = grid.SelectionForeground;
                        }
                        break;
                    case SelectedState.Selected:
                        br = grid.SelectionForeground;
                        break;
                }
            }

            // done
            return br;
        }
        /// <summary>
        /// Adds the expand/collapse glyph to the left of the existing content in the first visible
        /// column of group rows.
        /// </summary>
        void AddTreeIcon(C1FlexGrid grid, CellRange range, Border bdr)
        {
            var gr = grid.Rows[range.Row] as GroupRow;
            if (gr != null && range.Column <= grid.Columns.FirstVisibleIndex)
            {
                var foreground = GetForegroundBrush(grid, gr, range);
                // With no group or selection brush, the grid Foreground is used so the glyph is
                // never left unpainted.
                if (foreground == null) foreground = grid.Foreground;
                var icon = GetGlyphTree(gr, gr.IsCollapsed, foreground);
                var child = bdr.Child;
                SetBorderContent(bdr, icon, child, 0);
            }
        }
        /// <summary>
        /// Right-aligns numeric values only when neither the row nor the column sets an alignment
        /// and no value list maps numbers to display text.
        /// </summary>
        bool AlignRight(Row r, Column c, Type t)
        {
            if (r.HorizontalAlignment == null &&
                c.HorizontalAlignment == null &&
                C1FlexGrid.IsNumeric(t))
            {
                var cvc = c.ValueConverter as ColumnValueConverter;
                if (cvc == null || cvc.Values == null)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// On each OnTap gesture event the FlexGrid.StartEditing should be called for the checkbox cell
        /// Toggle checkbox state 
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">A C1GestureEventArgs that contains the event data.</param>
        void gestureListener_Tap(object sender, C1GestureEventArgs e)
        {
            // cast the sender to border. The sender is a border that contains checkbox
            Border bdr = sender as Border;

            // Extract checkbox from border that is the sender
            CheckBox chk = C1.Util.Util.GetFirstChildOfType<CheckBox>(bdr);

            // if checkbox is found then ...
            if (chk != null)
            {
                // cast parent extracted as FlexGrid
                C1FlexGrid flexGrid = C1.Util.Util.GetParentOfType<C1FlexGrid>(bdr);

                // Get OnMouseDown point coordinates from event args
                Point mousePoint = e.GetPosition(chk);

                // If flexGrid is found AND
                // if mousePoint within chkBox
                if ((flexGrid != null) &&
                    (mousePoint.X > -1) && (mousePoint.Y > -1) && (mousePoint.X < chk.ActualWidth) && (mousePoint.Y < chk.ActualHeight))
                {
                    // get range under mouse (bool could be null)
                    CellRange range = new CellRange(bdr);

                    // after cell is interacted, start editing
                    // if editing is allowed <-- performance tweak
                    if (flexGrid.StartEditing(false, range.Row, range.Column))
                    {
                        // get checkbox within editor
                        bdr = flexGrid.ActiveEditor as Border;
                        // StartEditing replaces the cell with the editor from
                        // CreateCellContentEditor, so the check box must be fetched again from
                        // ActiveEditor.
                        chk = C1.Util.Util.GetFirstChildOfType<CheckBox>(bdr);

                        // and if cef is found then toggle if.
                        if (chk != null)
                        {
                            // null counts as unchecked, so a tap on an indeterminate box checks
                            // it.
                            bool isChecked = chk.IsChecked == true;
                            chk.IsChecked = !isChecked;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Builds the editor in bdr: a check box for bool or bool? columns in data rows, and
        /// otherwise a C1FlexGridEditor that can show a list of values.
        /// </summary>
        public virtual void CreateCellContentEditor(C1FlexGrid grid, Border bdr, CellRange range)
        {
            var r = grid.Rows[range.Row];
            var c = grid.Columns[range.Column];
            var gr = r as GroupRow;

            // foreground customization
            Brush foreground = grid.EditorForeground;
            // The editor foreground falls back from EditorForeground to CursorForeground to
            // SelectionForeground.
            if (foreground == null) foreground = grid.CursorForeground;
            if (foreground == null) foreground = grid.SelectionForeground;

            // content is a TextBox or a CheckBox
            Binding binding = c.GetEditBinding(grid.Rows[range.Row]);

            // read-only group cells
            bool hasChildItems = grid.GetChildItemsPropertyInfo() != null;
            Type columnType = c.DataType;
            // Group rows in a grid without child items never get a check box editor and fall
            // through to the text editor.
            if (gr == null || hasChildItems)
            {
                if (columnType == typeof(bool) || columnType == typeof(bool?))
                {
                    var chk = new CheckBox();
                    chk.Margin = new Thickness(-10);
                    chk.IsThreeState = columnType == typeof(bool?);
                    chk.HorizontalAlignment = HorizontalAlignment.Center;
                    chk.VerticalAlignment = VerticalAlignment.Center;
                    if (foreground != null)
                    {
                        chk.Foreground = foreground;
                    }
                    // Unlike the display check box, this one is hit-testable and has no
                    // transparent host, so the user can toggle it directly.
                    bdr.Child = chk;

                    // bind controls
                    if (binding != null)
                    {
                        chk.SetBinding(CheckBox.IsCheckedProperty, binding);
                    }

                    // and apply style settings
                    ApplyCellStyles(grid, grid.Cells, range, bdr, true);
                    // Returning here skips the text editor and OpenPopup below.
                    return;
                }
            }
            
            // start out as the TextBox...
            var tb = new C1FlexGridEditor(grid) { VerticalAlignment = VerticalAlignment.Center, IsEditable = true };

            // ...but turn into a ComboBox for columns with ValueConvertes that support
            // a list of items...
            tb.Background = new SolidColorBrush(Colors.Black); // (have to do this to trigger mouse events)
            if (foreground != null)
            {
                tb.Foreground = foreground;
            }
            bdr.Child = tb;
            if (binding != null)
            {
                tb.SetBinding(C1FlexGridEditor.TextProperty, binding);
                // The editor takes the border's data item so the edit binding resolves against the
                // row.
                tb.DataContext = bdr.DataContext;
            }
            else
            {
                // Unbound cells show the stored value as text; a null value leaves the editor
                // empty.
                var o = grid[range.Row, range.Column];
                if (o != null)
                {
                    tb.Text = o.ToString();
                }
            }
            var ivc = c.ValueConverter as IEditValueConverter;
            if (ivc != null)
            {
                tb.ItemsSource = ivc.Values;
                // An exclusive value list makes the editor pick-only. This overrides IsEditable
                // set when the editor was created.
                tb.IsEditable = !ivc.Exclusive;
            }

            tb.OpenPopup();

            // and apply style settings
            ApplyCellStyles(grid, grid.Cells, range, bdr, true);
        }
        // apply additional styles for a cell
        void ApplyCellStyles(C1FlexGrid grid, GridPanel panel, CellRange range, Border bdr, bool editing)
        {
            // Row and column CellStyles are applied to the border; the column style goes last, so
            // it wins where both set the same value.
            var r = panel.Rows[range.Row];
            var c = panel.Columns[range.Column];

            // get row/col styles
            CellStyle rowStyle = r.CellStyle;
            CellStyle colStyle = c.CellStyle;
            
            // adjust styles based on panel
            switch (panel.CellType)
            {
                case CellType.ColumnHeader:
                    colStyle = c.HeaderCellStyle;
                    break;
                case CellType.RowHeader:
                case CellType.BottomLeft:
                    rowStyle = r.HeaderCellStyle;
                    break;
                case CellType.TopLeft:
                    rowStyle = r.HeaderCellStyle;
                    colStyle = c.HeaderCellStyle;
                    break;
                case CellType.Cell:
                    // special case: don't apply column style to spanning cells in new group rows
                    if (r is GroupRow && range.ColumnSpan > 1)
                    {
                        // A group row that spans columns would otherwise take one column's style
                        // across the whole merged header.
                        colStyle = null;
                    }
                    break;
            }

            // apply row style
            if (rowStyle != null)
            {
                SelectedState ss = grid.GetSelectedState(range);
                rowStyle.Apply(bdr, ss);
            }

            // apply column style
            if (colStyle != null)
            {
                SelectedState ss = grid.GetSelectedState(range);
                colStyle.Apply(bdr, ss);
            }
        }

        // gets a shape representing the glyph used to represent column sort order
        static FrameworkElement GetGlyphSort(ListSortDirection dir, Brush brush)
        {
            // downwards
            if (dir == ListSortDirection.Descending)
            {
                // The arrow is a 13x24 polygon. Descending points up from its base and ascending
                // points down.
                return C1.Util.Util.CreatePolygon(brush, 5, 24, 5, 12, 0, 12, 6.5, 0, 13, 12, 8, 12, 8, 24);
            }

            // upwards
            return C1.Util.Util.CreatePolygon(brush, 0, 12, 5, 12, 5, 0, 8, 0, 8, 12, 13, 12, 6.5, 24);
        }
        // gets a shape representing the glyph used to represent row groups
        FrameworkElement GetGlyphTree(GroupRow gr, bool collapsed, Brush brush)
        {
            // create small border for touch input
            var bdr = new Border();
            bdr.Background = new SolidColorBrush(Colors.Transparent);
            // The glyph area is one TreeIndent wide, matching the padding added in GetCellPadding.
            bdr.Width = gr.Grid.TreeIndent;

            // create glyph
            bool below = gr.Grid == null || gr.Grid.GroupRowPosition == GroupRowPosition.AboveData;
            if (gr.HasChildren)
            {
                var p = collapsed
                    ? C1.Util.Util.CreatePolygon(brush, 0, 0, 0, 8, 5, 4)
                    : (!below
                        ? C1.Util.Util.CreatePolygon(brush, 0, 0, 6, 0, 6, 6)
                        : C1.Util.Util.CreatePolygon(brush, 0, 6, 6, 6, 6, 0));
                // Only groups with children get a glyph and handlers. Other groups keep an empty
                // transparent spacer so their text stays aligned.
                bdr.Child = p;

                bdr.MouseEnter += (s, e) =>
                {
                    p.Fill = _brBlue;
                };
                bdr.MouseLeave += (s, e) =>
                {
                    // On leave, the fill returns to the brush given at creation, not to any later
                    // foreground change.
                    p.Fill = brush;
                };
                bdr.MouseLeftButtonDown += (s, e) =>
                {
                    if ((Keyboard.Modifiers & ModifierKeys.Control) != 0)
                    {
                        // Ctrl-click collapses the grid to this level, or to the level below when
                        // the group is already collapsed.
                        gr.Grid.CollapseGroupsToLevel(gr.IsCollapsed ? gr.Level + 1 : gr.Level);
                    }
                    else
                    {
                        gr.IsCollapsed = !gr.IsCollapsed;
                    }
                };
            }

            // done
            return bdr;
        }

        #endregion

        #region ** fields

        // formatting constants
        static Thickness _bdrFixed = new Thickness(0, 0, 1, 1);
        /// <summary>
        /// Four pixels of horizontal padding are the base to which tree indent is added.
        /// </summary>
        static Thickness _padding = new Thickness(4, 0, 4, 0);
        static Thickness _brdrV = new Thickness(0, 0, 1, 0);
        static Thickness _brdrH = new Thickness(0, 0, 0, 1);
        static Thickness _brdrA = new Thickness(0, 0, 1, 1);
        static Thickness _brdrN = C1.Util.Util.ThicknessEmpty;

        // brushes
        static Brush _brBlack = new SolidColorBrush(Colors.Black);
        static Brush _brBlue = new SolidColorBrush(Color.FromArgb(0xff, 0x64, 0x96, 0xc8));
        static Brush _brOpaque = new SolidColorBrush(Color.FromArgb(0x80, 0x00, 0x00, 0x00));
        static Brush _brTransparent = new SolidColorBrush(Colors.Transparent);

        // cached static members
        static BitmapImage _imgError = null; // error indicator image

        #endregion
    }
}
