using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Media;

namespace C1.Phone.FlexGrid
{
    /// <summary>
    /// A grid that shows bound or unbound data in cells, with column and row headers, column
    /// footers, frozen rows and columns, selection, editing, merging and grouping.
    /// </summary>
    /// <remarks>
    /// The grid is made of six <see cref="GridPanel"/>s: <see cref="Cells"/> with
    /// <see cref="ColumnHeaders"/> above, <see cref="ColumnFooters"/> below, <see cref="RowHeaders"/>
    /// to the left and the <see cref="TopLeftCells"/> and <see cref="BottomLeftCells"/> corners.
    /// The header and footer panels share the columns of <see cref="Cells"/>, and the row headers
    /// share its rows.
    /// </remarks>
    [TemplatePart(Name = RootPartName, Type = typeof(Border))]
    public class C1FlexGrid : Control
    {
        //--------------------------------------------------------------------------
        #region ** fields

        const string RootPartName = "_root";
        const int ROW_HEIGHT = 40;          // default row height
        const int COL_WIDTH = 100;          // default column width
        const int ROWHDR_WIDTH = 24;        // default width of the row header column

        GridPanel _cells, _colHdrs, _rowHdrs, _topLeft, _colFtrs, _btmLeft;
        PanelHost _host;                    // lays the six panels out
        Size _viewport;                     // area of the scrollable cells, set by the last layout

        SelectionHandler _selHdl;
        EditHandler _editHdl;
        MouseHandler _mouseHdl;
        ICellFactory _cellFactory;
        IMergeManager _mergeManager = new MergeManager();
        CellFactory _defaultCellFactory = new CellFactory();
        static IValueConverter _defaultGroupHeaderConverter = new GroupHeaderText();

        ICollectionView _view;
        Type _itemType;
        List<Column> _autoColumns = new List<Column>();
        Point _scrollPos;

        bool _autoGenerateColumns = true;
        bool _isReadOnly;
        bool _showSort = true;
        bool _groupHeadersFrozen = true;
        AllowMerging _allowMerging;
        GridLinesVisibility _gridLines = GridLinesVisibility.All;
        GroupRowPosition _groupRowPosition = GroupRowPosition.AboveData;
        IValueConverter _groupHeaderConverter;
        string _childItemsPath;
        double _treeIndent = 16;
        FontWeight? _headerFontWeight;

        Brush _rowBackground, _alternatingRowBackground, _groupRowBackground, _groupRowForeground;
        Brush _cursorForeground, _selectionForeground;
        Brush _cursorBackground = new SolidColorBrush(Color.FromArgb(0xff, 0x1b, 0xa1, 0xe2));
        Brush _selectionBackground = new SolidColorBrush(Color.FromArgb(0x80, 0x1b, 0xa1, 0xe2));
        Brush _editorBackground, _editorForeground;
        Brush _gridLinesBrush = new SolidColorBrush(Color.FromArgb(0xff, 0x80, 0x80, 0x80));
        Brush _headerGridLinesBrush = new SolidColorBrush(Color.FromArgb(0xff, 0x80, 0x80, 0x80));
        Brush _colHdrBackground, _colHdrForeground, _rowHdrBackground, _rowHdrForeground;
        Brush _colHdrSelBackground = new SolidColorBrush(Color.FromArgb(0x80, 0x1b, 0xa1, 0xe2));
        Brush _rowHdrSelBackground = new SolidColorBrush(Color.FromArgb(0x80, 0x1b, 0xa1, 0xe2));
        Brush _topLeftBackground, _bottomRightBackground;

        #endregion

        //--------------------------------------------------------------------------
        #region ** ctor

        /// <summary>
        /// Creates a new <see cref="C1FlexGrid"/> with one row of column headers and one column of
        /// row headers.
        /// </summary>
        public C1FlexGrid()
        {
            DefaultStyleKey = typeof(C1FlexGrid);

            // panels: headers and footers share the columns of the cells, row headers share the rows
            _cells = new GridPanel(this, CellType.Cell, ROW_HEIGHT, COL_WIDTH);
            _colHdrs = new GridPanel(this, CellType.ColumnHeader, ROW_HEIGHT, COL_WIDTH);
            _colHdrs.Columns = _cells.Columns;
            _colHdrs.Rows.Add(new Row());
            _rowHdrs = new GridPanel(this, CellType.RowHeader, ROW_HEIGHT, ROWHDR_WIDTH);
            _rowHdrs.Rows = _cells.Rows;
            _rowHdrs.Columns.Add(new Column());
            _topLeft = new GridPanel(this, CellType.TopLeft, ROW_HEIGHT, ROWHDR_WIDTH);
            _topLeft.Rows = _colHdrs.Rows;
            _topLeft.Columns = _rowHdrs.Columns;
            _colFtrs = new GridPanel(this, CellType.ColumnFooter, ROW_HEIGHT, COL_WIDTH);
            _colFtrs.Columns = _cells.Columns;
            _btmLeft = new GridPanel(this, CellType.BottomLeft, ROW_HEIGHT, ROWHDR_WIDTH);
            _btmLeft.Rows = _colFtrs.Rows;
            _btmLeft.Columns = _rowHdrs.Columns;
            _host = new PanelHost(this);

            // helpers (EditHandler subscribes to DoubleTap, LostFocus and SelectionChanging)
            _selHdl = new SelectionHandler(this);
            _editHdl = new EditHandler(this);
            _mouseHdl = new MouseHandler(this);
        }

        /// <summary>
        /// Places the grid's panels in the template part named "_root" (a <see cref="Border"/>).
        /// </summary>
        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
            var root = GetTemplateChild(RootPartName) as Border;
            var old = _host.Parent as Border;
            if (old != null && old != root)
            {
                old.Child = null;
            }
            if (root != null)
            {
                root.Child = _host;
            }
        }

        #endregion

        //--------------------------------------------------------------------------
        #region ** data binding

        /// <summary>
        /// Identifies the <see cref="ItemsSource"/> dependency property.
        /// </summary>
        public static readonly DependencyProperty ItemsSourceProperty =
            DependencyProperty.Register("ItemsSource", typeof(IEnumerable), typeof(C1FlexGrid), new PropertyMetadata(null, OnItemsSourceChanged));

        /// <summary>
        /// Gets or sets the collection of items the grid shows, one <see cref="BoundRow"/> per item.
        /// </summary>
        /// <remarks>
        /// The items are shown through <see cref="CollectionView"/>, in its order; the rows follow
        /// the view's collection changes and the cells follow the items' property changes.
        /// </remarks>
        public IEnumerable ItemsSource
        {
            get { return (IEnumerable)GetValue(ItemsSourceProperty); }
            set { SetValue(ItemsSourceProperty, value); }
        }
        /// <summary>
        /// Gets the view over <see cref="ItemsSource"/>: the source itself when it is an
        /// <see cref="ICollectionView"/>, otherwise a <see cref="PagedCollectionView"/> over it.
        /// </summary>
        public ICollectionView CollectionView
        {
            get { return _view; }
        }
        /// <summary>
        /// Gets or sets whether setting <see cref="ItemsSource"/> adds a column for each public
        /// property of the item type, with its binding, data type and header (on by default).
        /// </summary>
        public bool AutoGenerateColumns
        {
            get { return _autoGenerateColumns; }
            set
            {
                if (value != _autoGenerateColumns)
                {
                    _autoGenerateColumns = value;
                    if (_view != null) Bind();
                }
            }
        }
        /// <summary>
        /// Gets or sets the name of the property that holds each item's child items; when set, the
        /// grid shows the items as a tree of collapsible rows.
        /// </summary>
        public string ChildItemsPath
        {
            get { return _childItemsPath; }
            set
            {
                _childItemsPath = value;
                if (_view != null) Bind();
            }
        }

        static void OnItemsSourceChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ((C1FlexGrid)d).Bind();
        }

        // follow a new source: view, item type, generated columns and rows
        void Bind()
        {
            if (_view != null)
            {
                _view.CollectionChanged -= _view_CollectionChanged;
            }
            var source = ItemsSource;
            _view = source as ICollectionView;
            if (_view == null && source != null)
            {
                _view = new PagedCollectionView(source);
            }
            if (_view != null)
            {
                _view.CollectionChanged += _view_CollectionChanged;
            }
            _itemType = GetItemType();

            // generated columns go with the source that made them
            foreach (var col in _autoColumns)
            {
                Columns.Remove(col);
            }
            _autoColumns.Clear();
            if (_autoGenerateColumns && _itemType != null)
            {
                foreach (var pi in _itemType.GetProperties(BindingFlags.Public | BindingFlags.Instance))
                {
                    if (pi.CanRead && pi.GetIndexParameters().Length == 0 && pi.Name != _childItemsPath)
                    {
                        var col = CreateColumn(pi);
                        Columns.Add(col);
                        _autoColumns.Add(col);
                    }
                }
            }
            LoadRows();
        }

        // a column bound to a property: two-way if the property can be set, enums shown by name
        static Column CreateColumn(PropertyInfo pi)
        {
            var col = new Column();
            var mode = pi.CanWrite && pi.GetSetMethod() != null ? BindingMode.TwoWay : BindingMode.OneWay;
            col.Binding = new Binding(pi.Name) { Mode = mode };
            var type = pi.PropertyType;
            var nullable = Nullable.GetUnderlyingType(type);
            if (type.IsEnum)
            {
                // exclusive list of the enum's values
                var names = new Dictionary<object, string>();
                foreach (var v in Enum.GetValues(type))
                {
                    names[v] = v.ToString();
                }
                col.ValueConverter = new ColumnValueConverter(names);
            }
            else if (nullable != null && nullable.IsEnum)
            {
                col.ValueConverter = new ColumnValueConverter(Enum.GetValues(nullable), false);
            }
            return col;
        }

        // the type of the items: from the source's IEnumerable<T>, or else from its first item
        Type GetItemType()
        {
            if (_view == null)
            {
                return null;
            }
            var source = _view.SourceCollection ?? _view;
            foreach (var itf in source.GetType().GetInterfaces())
            {
                if (itf.IsGenericType && itf.GetGenericTypeDefinition() == typeof(IEnumerable<>))
                {
                    var t = itf.GetGenericArguments()[0];
                    if (t != typeof(object))
                    {
                        return t;
                    }
                }
            }
            foreach (var item in _view)
            {
                if (item != null)
                {
                    return item.GetType();
                }
            }
            return null;
        }

        // one row per item in view order: group rows for groups, a tree with ChildItemsPath
        void LoadRows()
        {
            using (Rows.DeferNotifications())
            {
                Rows.Clear();
                if (_view != null)
                {
                    var pi = GetChildItemsPropertyInfo();
                    if (pi != null)
                    {
                        AddTreeRows(_view, pi, 0);
                    }
                    else if (_view.Groups != null && _groupRowPosition != GroupRowPosition.None)
                    {
                        foreach (CollectionViewGroup group in _view.Groups)
                        {
                            AddGroupRows(group, 0);
                        }
                    }
                    else
                    {
                        foreach (var item in _view)
                        {
                            Rows.Add(new BoundRow(item));
                        }
                    }
                }
            }
            UpdateAggregates();

            // the headers show the view's sort
            _colHdrs.Invalidate();
        }
        void AddGroupRows(CollectionViewGroup group, int level)
        {
            var gr = new GroupRow();
            gr.Group = group;
            gr.Level = level;
            bool below = _groupRowPosition == GroupRowPosition.BelowData;
            if (!below)
            {
                Rows.Add(gr);
            }
            foreach (var item in group.Items)
            {
                if (group.IsBottomLevel)
                {
                    Rows.Add(new BoundRow(item));
                }
                else
                {
                    AddGroupRows((CollectionViewGroup)item, level + 1);
                }
            }
            if (below)
            {
                Rows.Add(gr);
            }
        }
        void AddTreeRows(IEnumerable items, PropertyInfo childItems, int level)
        {
            foreach (var item in items)
            {
                // tree rows are data rows that can collapse their children
                var gr = new GroupRow();
                gr.Level = level;
                gr.IsReadOnly = false;
                gr.DataItem = item;
                Rows.Add(gr);
                var children = item != null ? childItems.GetValue(item, null) as IEnumerable : null;
                if (children != null)
                {
                    AddTreeRows(children, childItems, level + 1);
                }
            }
        }

        // rows follow the view: single adds and removes in a flat view in place, anything else reloads
        void _view_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            bool flat = _view.Groups == null && GetChildItemsPropertyInfo() == null;
            if (flat && e.Action == NotifyCollectionChangedAction.Add && e.NewItems.Count == 1 &&
                e.NewStartingIndex > -1 && e.NewStartingIndex <= Rows.Count)
            {
                Rows.Insert(e.NewStartingIndex, new BoundRow(e.NewItems[0]));
            }
            else if (flat && e.Action == NotifyCollectionChangedAction.Remove && e.OldItems.Count == 1 &&
                e.OldStartingIndex > -1 && e.OldStartingIndex < Rows.Count)
            {
                Rows.RemoveAt(e.OldStartingIndex);
            }
            else
            {
                LoadRows();
                return;
            }
            UpdateAggregates();
        }

        /// <summary>
        /// Gets the property of the item type with a given name (null if there is none).
        /// </summary>
        internal PropertyInfo GetItemProperty(string name)
        {
            return _itemType != null ? _itemType.GetProperty(name) : null;
        }
        /// <summary>
        /// Gets the property named by <see cref="ChildItemsPath"/>, or null when the grid is not a tree.
        /// </summary>
        internal PropertyInfo GetChildItemsPropertyInfo()
        {
            return string.IsNullOrEmpty(_childItemsPath) ? null : GetItemProperty(_childItemsPath);
        }

        #endregion

        //--------------------------------------------------------------------------
        #region ** panels, rows and columns

        /// <summary>
        /// Gets the panel that shows the data cells.
        /// </summary>
        public GridPanel Cells
        {
            get { return _cells; }
        }
        /// <summary>
        /// Gets the panel that shows the column headers.
        /// </summary>
        public GridPanel ColumnHeaders
        {
            get { return _colHdrs; }
        }
        /// <summary>
        /// Gets the panel that shows the row headers.
        /// </summary>
        public GridPanel RowHeaders
        {
            get { return _rowHdrs; }
        }
        /// <summary>
        /// Gets the panel in the corner above the row headers.
        /// </summary>
        public GridPanel TopLeftCells
        {
            get { return _topLeft; }
        }
        /// <summary>
        /// Gets the panel below the cells, for column footers such as aggregates (it has no rows
        /// until some are added).
        /// </summary>
        public GridPanel ColumnFooters
        {
            get { return _colFtrs; }
        }
        /// <summary>
        /// Gets the panel in the corner below the row headers.
        /// </summary>
        public GridPanel BottomLeftCells
        {
            get { return _btmLeft; }
        }
        /// <summary>
        /// Gets the rows of the grid.
        /// </summary>
        public RowCollection Rows
        {
            get { return _cells.Rows; }
        }
        /// <summary>
        /// Gets the columns of the grid.
        /// </summary>
        public ColumnCollection Columns
        {
            get { return _cells.Columns; }
        }
        /// <summary>
        /// Gets or sets the value of a data cell.
        /// </summary>
        /// <param name="row">Row index.</param>
        /// <param name="col">Column index.</param>
        public object this[int row, int col]
        {
            get { return _cells[row, col]; }
            set { _cells[row, col] = value; }
        }
        /// <summary>
        /// Checks whether a range lies within the grid's rows and columns.
        /// </summary>
        internal bool IsRangeValid(CellRange rng)
        {
            return rng.IsValid && rng.BottomRow < Rows.Count && rng.RightColumn < Columns.Count;
        }
        /// <summary>
        /// Repaints all panels.
        /// </summary>
        public void Invalidate()
        {
            foreach (var panel in Panels)
            {
                panel.Invalidate();
            }
        }

        IEnumerable<GridPanel> Panels
        {
            get { return new[] { _cells, _colHdrs, _rowHdrs, _topLeft, _colFtrs, _btmLeft }; }
        }

        #endregion

        //--------------------------------------------------------------------------
        #region ** cells and merging

        /// <summary>
        /// Gets or sets the factory that creates the cells (null for the default <see cref="FlexGrid.CellFactory"/>).
        /// </summary>
        public ICellFactory CellFactory
        {
            get { return _cellFactory; }
            set
            {
                _cellFactory = value;
                Invalidate();
            }
        }
        /// <summary>
        /// Gets or sets the object that decides which cells merge (a <see cref="FlexGrid.MergeManager"/> by default).
        /// </summary>
        public IMergeManager MergeManager
        {
            get { return _mergeManager; }
            set
            {
                _mergeManager = value;
                Invalidate();
            }
        }
        /// <summary>
        /// Gets or sets which parts of the grid merge adjacent cells with equal values.
        /// </summary>
        public AllowMerging AllowMerging
        {
            get { return _allowMerging; }
            set
            {
                _allowMerging = value;
                Invalidate();
            }
        }
        /// <summary>
        /// Gets the cell factory in use.
        /// </summary>
        internal ICellFactory GetCellFactory()
        {
            return _cellFactory ?? _defaultCellFactory;
        }
        internal FrameworkElement CreateCell(GridPanel panel, CellRange rng)
        {
            return GetCellFactory().CreateCell(this, panel.CellType, rng);
        }
        internal void DisposeCell(GridPanel panel, FrameworkElement cell)
        {
            GetCellFactory().DisposeCell(this, panel.CellType, cell);
        }
        /// <summary>
        /// Gets the range a cell is merged into: group rows always span their empty columns, other
        /// cells merge only where <see cref="AllowMerging"/> allows it for their panel.
        /// </summary>
        internal CellRange GetMergedRange(GridPanel panel, CellRange rng)
        {
            if (_mergeManager == null || !rng.IsValid || rng.Row >= panel.Rows.Count || rng.Column >= panel.Columns.Count)
            {
                return rng;
            }
            AllowMerging flag = AllowMerging.None;
            switch (panel.CellType)
            {
                case CellType.Cell:
                    flag = AllowMerging.Cells;
                    break;
                case CellType.ColumnHeader:
                    flag = AllowMerging.ColumnHeaders;
                    break;
                case CellType.RowHeader:
                    flag = AllowMerging.RowHeaders;
                    break;
                case CellType.TopLeft:
                    flag = AllowMerging.AllHeaders;
                    break;
            }
            if (panel.CellType == CellType.Cell && panel.Rows[rng.Row] is GroupRow || (_allowMerging & flag) != 0)
            {
                return _mergeManager.GetMergedRange(this, panel.CellType, rng);
            }
            return rng;
        }

        #endregion

        //--------------------------------------------------------------------------
        #region ** grouping, aggregates and sorting

        /// <summary>
        /// Gets or sets whether group rows go above or below their items, or are not shown.
        /// </summary>
        public GroupRowPosition GroupRowPosition
        {
            get { return _groupRowPosition; }
            set
            {
                _groupRowPosition = value;
                if (_view != null) LoadRows();
            }
        }
        /// <summary>
        /// Gets or sets the converter that gives a group row's header text from its
        /// <see cref="CollectionViewGroup"/> (the converter parameter is the <see cref="GroupRow"/>).
        /// By default the header is the group's name and item count.
        /// </summary>
        public IValueConverter GroupHeaderConverter
        {
            get { return _groupHeaderConverter ?? _defaultGroupHeaderConverter; }
            set
            {
                _groupHeaderConverter = value;
                Invalidate();
            }
        }
        /// <summary>
        /// Gets or sets whether group rows stay in place when the grid scrolls horizontally.
        /// </summary>
        public bool AreRowGroupHeadersFrozen
        {
            get { return _groupHeadersFrozen; }
            set
            {
                _groupHeadersFrozen = value;
                Invalidate();
            }
        }
        /// <summary>
        /// Gets or sets the indent of each outline level.
        /// </summary>
        public double TreeIndent
        {
            get { return _treeIndent; }
            set
            {
                _treeIndent = value;
                Invalidate();
            }
        }
        /// <summary>
        /// Collapses the group rows at or below a level and expands the others.
        /// </summary>
        /// <param name="level">First level to collapse.</param>
        public void CollapseGroupsToLevel(int level)
        {
            // deepest groups first, so an expanding group finds its collapsed sub-groups already done
            for (int lvl = Rows.MaxGroupLevel; lvl > -1; lvl--)
            {
                foreach (var row in Rows)
                {
                    var gr = row as GroupRow;
                    if (gr != null && gr.Level == lvl)
                    {
                        gr.IsCollapsed = lvl >= level;
                    }
                }
            }
        }
        /// <summary>
        /// Recomputes the aggregate (<see cref="Column.GroupAggregate"/>) of a column in its group
        /// rows and in the column footers; with no aggregate, those cells are cleared.
        /// </summary>
        /// <param name="col">Column to update.</param>
        public void UpdateFooterAggregates(Column col)
        {
            int c = col.Index;
            var agg = col.GroupAggregate;
            if (c < 0)
            {
                return;
            }
            foreach (var row in Rows)
            {
                var gr = row as GroupRow;
                if (gr != null && gr.Group != null)
                {
                    var rng = gr.GetCellRange();
                    gr[col] = agg == Aggregate.None ? (object)null : Tally.GetValue(this, agg, new CellRange(rng.TopRow, c, rng.BottomRow, c));
                }
            }
            if (Rows.Count > 0)
            {
                var value = agg == Aggregate.None ? (object)null : Tally.GetValue(this, agg, new CellRange(0, c, Rows.Count - 1, c));
                foreach (var footer in _colFtrs.Rows)
                {
                    _colFtrs[footer.Index, col] = value;
                }
            }
        }
        void UpdateAggregates()
        {
            // columns without an aggregate keep what their footers were given
            foreach (var col in Columns)
            {
                if (col.GroupAggregate != Aggregate.None)
                {
                    UpdateFooterAggregates(col);
                }
            }
        }
        /// <summary>
        /// Tells whether a cell counts in aggregates: cells of visible data rows do, group rows don't.
        /// </summary>
        internal bool IncludeInAggregate(Row row, Column col)
        {
            return row.Visible && !(row is GroupRow && row.DataItem == null);
        }
        /// <summary>
        /// Gets or sets whether the column headers show the sort direction of the view.
        /// </summary>
        public bool ShowSort
        {
            get { return _showSort; }
            set
            {
                _showSort = value;
                Invalidate();
            }
        }
        /// <summary>
        /// Gets the direction in which the view is sorted by a column, or null.
        /// </summary>
        /// <param name="col">Column index.</param>
        public ListSortDirection? GetColumnSort(int col)
        {
            if (_view != null && col > -1 && col < Columns.Count)
            {
                var name = Columns[col].BoundPropertyName;
                foreach (var sd in _view.SortDescriptions)
                {
                    if (sd.PropertyName == name)
                    {
                        return sd.Direction;
                    }
                }
            }
            return null;
        }

        // default group header: the group's name and item count
        class GroupHeaderText : IValueConverter
        {
            public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
            {
                var group = value as CollectionViewGroup;
                return group == null ? value : string.Format(culture, "{0} ({1} items)", group.Name, group.ItemCount);
            }
            public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
            {
                throw new NotSupportedException();
            }
        }

        #endregion

        //--------------------------------------------------------------------------
        #region ** selection

        /// <summary>
        /// Gets or sets which cells a selection covers.
        /// </summary>
        public SelectionMode SelectionMode
        {
            get { return _selHdl.SelectionMode; }
            set { _selHdl.SelectionMode = value; }
        }
        /// <summary>
        /// Gets or sets the selected range: Row/Column is the cursor cell, Row2/Column2 the anchor.
        /// Setting it scrolls the cursor cell into view.
        /// </summary>
        public CellRange Selection
        {
            get { return _selHdl.Selection; }
            set { _selHdl.Selection = value; }
        }
        /// <summary>
        /// Selects a cell and scrolls it into view.
        /// </summary>
        public void Select(int row, int col)
        {
            Select(row, col, true);
        }
        /// <summary>
        /// Selects a cell.
        /// </summary>
        /// <param name="row">Row index.</param>
        /// <param name="col">Column index.</param>
        /// <param name="scrollIntoView">Whether to scroll the cell into view.</param>
        public void Select(int row, int col, bool scrollIntoView)
        {
            _selHdl.Select(row, col, row, col, scrollIntoView);
        }
        /// <summary>
        /// Selects a range of cells; a negative index keeps that corner as it is.
        /// </summary>
        /// <param name="row">Cursor row.</param>
        /// <param name="col">Cursor column.</param>
        /// <param name="row2">Anchor row.</param>
        /// <param name="col2">Anchor column.</param>
        /// <param name="scrollIntoView">Whether to scroll the cursor cell into view.</param>
        public void Select(int row, int col, int row2, int col2, bool scrollIntoView)
        {
            _selHdl.Select(row, col, row2, col2, scrollIntoView);
        }
        internal SelectedState GetSelectedState(CellRange rng)
        {
            return _selHdl.GetSelectedState(rng);
        }
        /// <summary>
        /// Nothing to do: the selected rows and columns are read from the selection and the rows'
        /// and columns' Selected flags whenever they are asked for.
        /// </summary>
        internal void UpdateSelectedItems()
        {
        }
        /// <summary>
        /// Gets the range of cells in view.
        /// </summary>
        internal CellRange ViewRange
        {
            get { return _cells.ViewRange; }
        }

        #endregion

        //--------------------------------------------------------------------------
        #region ** scrolling and hit testing

        /// <summary>
        /// Gets or sets the scroll offsets of the cells (zero or negative). Values beyond the
        /// content are clamped.
        /// </summary>
        public Point ScrollPosition
        {
            get { return _scrollPos; }
            set
            {
                value.X = Math.Max(Math.Min(0, value.X), Math.Min(0, _viewport.Width - Columns.GetTotalSize()));
                value.Y = Math.Max(Math.Min(0, value.Y), Math.Min(0, _viewport.Height - Rows.GetTotalSize()));
                if (value != _scrollPos)
                {
                    _scrollPos = value;
                    _cells.ScrollPosition = value;
                    _colHdrs.ScrollPosition = new Point(value.X, 0);
                    _colFtrs.ScrollPosition = new Point(value.X, 0);
                    _rowHdrs.ScrollPosition = new Point(0, value.Y);
                }
            }
        }
        /// <summary>
        /// Scrolls so that a cell is in view (frozen rows and columns are always in view).
        /// </summary>
        /// <param name="row">Row index (-1 to keep the vertical position).</param>
        /// <param name="col">Column index (-1 to keep the horizontal position).</param>
        public void ScrollIntoView(int row, int col)
        {
            var pt = _scrollPos;
            if (col > -1 && col < Columns.Count && !Columns.IsFrozen(col) && _viewport.Width > 0)
            {
                pt.X = -ScrollOffset(-pt.X, Columns.GetItemPosition(col), Columns.GetItemSize(col), Columns.GetFrozenSize(), _viewport.Width);
            }
            if (row > -1 && row < Rows.Count && !Rows.IsFrozen(row) && _viewport.Height > 0)
            {
                pt.Y = -ScrollOffset(-pt.Y, Rows.GetItemPosition(row), Rows.GetItemSize(row), Rows.GetFrozenSize(), _viewport.Height);
            }
            ScrollPosition = pt;
        }
        // the smallest change of offset that shows [pos, pos + size) between the frozen part and the end of the view
        static double ScrollOffset(double offset, double pos, double size, double frozen, double view)
        {
            if (pos + size > view + offset)
            {
                offset = pos + size - view;
            }
            if (pos < frozen + offset)
            {
                offset = pos - frozen;
            }
            return offset;
        }
        /// <summary>
        /// Gets information about the cell under a gesture.
        /// </summary>
        public HitTestInfo HitTest(C1GestureEventArgs e)
        {
            return new HitTestInfo(this, null, e, new Point());
        }
        /// <summary>
        /// Gets information about the cell at a point of the grid.
        /// </summary>
        /// <param name="pt">Point relative to the grid.</param>
        public HitTestInfo HitTest(Point pt)
        {
            // the panel under the point is found as for a tap there: none (CellType.None) outside
            // the grid or past its last row or column
            var e = new C1GestureEventArgs();
            e.SetPosition(this, pt);
            return new HitTestInfo(this, null, e, pt);
        }

        #endregion

        //--------------------------------------------------------------------------
        #region ** editing and keys

        /// <summary>
        /// Gets or sets whether the grid refuses all editing.
        /// </summary>
        public bool IsReadOnly
        {
            get { return _isReadOnly; }
            set { _isReadOnly = value; }
        }
        /// <summary>
        /// Gets the element that edits the current cell, or null when no cell is being edited.
        /// </summary>
        public FrameworkElement ActiveEditor
        {
            get { return _editHdl.ActiveEditor; }
        }
        /// <summary>
        /// Starts editing a cell.
        /// </summary>
        /// <param name="fullEdit">Whether the cursor keys move within the editor rather than leave the cell.</param>
        /// <param name="row">Row index.</param>
        /// <param name="col">Column index.</param>
        /// <returns>True if an editor was opened.</returns>
        public bool StartEditing(bool fullEdit, int row, int col)
        {
            return _editHdl.StartEditing(fullEdit, row, col);
        }
        /// <summary>
        /// Starts editing the cursor cell.
        /// </summary>
        /// <param name="fullEdit">Whether the cursor keys move within the editor rather than leave the cell.</param>
        /// <returns>True if an editor was opened.</returns>
        public bool StartEditing(bool fullEdit)
        {
            var sel = Selection;
            return StartEditing(fullEdit, sel.Row, sel.Column);
        }
        /// <summary>
        /// Ends the current edit.
        /// </summary>
        /// <param name="cancel">Whether to undo the changes.</param>
        /// <returns>False if the edit could not end.</returns>
        public bool FinishEditing(bool cancel)
        {
            return _editHdl.FinishEditing(cancel);
        }
        /// <summary>
        /// Moves the selection with the navigation keys (arrows, Home, End, PageUp, PageDown, Tab
        /// and Enter; Shift extends the selection).
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            HandleKeyDown(e);
        }
        internal void HandleKeyDown(KeyEventArgs e)
        {
            if (e.Handled)
            {
                return;
            }
            bool shift = (Keyboard.Modifiers & ModifierKeys.Shift) != 0;
            SelMove rowMove = SelMove.None, colMove = SelMove.None;
            switch (e.Key)
            {
                case Key.Up: rowMove = SelMove.Previous; break;
                case Key.Down: rowMove = SelMove.Next; break;
                case Key.Left: colMove = SelMove.Previous; break;
                case Key.Right: colMove = SelMove.Next; break;
                case Key.Home: colMove = SelMove.Home; break;
                case Key.End: colMove = SelMove.End; break;
                case Key.PageUp: rowMove = SelMove.PreviousPage; break;
                case Key.PageDown: rowMove = SelMove.NextPage; break;
                case Key.Enter: rowMove = SelMove.Next; break;
                case Key.Tab: rowMove = shift ? SelMove.PreviousCell : SelMove.NextCell; break;
                default: return;
            }
            // no move without a cursor cell to start from
            if (!IsRangeValid(Selection))
            {
                return;
            }
            double page = Math.Max(0, _viewport.Height - Rows.GetFrozenSize());
            _selHdl.MoveSelection(rowMove, colMove, shift && e.Key != Key.Tab, page);
            e.Handled = true;
        }

        #endregion

        //--------------------------------------------------------------------------
        #region ** events

        /// <summary>
        /// Occurs when a cell is tapped.
        /// </summary>
        public new event EventHandler<C1GestureEventArgs> Tap;
        /// <summary>
        /// Occurs when a cell is tapped twice (a double tap on the cursor cell starts editing).
        /// </summary>
        public new event EventHandler<C1GestureEventArgs> DoubleTap;
        /// <summary>
        /// Occurs before the selection changes; the change can be cancelled.
        /// </summary>
        public event EventHandler<CellRangeEventArgs> SelectionChanging;
        /// <summary>
        /// Occurs after the selection changed.
        /// </summary>
        public event EventHandler<CellRangeEventArgs> SelectionChanged;
        /// <summary>
        /// Occurs before a cell goes into edit mode; the edit can be cancelled.
        /// </summary>
        public event EventHandler<CellEditEventArgs> BeginningEdit;
        /// <summary>
        /// Occurs when the editor of a cell has been created.
        /// </summary>
        public event EventHandler<CellEditEventArgs> PrepareCellForEdit;
        /// <summary>
        /// Occurs before a cell edit ends; setting Cancel undoes the edit.
        /// </summary>
        public event EventHandler<CellEditEventArgs> CellEditEnding;
        /// <summary>
        /// Occurs after a cell edit ended.
        /// </summary>
        public event EventHandler<CellEditEventArgs> CellEditEnded;
        /// <summary>
        /// Occurs before the edits of a row are committed; the commit can be cancelled.
        /// </summary>
        public event EventHandler<CellEditEventArgs> RowEditEnding;
        /// <summary>
        /// Occurs after the edits of a row were committed or cancelled.
        /// </summary>
        public event EventHandler<CellEditEventArgs> RowEditEnded;
        /// <summary>
        /// Occurs before a group row collapses or expands; the change can be cancelled.
        /// </summary>
        public event EventHandler<CellRangeEventArgs> GroupCollapsedChanging;
        /// <summary>
        /// Occurs after a group row collapsed or expanded.
        /// </summary>
        public event EventHandler<CellRangeEventArgs> GroupCollapsedChanged;

        internal void OnTap(C1GestureEventArgs e) { Raise(Tap, e); }
        internal void OnDoubleTap(C1GestureEventArgs e) { Raise(DoubleTap, e); }
        internal void OnSelectionChanging(CellRangeEventArgs e) { Raise(SelectionChanging, e); }
        internal void OnSelectionChanged(CellRangeEventArgs e) { Raise(SelectionChanged, e); }
        internal void OnBeginningEdit(CellEditEventArgs e) { Raise(BeginningEdit, e); }
        internal void OnPrepareCellForEdit(CellEditEventArgs e) { Raise(PrepareCellForEdit, e); }
        internal void OnCellEditEnding(CellEditEventArgs e) { Raise(CellEditEnding, e); }
        internal void OnCellEditEnded(CellEditEventArgs e) { Raise(CellEditEnded, e); }
        internal void OnRowEditEnding(CellEditEventArgs e) { Raise(RowEditEnding, e); }
        internal void OnRowEditEnded(CellEditEventArgs e) { Raise(RowEditEnded, e); }
        internal void OnGroupCollapsedChanging(CellRangeEventArgs e) { Raise(GroupCollapsedChanging, e); }
        internal void OnGroupCollapsedChanged(CellRangeEventArgs e) { Raise(GroupCollapsedChanged, e); }

        void Raise<T>(EventHandler<T> handler, T e)
        {
            if (handler != null)
            {
                handler(this, e);
            }
        }

        #endregion

        //--------------------------------------------------------------------------
        #region ** appearance

        /// <summary>
        /// Gets or sets the background of the data rows (null: none).
        /// </summary>
        public Brush RowBackground { get { return _rowBackground; } set { SetBrush(ref _rowBackground, value); } }
        /// <summary>
        /// Gets or sets the background of every other data row (null: same as <see cref="RowBackground"/>).
        /// </summary>
        public Brush AlternatingRowBackground { get { return _alternatingRowBackground; } set { SetBrush(ref _alternatingRowBackground, value); } }
        /// <summary>
        /// Gets or sets the background of group rows (null: as data rows).
        /// </summary>
        public Brush GroupRowBackground { get { return _groupRowBackground; } set { SetBrush(ref _groupRowBackground, value); } }
        /// <summary>
        /// Gets or sets the text colour of group rows (null: the grid's foreground).
        /// </summary>
        public Brush GroupRowForeground { get { return _groupRowForeground; } set { SetBrush(ref _groupRowForeground, value); } }
        /// <summary>
        /// Gets or sets the background of the cursor cell (blue by default; null: no change).
        /// </summary>
        public Brush CursorBackground { get { return _cursorBackground; } set { SetBrush(ref _cursorBackground, value); } }
        /// <summary>
        /// Gets or sets the text colour of the cursor cell (null: <see cref="SelectionForeground"/>).
        /// </summary>
        public Brush CursorForeground { get { return _cursorForeground; } set { SetBrush(ref _cursorForeground, value); } }
        /// <summary>
        /// Gets or sets the background of selected cells (half-transparent blue by default; null: no change).
        /// </summary>
        public Brush SelectionBackground { get { return _selectionBackground; } set { SetBrush(ref _selectionBackground, value); } }
        /// <summary>
        /// Gets or sets the text colour of selected cells (null: no change).
        /// </summary>
        public Brush SelectionForeground { get { return _selectionForeground; } set { SetBrush(ref _selectionForeground, value); } }
        /// <summary>
        /// Gets or sets the background of the cell being edited (null: as the cell).
        /// </summary>
        public Brush EditorBackground { get { return _editorBackground; } set { SetBrush(ref _editorBackground, value); } }
        /// <summary>
        /// Gets or sets the text colour of the cell being edited (null: the cursor or selection colour).
        /// </summary>
        public Brush EditorForeground { get { return _editorForeground; } set { SetBrush(ref _editorForeground, value); } }
        /// <summary>
        /// Gets or sets the colour of the lines between data cells.
        /// </summary>
        public Brush GridLinesBrush { get { return _gridLinesBrush; } set { SetBrush(ref _gridLinesBrush, value); } }
        /// <summary>
        /// Gets or sets the colour of the lines between header cells.
        /// </summary>
        public Brush HeaderGridLinesBrush { get { return _headerGridLinesBrush; } set { SetBrush(ref _headerGridLinesBrush, value); } }
        /// <summary>
        /// Gets or sets the background of the column headers.
        /// </summary>
        public Brush ColumnHeaderBackground { get { return _colHdrBackground; } set { SetBrush(ref _colHdrBackground, value); } }
        /// <summary>
        /// Gets or sets the text colour of the column headers.
        /// </summary>
        public Brush ColumnHeaderForeground { get { return _colHdrForeground; } set { SetBrush(ref _colHdrForeground, value); } }
        /// <summary>
        /// Gets or sets the background of the headers of columns with selected cells (half-transparent blue by default; null: no change).
        /// </summary>
        public Brush ColumnHeaderSelectedBackground { get { return _colHdrSelBackground; } set { SetBrush(ref _colHdrSelBackground, value); } }
        /// <summary>
        /// Gets or sets the background of the row headers.
        /// </summary>
        public Brush RowHeaderBackground { get { return _rowHdrBackground; } set { SetBrush(ref _rowHdrBackground, value); } }
        /// <summary>
        /// Gets or sets the text colour of the row headers.
        /// </summary>
        public Brush RowHeaderForeground { get { return _rowHdrForeground; } set { SetBrush(ref _rowHdrForeground, value); } }
        /// <summary>
        /// Gets or sets the background of the headers of rows with selected cells (half-transparent blue by default; null: no change).
        /// </summary>
        public Brush RowHeaderSelectedBackground { get { return _rowHdrSelBackground; } set { SetBrush(ref _rowHdrSelBackground, value); } }
        /// <summary>
        /// Gets or sets the background of the top left corner.
        /// </summary>
        public Brush TopLeftCellBackground { get { return _topLeftBackground; } set { SetBrush(ref _topLeftBackground, value); } }
        /// <summary>
        /// Gets or sets the background of the bottom right corner.
        /// </summary>
        public Brush BottomRightCellBackground { get { return _bottomRightBackground; } set { SetBrush(ref _bottomRightBackground, value); } }
        /// <summary>
        /// Gets or sets the font weight of header text (null: as the cells).
        /// </summary>
        public FontWeight? HeaderFontWeight
        {
            get { return _headerFontWeight; }
            set
            {
                _headerFontWeight = value;
                Invalidate();
            }
        }
        /// <summary>
        /// Gets or sets which lines are drawn between data cells.
        /// </summary>
        public GridLinesVisibility GridLinesVisibility
        {
            get { return _gridLines; }
            set
            {
                _gridLines = value;
                Invalidate();
            }
        }

        void SetBrush(ref Brush field, Brush value)
        {
            field = value;
            Invalidate();
        }

        #endregion

        //--------------------------------------------------------------------------
        #region ** static helpers

        /// <summary>
        /// Converts a value to a column's <see cref="Column.DataType"/>; false if it does not convert.
        /// </summary>
        internal static bool TryChangeType(Column col, ref object value)
        {
            var type = col.DataType;
            if (type == null || value == null || type.IsInstanceOfType(value))
            {
                return true;
            }
            var t = Nullable.GetUnderlyingType(type) ?? type;
            try
            {
                var s = value as string;
                if (s != null && s.Length == 0 && IsNullable(type))
                {
                    value = null;
                }
                else if (t.IsEnum)
                {
                    value = s != null ? Enum.Parse(t, s, true) : Enum.ToObject(t, value);
                }
                else
                {
                    value = Convert.ChangeType(value, t, GetCultureInfo());
                }
                return true;
            }
            catch (Exception x) when (x is FormatException || x is InvalidCastException || x is OverflowException || x is ArgumentException)
            {
                return false;
            }
        }
        /// <summary>
        /// Gets the culture used to parse and format values.
        /// </summary>
        internal static CultureInfo GetCultureInfo()
        {
            return CultureInfo.CurrentCulture;
        }
        /// <summary>
        /// Checks whether a type (or the type inside a nullable) is a number type.
        /// </summary>
        internal static bool IsNumeric(Type t)
        {
            if (t == null)
            {
                return false;
            }
            t = Nullable.GetUnderlyingType(t) ?? t;
            if (t.IsEnum)
            {
                return false;
            }
            switch (Type.GetTypeCode(t))
            {
                case TypeCode.SByte:
                case TypeCode.Byte:
                case TypeCode.Int16:
                case TypeCode.UInt16:
                case TypeCode.Int32:
                case TypeCode.UInt32:
                case TypeCode.Int64:
                case TypeCode.UInt64:
                case TypeCode.Single:
                case TypeCode.Double:
                case TypeCode.Decimal:
                    return true;
            }
            return false;
        }
        /// <summary>
        /// Checks whether a type is a <see cref="Nullable{T}"/>.
        /// </summary>
        internal static bool IsNullable(Type t)
        {
            return t != null && Nullable.GetUnderlyingType(t) != null;
        }

        #endregion

        //--------------------------------------------------------------------------
        #region ** layout

        // lays the six panels out: headers take the size of their rows and columns, the cells the rest
        class PanelHost : Panel
        {
            C1FlexGrid _grid;
            static Brush _transparent = new SolidColorBrush(Colors.Transparent);

            internal PanelHost(C1FlexGrid grid)
            {
                _grid = grid;
                foreach (var panel in grid.Panels)
                {
                    // a background makes the whole panel hit-testable, empty cells included
                    panel.Background = _transparent;
                    Children.Add(panel);
                }
            }
            protected override Size MeasureOverride(Size availableSize)
            {
                var g = _grid;
                double hdrW = g._rowHdrs.Columns.GetTotalSize();
                double hdrH = g._colHdrs.Rows.GetTotalSize();
                double ftrH = g._colFtrs.Rows.GetTotalSize();
                var view = new Size(
                    Math.Max(0, availableSize.Width - hdrW),
                    Math.Max(0, availableSize.Height - hdrH - ftrH));

                // star columns share the width of the view
                if (!double.IsInfinity(view.Width))
                {
                    g.Columns.Update();
                    g.Columns.UpdateStarSizes(view.Width);
                }
                g._cells.Measure(view);
                g._colHdrs.Measure(new Size(view.Width, hdrH));
                g._colFtrs.Measure(new Size(view.Width, ftrH));
                g._rowHdrs.Measure(new Size(hdrW, view.Height));
                g._topLeft.Measure(new Size(hdrW, hdrH));
                g._btmLeft.Measure(new Size(hdrW, ftrH));
                return new Size(hdrW + g._cells.DesiredSize.Width, hdrH + g._cells.DesiredSize.Height + ftrH);
            }
            protected override Size ArrangeOverride(Size finalSize)
            {
                var g = _grid;
                double hdrW = Math.Min(g._rowHdrs.Columns.GetTotalSize(), finalSize.Width);
                double hdrH = Math.Min(g._colHdrs.Rows.GetTotalSize(), finalSize.Height);
                double ftrH = Math.Min(g._colFtrs.Rows.GetTotalSize(), finalSize.Height - hdrH);
                g._viewport = new Size(finalSize.Width - hdrW, finalSize.Height - hdrH - ftrH);

                // footers follow the last row when the rows do not fill the view
                double ftrTop = hdrH + Math.Min(g._viewport.Height, g.Rows.GetTotalSize());
                g._topLeft.Arrange(new Rect(0, 0, hdrW, hdrH));
                g._colHdrs.Arrange(new Rect(hdrW, 0, g._viewport.Width, hdrH));
                g._rowHdrs.Arrange(new Rect(0, hdrH, hdrW, g._viewport.Height));
                g._cells.Arrange(new Rect(hdrW, hdrH, g._viewport.Width, g._viewport.Height));
                g._btmLeft.Arrange(new Rect(0, ftrTop, hdrW, ftrH));
                g._colFtrs.Arrange(new Rect(hdrW, ftrTop, g._viewport.Width, ftrH));

                // a larger view may leave the scroll position beyond the content
                g.ScrollPosition = g._scrollPos;
                return finalSize;
            }
        }

        #endregion
    }
}
