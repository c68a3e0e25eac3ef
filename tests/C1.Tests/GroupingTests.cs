/*
 * Tests how a C1FlexGrid turns a grouped or hierarchical source into group rows, tree rows,
 * aggregates and sort glyphs. View builds a PagedCollectionView over four items with one group
 * level per name given. Layout measures and arranges the grid at phone size so its cell elements
 * exist without a page. Cell, Text and Shown read those elements back, so the asserts see only
 * what a user would see. Tap tests put the grid on the shared phone screen; the others only lay it
 * out.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Shapes;
using C1.Phone.FlexGrid;
using Xunit;

namespace C1.Tests
{
    // Grouping, tree rows, aggregates and sort glyphs, through a grid bound to a collection view.
    // Taps go to the grid shown on the phone's screen (the "phone" collection's page).
    [Collection("phone")]
    public class GroupingTests
    {
        /// <summary>
        /// Its properties become the columns Name 0, Kind 1, Origin 2 and Price 3; the tests use
        /// column 3 for Price.
        /// </summary>
        public class Item
        {
            public string Name { get; set; }
            public string Kind { get; set; }
            public string Origin { get; set; }
            public double Price { get; set; }
        }

        public GroupingTests()
        {
            // Keeps aggregate text such as "9" and "10" in one format.
            CultureInfo.CurrentCulture = CultureInfo.InvariantCulture;
        }

        static PagedCollectionView View(params string[] groupBy)
        {
            // Prices sum to 2 + 4 + 3 = 9 for Fruit, 1 for Vegetable and 10 in all, the totals the
            // aggregate test reads.
            var items = new ObservableCollection<Item>
            {
                new Item { Name = "Apple", Kind = "Fruit", Origin = "Spain", Price = 2 },
                new Item { Name = "Leek", Kind = "Vegetable", Origin = "France", Price = 1 },
                new Item { Name = "Pear", Kind = "Fruit", Origin = "France", Price = 4 },
                new Item { Name = "Kiwi", Kind = "Fruit", Origin = "Spain", Price = 3 },
            };
            var view = new PagedCollectionView(items);
            // The first name gives the outer level and each later name nests one level inside it.
            foreach (var name in groupBy) view.GroupDescriptions.Add(new PropertyGroupDescription(name));
            return view;
        }

        internal static void Layout(C1FlexGrid grid)
        {
            grid.Measure(new Size(480, 800));
            grid.Arrange(new Rect(0, 0, 480, 800));
            // Run after Measure and Arrange so the cell panels hold their elements before the
            // tests read them.
            grid.UpdateLayout();
        }

        // the element shown for a cell (merged cells included), or null when the cell is not shown
        internal static FrameworkElement Cell(GridPanel panel, int row, int col)
        {
            // Hidden elements are skipped. CellRange(e) reads the element's range, so a merged
            // element matches every cell it covers.
            foreach (FrameworkElement e in panel.Children)
                if (e.Visibility == Visibility.Visible && new CellRange(e).Contains(row, col)) return e;
            return null;
        }

        // the text of a cell: its TextBlocks joined
        internal static string Text(GridPanel panel, int row, int col)
        {
            var cell = Cell(panel, row, col);
            // Joined with "|" so a cell with several TextBlocks shows all its texts.
            return cell == null ? null : string.Join("|", C1.Util.Util.GetChildrenOfType<TextBlock>(cell).Select(t => t.Text));
        }

        // the data rows shown, by their first cell's text
        static string Shown(C1FlexGrid grid)
        {
            var names = new List<string>();
            for (int r = 0; r < grid.Rows.Count; r++)
                if (Cell(grid.Cells, r, 0) != null) names.Add(Text(grid.Cells, r, 0));
            return string.Join(",", names);
        }

        [Fact]
        public void GroupsShowAGroupRowAboveTheirItemsNestedByLevel()
        {
            var grid = new C1FlexGrid { ItemsSource = View("Kind", "Origin") };
            Layout(grid);

            // Each group row shows its name and item count and sits above its items, level 1
            // groups inside level 0 ones.
            Assert.Equal("Fruit (3 items),Spain (2 items),Apple,Kiwi,France (1 items),Pear,Vegetable (1 items),France (1 items),Leek", Shown(grid));
            var levels = grid.Rows.Select(r => r is GroupRow ? ((GroupRow)r).Level : -1);
            // -1 marks a data row.
            Assert.Equal(new[] { 0, 1, -1, -1, 1, -1, 0, 1, -1 }, levels);
        }

        [Fact]
        public void GroupRowsGoBelowTheirItemsWithTheConvertersHeader()
        {
            // BelowData puts each group row after its items, and the converter supplies the header
            // text.
            var grid = new C1FlexGrid { GroupRowPosition = GroupRowPosition.BelowData, GroupHeaderConverter = new Header() };
            grid.ItemsSource = View("Kind");
            Layout(grid);

            // Items keep their source order inside a group. "/0" is the level of the group row
            // passed to the converter.
            Assert.Equal("Apple,Pear,Kiwi,Fruit/0,Leek,Vegetable/0", Shown(grid));
            ((GroupRow)grid.Rows[3]).IsCollapsed = true;
            // Collapsing the Fruit row below its items hides those items but keeps the group row
            // itself.
            Layout(grid);
            Assert.Equal("Fruit/0,Leek,Vegetable/0", Shown(grid));
        }

        // the group's name and the level of the group row it is given as parameter
        class Header : IValueConverter
        {
            public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
            {
                // Casts both value and parameter, so it works only where the grid passes a group
                // and its GroupRow.
                return ((CollectionViewGroup)value).Name + "/" + ((GroupRow)parameter).Level;
            }
            public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
            {
                throw new NotSupportedException();
            }
        }

        [Fact]
        public void TappingTheGlyphCollapsesAndExpandsAGroupUnlessTheChangeIsCancelled()
        {
            var grid = PhoneCollection.Show(new C1FlexGrid { ItemsSource = View("Kind", "Origin") }, 480, 800);
            int changed = 0;
            // Counts only changes that took effect.
            grid.GroupCollapsedChanged += (s, e) => changed++;

            // the glyph of the level-1 group in row 1 is right of its indent: 24 (row headers) + 4 + 16
            HostInput.Tap(PhoneCollection.Screen, 50, 100);
            Layout(grid);
            // Spain's Apple and Kiwi are hidden; every other row stays.
            Assert.Equal("Fruit (3 items),Spain (2 items),France (1 items),Pear,Vegetable (1 items),France (1 items),Leek", Shown(grid));
            Assert.True(((GroupRow)grid.Rows[1]).IsCollapsed);
            // A second tap on the same glyph expands the group, bringing back all nine rows.
            HostInput.Tap(PhoneCollection.Screen, 50, 100);
            Layout(grid);
            Assert.Equal(9, Shown(grid).Split(',').Length);

            // a cancelled change leaves the group as it is and is not reported as done
            grid.GroupCollapsedChanging += (s, e) => e.Cancel = true;
            // (30, 60) is row 0's glyph: y = 40 header + 20, and level 0 has no indent.
            HostInput.Tap(PhoneCollection.Screen, 30, 60);
            Layout(grid);
            Assert.False(((GroupRow)grid.Rows[0]).IsCollapsed);
            // Still 2, from the two earlier taps.
            Assert.Equal(2, changed);
        }

        [Fact]
        public void CollapseGroupsToLevelCollapsesThatLevelAndBelowAndExpandsTheRest()
        {
            var grid = new C1FlexGrid { ItemsSource = View("Kind", "Origin") };
            Layout(grid);

            // Level 1 groups collapse and level 0 groups stay open, so only group rows show.
            grid.CollapseGroupsToLevel(1);
            Layout(grid);
            Assert.Equal("Fruit (3 items),Spain (2 items),France (1 items),Vegetable (1 items),France (1 items)", Shown(grid));
            grid.CollapseGroupsToLevel(0);
            Layout(grid);
            Assert.Equal("Fruit (3 items),Vegetable (1 items)", Shown(grid));
            // No group has level 2, so every group expands again.
            grid.CollapseGroupsToLevel(2);
            Layout(grid);
            Assert.Equal(9, Shown(grid).Split(',').Length);
        }

        [Fact]
        public void GroupRowsAndFootersShowTheColumnsAggregate()
        {
            var view = View("Kind");
            var grid = new C1FlexGrid();
            // Two footer rows; each shows the same column total.
            grid.ColumnFooters.Rows.Add(new Row());
            grid.ColumnFooters.Rows.Add(new Row());
            grid.ItemsSource = view;
            Layout(grid);
            var price = grid.Columns["Price"];
            // Set after binding, so the next layout must pick up the new aggregate.
            price.GroupAggregate = Aggregate.Sum;
            Layout(grid);

            // the group header spans the columns up to the aggregate
            Assert.Equal("Fruit (3 items)", Text(grid.Cells, 0, 2));
            // Row 0 is Fruit: 2 + 4 + 3 = 9.
            Assert.Equal("9", Text(grid.Cells, 0, 3));
            // Row 4 is Vegetable, after Fruit's row and its three items.
            Assert.Equal("1", Text(grid.Cells, 4, 3));
            Assert.Equal("10", Text(grid.ColumnFooters, 0, 3));
            Assert.Equal("10", Text(grid.ColumnFooters, 1, 3));

            // Item raises no change event. After Apple's price goes from 2 to 7, the footer is
            // refreshed through UpdateFooterAggregates.
            view.SourceCollection.Cast<Item>().First().Price = 7;
            grid.UpdateFooterAggregates(price);
            Layout(grid);
            // Fruit becomes 7 + 4 + 3 = 14 and the total 14 + 1 = 15.
            Assert.Equal("14", Text(grid.Cells, 0, 3));
            Assert.Equal("15", Text(grid.ColumnFooters, 0, 3));

            // without an aggregate the group header spans the whole row again
            price.GroupAggregate = Aggregate.None;
            Layout(grid);
            Assert.Equal("Fruit (3 items)", Text(grid.Cells, 0, 3));
            // With no aggregate the footer cell holds no value.
            Assert.Null(grid.ColumnFooters[0, 3]);
        }

        [Fact]
        public void EachAggregateTakesTheNumbersOfTheVisibleRows()
        {
            var grid = new C1FlexGrid();
            var col = new Column();
            grid.Columns.Add(col);
            grid.ColumnFooters.Rows.Add(new Row());
            // Only 2, "4" and 9 are numbers the aggregates take; the text that parses counts,
            // while "x" and null do not.
            foreach (var v in new object[] { "x", 2, "4", null, 9, 100 })
            {
                grid.Rows.Add(new Row());
                grid[grid.Rows.Count - 1, 0] = v;
            }
            // Row 5 holds 100. Hiding it keeps it out of every aggregate.
            grid.Rows[5].Visible = false;

            // text that is no number and empty cells count in no aggregate
            var expected = new Dictionary<Aggregate, double>
            {
                { Aggregate.Sum, 15 }, { Aggregate.Count, 3 }, { Aggregate.Average, 5 },
                { Aggregate.Minimum, 2 }, { Aggregate.Maximum, 9 }, { Aggregate.Range, 7 },
                { Aggregate.VarPop, 26.0 / 3 }, { Aggregate.Var, 13 },
                { Aggregate.StdPop, Math.Sqrt(26.0 / 3) }, { Aggregate.Std, Math.Sqrt(13) },
            };
            // From 2, 4 and 9: mean 5, squared deviations 9 + 1 + 16 = 26, so VarPop is 26 / 3 and
            // Var is 26 / 2 = 13.
            foreach (var kv in expected)
            {
                col.GroupAggregate = kv.Key;
                grid.UpdateFooterAggregates(col);
                // The tolerance absorbs rounding; the message names the failing aggregate and its
                // value.
                Assert.True(Math.Abs(kv.Value - Convert.ToDouble(grid.ColumnFooters[0, 0])) < 1e-9, kv.Key + ": " + grid.ColumnFooters[0, 0]);
            }
        }

        public class Node
        {
            public string Name { get; set; }
            /// <summary>
            /// A null Children list makes a leaf node.
            /// </summary>
            public List<Node> Children { get; set; }
        }

        [Fact]
        public void ChildItemsShowAsCollapsibleTreeRows()
        {
            var tree = new List<Node>
            {
                new Node { Name = "Root", Children = new List<Node>
                {
                    new Node { Name = "Leaf" },
                    new Node { Name = "Leaf" },
                } },
                new Node { Name = "Other" },
            };
            // Given ChildItemsPath, the grid makes one GroupRow per node, at that node's depth.
            var grid = new C1FlexGrid { ChildItemsPath = "Children", AllowMerging = AllowMerging.All };
            grid.ItemsSource = tree;
            // Merging is allowed on the column, yet the two Leaf rows must stay separate.
            grid.Columns[0].AllowMerging = true;
            PhoneCollection.Show(grid, 480, 800);

            // one column (Children is not one); equal values do not merge in a tree
            Assert.Single(grid.Columns);
            Assert.Equal("Root,Leaf,Leaf,Other", Shown(grid));
            // Every row is a GroupRow: the roots are level 0 and the leaves level 1.
            Assert.Equal(new[] { 0, 1, 1, 0 }, grid.Rows.Select(r => ((GroupRow)r).Level));

            // Tapping Root's glyph collapses it and hides both leaves.
            HostInput.Tap(PhoneCollection.Screen, 30, 60);
            Layout(grid);
            Assert.Equal("Root,Other", Shown(grid));
        }

        [Fact]
        public void HeadersShowTheViewsSortDirection()
        {
            var view = View();
            view.SortDescriptions.Add(new SortDescription("Price", ListSortDirection.Descending));
            var grid = new C1FlexGrid { ItemsSource = view };
            Layout(grid);

            // Descending price 4, 3, 2, 1 gives this order.
            Assert.Equal("Pear,Kiwi,Apple,Leek", Shown(grid));
            // The sort glyph is a Polygon in the sorted column's header only.
            var glyph = C1.Util.Util.GetFirstChildOfType<Polygon>(Cell(grid.ColumnHeaders, 0, 3));
            Assert.NotNull(glyph);
            Assert.Null(C1.Util.Util.GetFirstChildOfType<Polygon>(Cell(grid.ColumnHeaders, 0, 0)));

            // Replacing the sort description re-sorts the rows and updates the glyph.
            view.SortDescriptions[0] = new SortDescription("Price", ListSortDirection.Ascending);
            Layout(grid);
            Assert.Equal("Leek,Apple,Kiwi,Pear", Shown(grid));
            Assert.Equal(ListSortDirection.Ascending, grid.GetColumnSort(3));
            var up = C1.Util.Util.GetFirstChildOfType<Polygon>(Cell(grid.ColumnHeaders, 0, 3));
            // A different first point shows the glyph has turned for ascending.
            Assert.NotEqual(glyph.Points[0], up.Points[0]);

            // With ShowSort off, no glyph is drawn even though the view is still sorted.
            grid.ShowSort = false;
            Layout(grid);
            Assert.Null(C1.Util.Util.GetFirstChildOfType<Polygon>(Cell(grid.ColumnHeaders, 0, 3)));
        }
    }
}
