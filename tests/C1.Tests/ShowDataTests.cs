/*
 * Lays grids out directly with Measure, Arrange and UpdateLayout at a chosen size, with no page
 * around them. The tests check the text of cell elements in the cell and header panels. A bound
 * ObservableCollection of Item gives one column per property, with headers split at capital
 * letters. Items added later, and renamed items, show after the next layout. Unbound grids store
 * values by column type, star columns share the width left within their limits, and frozen rows
 * and columns keep their place. The constructor sets the invariant culture so numbers format alike
 * on every machine.
 */
using System;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using C1.Phone.FlexGrid;
using Xunit;

namespace C1.Tests
{
    // The grid shows bound and unbound data: cells are laid out by the grid's panels at a given size.
    public class ShowDataTests
    {
        public enum Kind { Fruit, Vegetable }

        /// <summary>
        /// Only Name's setter raises PropertyChanged; the other properties give no notice when set.
        /// </summary>
        public class Item : System.ComponentModel.INotifyPropertyChanged
        {
            string _name;
            public string Name { get { return _name; } set { _name = value; Changed("Name"); } }
            public double UnitPrice { get; set; }
            public bool InStock { get; set; }
            public Kind Kind { get; set; }
            public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
            void Changed(string name) { if (PropertyChanged != null) PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(name)); }
        }

        public ShowDataTests()
        {
            // With the invariant culture, "n2" writes 1.5 as "1.50", with a point as the decimal
            // separator.
            CultureInfo.CurrentCulture = CultureInfo.InvariantCulture;
        }

        /// <summary>
        /// The default size is 480x800; the star-column test passes a narrower width to reach the
        /// min and max limits.
        /// </summary>
        static void Layout(C1FlexGrid grid, double width = 480, double height = 800)
        {
            grid.Measure(new Size(width, height));
            grid.Arrange(new Rect(0, 0, width, height));
            grid.UpdateLayout();
        }

        // the text shown by a cell element: its first TextBlock
        static string Text(GridPanel panel, int row, int col)
        {
            // Fails the test at once when the cell has no element, rather than returning null
            // text.
            var cell = panel.GetCellElement(new CellRange(row, col));
            Assert.NotNull(cell);
            // Only the first TextBlock found is read; the rest are ignored.
            foreach (var tb in C1.Util.Util.GetChildrenOfType<TextBlock>(cell))
                return tb.Text;
            return null;
        }

        [Fact]
        public void BoundItemsShowUnderTheirHeadersAndFollowTheSource()
        {
            var items = new ObservableCollection<Item>
            {
                new Item { Name = "Apple", UnitPrice = 1.5, InStock = true, Kind = Kind.Fruit },
                new Item { Name = "Leek", UnitPrice = 0.25, Kind = Kind.Vegetable },
            };
            var grid = new C1FlexGrid { ItemsSource = items };
            // Generated columns are looked up by property name. "n2" gives two decimals, so 1.5
            // shows as "1.50" and 0.25 as "0.25".
            grid.Columns["UnitPrice"].Format = "n2";
            Layout(grid);

            Assert.Equal(new[] { "Name", "Unit Price", "In Stock", "Kind" },
                new[] { Text(grid.ColumnHeaders, 0, 0), Text(grid.ColumnHeaders, 0, 1), Text(grid.ColumnHeaders, 0, 2), Text(grid.ColumnHeaders, 0, 3) });
            Assert.Equal("Apple", Text(grid.Cells, 0, 0));
            Assert.Equal("1.50", Text(grid.Cells, 0, 1));
            Assert.Equal("0.25", Text(grid.Cells, 1, 1));
            // An enum value shows by its name.
            Assert.Equal("Vegetable", Text(grid.Cells, 1, 3));
            // The bool column shows a CheckBox, checked for Apple's InStock of true.
            var check = C1.Util.Util.GetFirstChildOfType<CheckBox>(grid.Cells.GetCellElement(new CellRange(0, 2)));
            Assert.True(check.IsChecked);

            items.Add(new Item { Name = "Pear", UnitPrice = 2 });
            // The added item becomes a third row. The rename reaches the grid through Name's
            // PropertyChanged event.
            items[0].Name = "Apricot";
            Layout(grid);
            Assert.Equal(3, grid.Rows.Count);
            Assert.Equal("Pear", Text(grid.Cells, 2, 0));
            Assert.Equal("2.00", Text(grid.Cells, 2, 1));
            Assert.Equal("Apricot", Text(grid.Cells, 0, 0));
        }

        [Fact]
        public void UnboundValuesAreStoredByTheStorageRulesAndShown()
        {
            var grid = new C1FlexGrid();
            grid.Columns.Add(new Column { ColumnName = "Text" });
            grid.Columns.Add(new Column { ColumnName = "Count", DataType = typeof(int) });
            grid.Rows.Add(new Row());
            grid.Rows.Add(new Row());

            grid[0, 0] = "12";      // numbers in text are parsed
            grid[1, 0] = "abc";     // other text stays text
            grid[0, 1] = "7";       // typed columns convert
            grid[1, 1] = "x";       // ...or refuse
            grid.ColumnHeaders[0, 1] = "How many";
            grid.RowHeaders[1, 0] = "B";
            Layout(grid);

            // "12" in an untyped column is stored as the int 12, but it is still shown as "12".
            Assert.Equal(12, grid[0, 0]);
            Assert.Equal("abc", grid[1, 0]);
            Assert.Equal(7, grid[0, 1]);
            // "x" cannot convert to int, so the cell stays null.
            Assert.Null(grid[1, 1]);
            Assert.Equal("12", Text(grid.Cells, 0, 0));
            Assert.Equal("abc", Text(grid.Cells, 1, 0));
            // A header given no value shows the column's ColumnName.
            Assert.Equal("Text", Text(grid.ColumnHeaders, 0, 0));
            Assert.Equal("How many", Text(grid.ColumnHeaders, 0, 1));
            Assert.Equal("B", Text(grid.RowHeaders, 1, 0));

            grid[1, 0] = "def";
            Layout(grid);
            Assert.Equal("def", Text(grid.Cells, 1, 0));
        }

        [Fact]
        public void StarColumnsShareTheWidthLeftWithinTheirLimits()
        {
            var grid = new C1FlexGrid();
            grid.Columns.Add(new Column { Width = new GridLength(100) });
            grid.Columns.Add(new Column { Width = new GridLength(1, GridUnitType.Star) });
            grid.Columns.Add(new Column { Width = new GridLength(2, GridUnitType.Star) });
            grid.Rows.Add(new Row());
            Layout(grid);

            // 480 - 24 (row headers) - 100 = 356 for 3 stars: 118 each, the 2 pixels left go one per column
            Assert.Equal(119, grid.Columns[1].ActualWidth);
            Assert.Equal(237, grid.Columns[2].ActualWidth);
            Assert.Equal(237, grid.Cells.GetCellElement(new CellRange(0, 2)).ActualWidth);

            grid.Columns[2].MaxWidth = 150;
            grid.Columns[1].MinWidth = 130;
            Layout(grid, 300);
            // 300 - 124 = 176 for 3 stars: 58 each and 2 left over, then the limits
            Assert.Equal(130, grid.Columns[1].ActualWidth);
            Assert.Equal(117, grid.Columns[2].ActualWidth);
            // Back at 480 wide, column 2's share would be 237, so MaxWidth caps it at 150.
            Layout(grid);
            Assert.Equal(150, grid.Columns[2].ActualWidth);
        }

        [Fact]
        public void FrozenColumnsAndRowsStayWhileTheRestScrolls()
        {
            var grid = new C1FlexGrid();
            for (int c = 0; c < 10; c++) grid.Columns.Add(new Column { Width = new GridLength(100) });
            for (int r = 0; r < 40; r++) grid.Rows.Add(new Row());
            grid.Columns.Frozen = 1;
            grid.Rows.Frozen = 1;
            Layout(grid);

            grid.ScrollPosition = new Point(-250, -400);
            Layout(grid);

            var frozen = grid.Cells.GetCellElement(new CellRange(0, 0));
            // The frozen cell stays at the panel's origin whatever the scroll.
            Assert.Equal(new Point(0, 0), frozen.TransformToVisual(grid.Cells).Transform(new Point()));
            // column 3 starts at 300 - 250 = 50, under the frozen column, and is clipped to what shows
            var cell = grid.Cells.GetCellElement(new CellRange(0, 3));
            Assert.Equal(new Point(50, 0), cell.TransformToVisual(grid.Cells).Transform(new Point()));
            // The frozen column covers 0 to 100, so the first 50 pixels of the cell are cut off
            // and its clip starts at 50.
            Assert.Equal(50, ((RectangleGeometry)cell.Clip).Rect.X);
            // only cells in view exist: the scrolled-out column 1 and row 1 have none
            Assert.Null(grid.Cells.GetCellElement(new CellRange(0, 1)));
            Assert.Null(grid.Cells.GetCellElement(new CellRange(1, 0)));
            Assert.NotNull(grid.Cells.GetCellElement(new CellRange(11, 0)));
        }
    }
}
