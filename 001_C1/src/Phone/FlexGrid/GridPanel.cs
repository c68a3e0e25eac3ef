using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Collections.Specialized;
using System.Collections.Generic;

#if WINDOWS_PHONE
using Microsoft.Phone.Controls;
using System.IO.IsolatedStorage;
using System.Windows.Resources;
using System.Xml.Serialization;
#endif

namespace C1.Phone.FlexGrid
{
    /// <summary>
    /// Element that manages a collection of <see cref="Row"/> and <see cref="Column"/>
    /// objects to display within a <see cref="C1FlexGrid"/> control.
    /// </summary>
    public class GridPanel : Panel
    {
        C1FlexGrid      _grid;
        RowCollection   _rows;
        ColumnCollection _cols;
        CellRange       _viewRange;
        CellType        _cellType;
        Point           _scrollPos;
        CellRangeDictionary _cells;
        CellRangeDictionary _showCells;
        List<CellRange> _removeCells;

        internal GridPanel(C1FlexGrid grid, CellType cellType, int rowHeight, int colWidth)
        {
            // initialize
            _grid = grid;
            _cellType = cellType;
            _cells = new CellRangeDictionary();
            _showCells = new CellRangeDictionary();
            _removeCells = new List<CellRange>();
            _viewRange = CellRange.Empty;
            this.Rows = new RowCollection(this, rowHeight);
            this.Columns = new ColumnCollection(this, colWidth);

            // no scaling
            this.HorizontalAlignment = HorizontalAlignment.Left;
            this.VerticalAlignment = VerticalAlignment.Top;
        }

        //--------------------------------------------------------------------------
        #region public

        /// <summary>
        /// Gets the <see cref="C1FlexGrid"/> that contains this panel.
        /// </summary>
        public C1FlexGrid Grid
        {
            get { return _grid; }
        }

        /// <summary>
        /// Gets the collection of <see cref="Row"/> objects defined in this panel.
        /// </summary>
        public RowCollection Rows
        {
            get { return _rows; }
            set 
            {
                if (_rows != null)
                {
                    _rows.CollectionChanged -= _rowsCols_CollectionChanged;
                }

                _rows = value;

                if (_rows != null)
                {
                    _rows.CollectionChanged += _rowsCols_CollectionChanged;
                }
                _cells.Clear();
                this.Children.Clear();
            }
        }

        /// <summary>
        /// Gets the collection of <see cref="Column"/> objects defined in this panel.
        /// </summary>
        public ColumnCollection Columns
        {
            get { return _cols; }
            set 
            {
                if (_cols != null)
                {
                    _cols.CollectionChanged -= _rowsCols_CollectionChanged;
                }

                _cols = value;

                if (_cols != null)
                {
                    _cols.CollectionChanged += _rowsCols_CollectionChanged;
                }
                _cells.Clear();
                this.Children.Clear();
            }
        }

        /// <summary>
        /// Gets the <see cref="CellType"/> that this panel represents.
        /// </summary>
        public CellType CellType
        {
            get { return _cellType; }
        }

        /// <summary>
        /// Returns a <see cref="HitTestInfo"/> object that contains information about 
        /// a specific point within a given <see cref="C1GestureEventArgs"/> object.
        /// </summary>
        /// <param name="e">The <see cref="C1GestureEventArgs"/> that contains the point to test.</param>
        /// <returns>A <see cref="HitTestInfo"/> that contains information about the point.</returns>
        public HitTestInfo HitTest(C1GestureEventArgs e)
        {
            return new HitTestInfo(_grid, this, e, new Point());
        }

        #endregion public

        //--------------------------------------------------------------------------
        #region public internal

        // compute the optimal width for a column
        internal double AutoSizeColumn(int col, double extra, bool allCells)
        {
            double width = -1;
            if (allCells)
            {
                for (int row = 0; row < this.Rows.Count; row++)
                {
                    double height = this.Rows[row].ActualHeight;
                    if (height > 0)
                    {
                        Size size = MeasureCell(row, col, double.PositiveInfinity, this.Rows[row].ActualHeight);
                        var rng = _grid.GetMergedRange(this, new CellRange(row, col));
                        width = Math.Max(width, size.Width / rng.ColumnSpan + extra);
                    }
                }
            }
            else
            {
                foreach (var rng in _cells.Keys)
                {
                    if (rng.Column == col)
                    {
                        var cell = _cells[rng];
                        if (cell != null)
                        {
                            Size size = GetDesiredSize(cell, new Size(double.PositiveInfinity, cell.MaxHeight));
                            width = Math.Max(width, size.Width / rng.ColumnSpan + extra);
                        }
                    }
                }
            }
            return width;
        }

        // compute the optimal height for a row
        internal double AutoSizeRow(int row, double extra, bool allCells)
        {
            double height = -1;
            if (allCells)
            {
                for (int col = 0; col < this.Columns.Count; col++)
                {
                    double width = this.Columns[col].ActualWidth;
                    if (width > 0)
                    {
                        Size size = MeasureCell(row, col, width, double.PositiveInfinity);
                        var rng = _grid.GetMergedRange(this, new CellRange(row, col));
                        height = Math.Max(height, size.Height / rng.RowSpan + extra);
                    }
                }
            }
            else
            {
                foreach (var rng in _cells.Keys)
                {
                    if (rng.Row == row)
                    {
                        var cell = _cells[rng];
                        if (cell != null)
                        {
                            Size size = GetDesiredSize(cell, new Size(cell.MaxWidth, double.PositiveInfinity));
                            height = Math.Max(height, size.Height / rng.RowSpan + extra);
                        }
                    }
                }
            }
            return height;
        }

        /// <summary>
        /// Gets the rectangle that corresponds to a given <see cref="CellRange"/>.
        /// </summary>
        /// <param name="range"><see cref="CellRange"/> to measure.</param>
        /// <returns><see cref="Rect"/> that contains the given cell range.</returns>
        public Rect GetCellRect(CellRange range)
        {
            return GetCellRect(range, false);
        }

        /// <summary>
        /// Gets the rectangle that corresponds to a given row and column.
        /// </summary>
        /// <param name="row">Row index of the cell to measure.</param>
        /// <param name="col">Column index of the cell to measure.</param>
        /// <returns>A <see cref="Rect"/> that contains the given cell row and column values.</returns>
        public Rect GetCellRect(int row, int col)
        {
            return GetCellRect(row, col, false);
        }

        /// <summary>
        /// Gets the element that corresponds to the cell in the given range.
        /// </summary>
        /// <param name="range">Cell range of the element to retrieve.</param>
        /// <returns><see cref="FrameworkElement"/> that represents the element in the given range.</returns>
        public FrameworkElement GetCellElement(CellRange range)
        {
            FrameworkElement fe = null;
            _cells.TryGetValue(range, out fe);
            return fe;
        }
      
        /// <summary>
        /// Gets or sets the value for the cell or group row for a given row and column. 
        /// </summary>
        public object this[int row, Column col]
        {
            get { return this.Rows[row][col]; }
            set
            {
                this.Rows[row][col] = value;
                if (this.CellType != CellType.Cell)
                {
                    Invalidate(new CellRange(row, col.Index));
                }
            }
        }

        /// <summary>
        /// Gets or sets the value for the cell or group row for a given row and column index.
        /// </summary>
        public object this[int row, int col]
        {
            get { return this[row, Columns[col]]; }
            set { this[row, Columns[col]] = value; }
        }

        /// <summary>
        /// Gets or sets the value for the cell or group row for a given row and column name.
        /// </summary>
        public object this[int row, string colName]
        {
            get { return this[row, Columns[colName]]; }
            set { this[row, Columns[colName]] = value; }
        }

        /// <summary>
        /// Invalidates all cells currently rendered in a panel.
        /// </summary>
        public void Invalidate()
        {
            Invalidate(CellRange.Empty);
        }

        /// <summary>
        /// Invalidates a specific cell range rendered in the panel.  
        /// </summary>
        /// <param name="range">Cell range to invalidate.  If the range is invalid, the entire panel area is invalidated.</param>
        public void Invalidate(CellRange range)
        {
            if (range.IsValid)
            {
                if (!this.ViewRange.Intersects(range) && 
                    !this.Columns.IsFrozen(range.LeftColumn) && 
                    !this.Rows.IsFrozen(range.TopRow))
                {
                    return;
                }
            }

            // remove cells that overlap the range
            _removeCells.Clear();
            foreach (CellRange rng in _cells.Keys)
            {
                if (!range.IsValid || rng.Intersects(range))
                {
                    _removeCells.Add(rng);
                }
            }
            foreach (var rng in _removeCells)
            {
                RemoveCell(rng);
            }

            // if nothing removed, refresh layout
            if (_removeCells.Count == 0)
            {
                base.InvalidateArrange();
                UpdateViewRange();
            }
        }
        #endregion

        //--------------------------------------------------------------------------
        #region private 

        Size MeasureCell(int row, int col, double colWidth, double rowHeight)
        {
            // get factory and create cell
            var factory = _grid.GetCellFactory();
            var cell = factory.CreateCell(_grid, this.CellType, new CellRange(row, col));

            // add to visual tree, invalidate measure
            this.Children.Add(cell);
            cell.Measure(new Size(colWidth, rowHeight));
            Size sz = cell.DesiredSize;

            // remove from visual tree, disposing if necessary
            this.Children.Remove(cell);
            factory.DisposeCell(_grid, this.CellType, cell);

            // done
            return sz;
        }
        #endregion 

        //--------------------------------------------------------------------------
        #region internal

        /// <summary>
        /// Gets the range of cells currently visible in the panel.
        /// </summary>
        internal CellRange ViewRange
        {
            get { return _viewRange; }
        }

        /// <summary>
        /// Gets or sets the scrolling position in the virtual grid panel.
        /// </summary>
        internal Point ScrollPosition
        {
            get { return _scrollPos; }
            set
            {
                if (value.X > 0)
                {
                    value.X = 0;
                }
                if (value.Y > 0)
                {
                    value.Y = 0;
                }
                if (value != _scrollPos)
                {
                    _scrollPos = value;
                    base.InvalidateArrange();
                    UpdateViewRange();
                }
            }
        }
        internal bool UpdateViewRange()
        {
            var old = _viewRange;
            _viewRange = GetViewRange(this.ScrollPosition);
            if (_viewRange != old)
            {
                base.InvalidateArrange();
                return true;
            }
            return false;
        }
        internal CellRange GetViewRange(Point scrollPosition)
        {
            var size = this.DesiredSize;
            var frozenCols = this.Columns.GetFrozenSize();
            var frozenRows = this.Rows.GetFrozenSize();

            // init with frozen cell range (may be empty)
            var rng = new CellRange(this.Rows.Frozen, this.Columns.Frozen);
            if (frozenRows < size.Height)
            {
                rng.Row = this.Rows.GetItemAt(frozenRows - scrollPosition.Y);
                rng.Row2 = Math.Min(this.Rows.GetItemAt(size.Height - scrollPosition.Y - 1), this.Rows.Count - 1);
            }

            if (frozenCols < size.Width)
            {
                rng.Column = this.Columns.GetItemAt(frozenCols - scrollPosition.X);
                rng.Column2 = Math.Min(this.Columns.GetItemAt(size.Width - scrollPosition.X - 1), this.Columns.Count - 1);
            }
            return rng;
        }

        // gets the rectangle that corresponds to a range of cells
        internal Rect GetCellRect(CellRange range, bool honorFrozenAreas)
        {
            var rc = GetCellRect(range.TopRow, range.LeftColumn, honorFrozenAreas);
            if (!range.IsSingleCell)
            {
                var rc2 = GetCellRect(range.BottomRow, range.RightColumn, honorFrozenAreas);
                rc.Union(rc2);
            }
            return rc;
        }
        // gets the rectangle that corresponds to one cell in the grid
        internal Rect GetCellRect(int row, int col, bool honorFrozenAreas)
        {
            // protect against creazy speed flicking!
            if (col < 0) col = 0;
            if (row < 0) row = 0;
            if (row >= this.Rows.Count || col >= this.Columns.Count)
            {
                return Rect.Empty;
            }

            // compute cell bounds
            // NOTE: when not honoring frozen areas, we use negative scrolling offets for the frozen 
            // cells so they can be drawn in the correct location in a shared GridPanel (i.e. fastTextPanel)
            // translated bounds. This is inefficient and somewhat confusing, but seems like the best 
            // option in terms of performance, memory use, and code complexity.
            double dx = this.Columns.IsFrozen(col) ? 0 : _scrollPos.X;
            double dy = this.Rows.IsFrozen(row) ? 0 : _scrollPos.Y;
            if (this.CellType == CellType.Cell &&
                this.Rows[row] is GroupRow && 
                _grid.AreRowGroupHeadersFrozen &&
                _grid.GetChildItemsPropertyInfo() == null)
            {
                dx = 0;
            }
            Rect rc = new Rect(
                _cols.GetItemPosition(col) + dx,
                _rows.GetItemPosition(row) + dy,
                _cols.GetItemSize(col),
                _rows.GetItemSize(row));

            // ignore frozen areas if requested
            if (honorFrozenAreas)
            {
                // rows
                if (!this.Rows.IsFrozen(row))
                {
                    var height = this.Rows.GetFrozenSize();
                    if (rc.Y < height)
                    {
                        var tmp = rc.Bottom;
                        rc.Y = height;
                        rc.Height = Math.Max(0, tmp - rc.Y);
                    }
                }

                // columns
                if (!this.Columns.IsFrozen(col))
                {
                    var width = this.Columns.GetFrozenSize();
                    if (rc.X < width)
                    {
                        var tmp = rc.Right;
                        rc.X = width;
                        rc.Width = Math.Max(0, tmp - rc.X);
                    }
                }
            }

            // done
            return rc;
        }
        // gets or sets the indent of cells in the grid
        internal double Indent
        {
            get { return _cols.Indent; }
            set { _cols.Indent = value; }
        }

        internal void ActivateEditor(FrameworkElement editor, CellRange rng)
        {
            rng = _grid.GetMergedRange(this, rng);
            this.RemoveCell(rng);
            this.AddCell(editor, rng);
            this.UpdateLayout();
        }
        #endregion

        //--------------------------------------------------------------------------
        #region event handlers

        void _rowsCols_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            InvalidateMeasure();
            Invalidate();
            UpdateViewRange();
        }
        #endregion

        //--------------------------------------------------------------------------
        #region override
        protected override Size MeasureOverride(Size availableSize)
        {
            return new Size(_cols.GetTotalSize(), _rows.GetTotalSize());
        }
        protected override Size ArrangeOverride(Size finalSize)
        {
            // update view range
            this.UpdateViewRange();

            // update cells
            _showCells.Clear();
            bool frozen = _grid != null && _grid.AreRowGroupHeadersFrozen;
            foreach (var r in this.Rows.EnumerateVisibleElements(_viewRange.TopRow, _viewRange.BottomRow))
            {
                // show frozen group rows even if not in the visible columns
                int left = frozen && this.Rows[r] is GroupRow ? 0 : _viewRange.LeftColumn;

                // add cells for this rows
                foreach (var c in this.Columns.EnumerateVisibleElements(left, _viewRange.RightColumn))
                {
                    // define cell range
                    var rng = _grid.GetMergedRange(this, new CellRange(r, c));

                    // add to visible cells
                    _showCells[rng] = null;
                }
            }

            // replace cells that changed
            _removeCells.Clear();
            foreach (var rng in _cells.Keys)
            {
                if (!_showCells.ContainsKey(rng))
                {
                    _removeCells.Add(rng);
                }
            }
            foreach (var rng in _removeCells)
            {
                RemoveCell(rng);
            }
            foreach (var rng in _showCells.Keys)
            {
                if (!_cells.ContainsKey(rng))
                {
                    CreateCell(rng);
                }
            }

            // arrange and measure cells
            foreach (var ele in _cells.Values)
            {
                // get cell range
                var rng = new CellRange(ele);

                // make sure it's valid
                if (rng.Row < 0 || rng.Row >= this.Rows.Count ||
                    rng.Column < 0 || rng.Column >= this.Columns.Count)
                {
                    ele.Visibility = Visibility.Collapsed;
                    continue;
                }
                // resize using computed size
                var rc = this.GetCellRect(rng);
                // resize using computed size
                if (ele != null)
                {
                    ele.MaxWidth = rc.Width;
                    ele.MaxHeight = rc.Height;
                }
                // clip cells represented in scrollable areas if we have frozen columns and rows
                if (this.Rows.Frozen > 0 || this.Columns.Frozen > 0)
                {
                    ele.Clip = null;
                    if (!this.Columns.IsFrozen(rng.Column) || !this.Rows.IsFrozen(rng.Row))
                    {
                        var clip = new Rect(0, 0, rc.Width, rc.Height);
                        if (!this.Columns.IsFrozen(rng.Column))
                        {
                            var left = this.Columns.GetFrozenSize();
                            if (left > 0 && rc.X < left)
                            {
                                clip.X = left - rc.X;
                            }
                        }
                        if (!this.Rows.IsFrozen(rng.Row))
                        {
                            var top = this.Rows.GetFrozenSize();
                            if (top > 0 && rc.Y < top)
                            {
                                clip.Y = top - rc.Y;
                            }
                        }
                        if (clip.X > 0 || clip.Y > 0)
                        {
                            ele.Clip = new RectangleGeometry()
                            {
                                Rect = clip
                            };
                        }
                    }
                }

                ele.Measure(new Size(rc.Width, rc.Height));
                ele.Arrange(rc);
            }
                
            // done
            return new Size(_cols.GetTotalSize(), _rows.GetTotalSize());
        }

        static Size GetDesiredSize(FrameworkElement cell, Size maxSize)
        {
            double old1 = cell.MaxWidth;
            double old2 = cell.MaxHeight;
            cell.MaxWidth = double.PositiveInfinity;
            cell.MaxHeight = double.PositiveInfinity;
            cell.Measure(maxSize);
            var sz = cell.DesiredSize;
            cell.MaxWidth = old1;
            cell.MaxHeight = old2;
            return sz;
        }
        #endregion

        //--------------------------------------------------------------------------
        #region cell mgnt

        void CreateCell(CellRange range)
        {
            if (!_cells.ContainsKey(range))
            {
                var cell = _grid.CreateCell(this, range);
                AddCell(cell, range);
            }
        }
        void AddCell(FrameworkElement cell, CellRange range)
        {
            cell.SetValue(System.Windows.Controls.Grid.RowProperty, range.TopRow);
            cell.SetValue(System.Windows.Controls.Grid.ColumnProperty, range.LeftColumn);
            cell.SetValue(System.Windows.Controls.Grid.RowSpanProperty, Math.Abs(range.RowSpan));
            cell.SetValue(System.Windows.Controls.Grid.ColumnSpanProperty, Math.Abs(range.ColumnSpan));
            this.Children.Add(cell);
            _cells[range] = cell;
        }
        void RemoveCell(CellRange range)
        {
            FrameworkElement cell;
            if (_cells.TryGetValue(range, out cell))
            {
                _cells.Remove(range);
                this.Children.Remove(cell);
                _grid.DisposeCell(this, cell);
            }
        }
        #endregion
    }
}
