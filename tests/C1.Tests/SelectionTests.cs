/*
 * Shows each grid on a phone page and drives it with taps, drags, flicks and keys through
 * HostInput, with time moved on by HostClock. Each test then checks the selection, cell and header
 * brushes, scroll position or hit test results. PhoneCollection.Show sizes the grid, pins it to
 * the top left and makes a new Application whose root visual is a frame holding the page. Screen
 * returns that root, so screen points are grid points. The assembly attribute makes all tests run
 * one after another, because input, focus and clock are static. Points are written as header size
 * plus an offset into the cells.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Threading;
using C1.Phone.FlexGrid;
using Microsoft.Phone.Controls;
using SelectionMode = C1.Phone.FlexGrid.SelectionMode;
using Xunit;

// The stand-in's layout pass, input, focus and clock are static: every test runs one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace C1.Tests
{
    // The phone's screen for the tests that touch and type: one app, its frame, a page holding the grid.
    [CollectionDefinition("phone")]
    public class PhoneCollection
    {
        internal static C1FlexGrid Show(C1FlexGrid grid, double width, double height)
        {
            grid.Width = width;
            grid.Height = height;
            // Top-left alignment with a fixed size keeps the grid at the screen's origin, so a tap
            // at (x, y) hits the grid at (x, y).
            grid.HorizontalAlignment = HorizontalAlignment.Left;
            grid.VerticalAlignment = VerticalAlignment.Top;
            var frame = new PhoneApplicationFrame { Content = new PhoneApplicationPage { Content = grid } };
            new Application { RootVisual = frame };
            HostClock.RunPending();
            return grid;
        }

        internal static UIElement Screen
        {
            // This is the frame of the most recent Show call, since each call makes a new
            // Application.
            get { return Application.Current.RootVisual; }
        }
    }

    // Selection, scrolling, hit testing and keys: the grid as a finger and a keyboard use it.
    // Cells are 100x40 below a 40 high header row and right of a 24 wide header column.
    [Collection("phone")]
    public class SelectionTests
    {
        /// <summary>
        /// Rows and columns keep their default sizes; the 100x40 cell size in the class comment
        /// depends on this.
        /// </summary>
        static C1FlexGrid Grid(int rows, int cols, double width = 480, double height = 800)
        {
            var grid = new C1FlexGrid();
            for (int c = 0; c < cols; c++) grid.Columns.Add(new Column());
            for (int r = 0; r < rows; r++) grid.Rows.Add(new Row());
            return PhoneCollection.Show(grid, width, height);
        }

        static FrameworkElement Cell(GridPanel panel, int row, int col)
        {
            // Gives null when the cell has no element, which the scrolling tests rely on for rows
            // out of view.
            return panel.GetCellElement(new CellRange(row, col));
        }

        static object Background(FrameworkElement cell)
        {
            // Expects a Border, like the merging tests; header and cell elements alike are cast
            // this way.
            return ((Border)cell).Background;
        }

        [Fact]
        public void TapSelectsTheCellUnderTheFingerByTheSelectionMode()
        {
            var grid = Grid(5, 3);
            // The tap is 150 into the cells, which is column 1 (100 to 200), and 50 down, which is
            // row 1 (40 to 80).
            HostInput.Tap(PhoneCollection.Screen, 24 + 150, 40 + 50);
            HostClock.RunPending();

            Assert.Equal(new CellRange(1, 1), grid.Selection);
            // Only the cursor cell changes brush. Column header 1 and row header 1 get their
            // selected backgrounds, and row header 2 gets none.
            Assert.Same(grid.CursorBackground, Background(Cell(grid.Cells, 1, 1)));
            Assert.Null(Background(Cell(grid.Cells, 1, 2)));
            Assert.Same(grid.ColumnHeaderSelectedBackground, Background(Cell(grid.ColumnHeaders, 0, 1)));
            Assert.Same(grid.RowHeaderSelectedBackground, Background(Cell(grid.RowHeaders, 1, 0)));
            Assert.Null(Background(Cell(grid.RowHeaders, 2, 0)));

            // a row selection takes the rest of the row in, and the row's Selected list follows
            grid.SelectionMode = SelectionMode.Row;
            // The point 50 across and 130 down is column 0 and row 3 (120 to 160).
            HostInput.Tap(PhoneCollection.Screen, 24 + 50, 40 + 130);
            HostClock.RunPending();
            // Selection still reports the tapped cell, but (3,2) is painted with
            // SelectionBackground because row mode widens what is shown. The earlier cell (1,1)
            // loses its brush.
            Assert.Equal(new CellRange(3, 0), grid.Selection);
            Assert.Same(grid.CursorBackground, Background(Cell(grid.Cells, 3, 0)));
            Assert.Same(grid.SelectionBackground, Background(Cell(grid.Cells, 3, 2)));
            Assert.Null(Background(Cell(grid.Cells, 1, 1)));
            Assert.Equal(new[] { grid.Rows[3] }, grid.Rows.Selected);
        }

        [Fact]
        public void DragScrollsTheCellsAndAFlickGoesOnSlowingDown()
        {
            var grid = Grid(30, 8, 300, 300);
            // Dragging by (-30, -70) moves the content left and up, so ScrollPosition turns
            // negative by the same amounts.
            HostInput.Drag(PhoneCollection.Screen, 200, 200, -30, -70);
            Assert.Equal(new Point(-30, -70), grid.ScrollPosition);
            // headers go along
            Assert.Equal(new Point(70, 0), Cell(grid.ColumnHeaders, 0, 1).TransformToVisual(grid.ColumnHeaders).Transform(new Point()));
            Assert.Equal(new Point(0, 10), Cell(grid.RowHeaders, 2, 0).TransformToVisual(grid.RowHeaders).Transform(new Point()));
            // rows scrolled out lose their cells, rows scrolled in get theirs
            Assert.Null(Cell(grid.Cells, 0, 1));
            Assert.NotNull(Cell(grid.Cells, 7, 1));

            // Time is advanced in four 80 ms steps, and the distance moved in each step is
            // recorded.
            HostInput.Flick(PhoneCollection.Screen, 200, 200, 0, -900);
            var steps = new double[4];
            double last = grid.ScrollPosition.Y;
            for (int i = 0; i < steps.Length; i++)
            {
                HostClock.Advance(TimeSpan.FromMilliseconds(80));
                steps[i] = last - grid.ScrollPosition.Y;
                last = grid.ScrollPosition.Y;
            }
            // The first step moves 30 pixels, to 6 decimals. Each later step moves less but still
            // moves.
            Assert.Equal(30, steps[0], 6);
            Assert.True(steps[0] > steps[1] && steps[1] > steps[2] && steps[2] > steps[3] && steps[3] > 0);
            // After 5 seconds the flick has stopped: one more second changes nothing.
            HostClock.Advance(TimeSpan.FromSeconds(5));
            last = grid.ScrollPosition.Y;
            HostClock.Advance(TimeSpan.FromSeconds(1));
            Assert.Equal(last, grid.ScrollPosition.Y);

            // a drag while a flick still runs stops the flick and moves as the finger does
            HostInput.Flick(PhoneCollection.Screen, 200, 200, 0, 900);
            HostClock.Advance(TimeSpan.FromMilliseconds(80));
            var flicked = grid.ScrollPosition;
            HostInput.Drag(PhoneCollection.Screen, 200, 200, 0, -40);
            // The drag moves exactly 40 from where the flick was, and the following second adds
            // nothing, so the flick did not resume.
            Assert.Equal(new Point(flicked.X, flicked.Y - 40), grid.ScrollPosition);
            HostClock.Advance(TimeSpan.FromSeconds(1));
            Assert.Equal(new Point(flicked.X, flicked.Y - 40), grid.ScrollPosition);
        }

        [Fact]
        public void ScrollingStopsAtTheEndsOfTheContent()
        {
            // 800 x 1200 of cells in a view of 276 x 260
            var grid = Grid(30, 8, 300, 300);
            HostInput.Drag(PhoneCollection.Screen, 200, 200, -2000, -2000);
            // The view is 300 - 24 = 276 wide and 300 - 40 = 260 high, and the content is 8 × 100
            // = 800 by 30 × 40 = 1200. A too-long drag clamps at (276 - 800, 260 - 1200) = (-524,
            // -940).
            Assert.Equal(new Point(276 - 800, 260 - 1200), grid.ScrollPosition);
            HostInput.Drag(PhoneCollection.Screen, 200, 200, 3000, 3000);
            // A drag the other way clamps at the origin.
            Assert.Equal(new Point(0, 0), grid.ScrollPosition);
            grid.ScrollPosition = new Point(100, -5000);
            // The setter clamps as well: X = 100 becomes 0 and Y = -5000 becomes -940.
            Assert.Equal(new Point(0, 260 - 1200), grid.ScrollPosition);

            // ScrollIntoView moves the least that shows the cell
            grid.ScrollIntoView(2, 4);
            // Column 4 spans 400 to 500, so its right edge is brought to 276: X = -224. Row 2 (80
            // to 120) sits above the view at Y = -940, so its top is brought to 0: Y = -80.
            Assert.Equal(new Point(276 - 500, -80), grid.ScrollPosition);
        }

        [Fact]
        public void HitTestTellsThePanelRowAndColumnUnderAPoint()
        {
            var grid = Grid(30, 8, 300, 300);
            grid.ScrollPosition = new Point(-30, -50);

            // With the scroll added back, the point is at 105 across and 85 down in the cells,
            // which is column 1 and row 2.
            var ht = grid.HitTest(new Point(24 + 75, 40 + 35));
            Assert.Equal(CellType.Cell, ht.CellType);
            Assert.Equal(new CellRange(2, 1), ht.CellRange);
            // Inside the header row, x = 5 + 30 scrolled = 35, which is column 0.
            ht = grid.HitTest(new Point(24 + 5, 10));
            Assert.Equal(CellType.ColumnHeader, ht.CellType);
            Assert.Equal(new CellRange(0, 0), ht.CellRange);
            // Inside the header column, y = 5 + 50 scrolled = 55, which is row 1.
            ht = grid.HitTest(new Point(10, 40 + 5));
            Assert.Equal(CellType.RowHeader, ht.CellType);
            Assert.Equal(1, ht.Row);
            Assert.Equal(CellType.TopLeft, grid.HitTest(new Point(10, 10)).CellType);

            // no cell outside the grid, nor past its last row or column
            Assert.Equal(CellType.None, grid.HitTest(new Point(100, 320)).CellType);
            Assert.Equal(CellType.None, grid.HitTest(new Point(-5, -5)).CellType);
            // A new Show call replaces the screen. The 3x2 grid's cells end at 120 down and 200
            // across, so both points fall past them.
            grid = Grid(3, 2);
            Assert.Equal(CellType.None, grid.HitTest(new Point(24 + 50, 40 + 3 * 40 + 10)).CellType);
            Assert.Equal(CellType.None, grid.HitTest(new Point(24 + 2 * 100 + 10, 40 + 10)).CellType);
        }

        [Fact]
        public void KeysMoveTheSelection()
        {
            // A 300 high grid leaves a 260 high view; focus is needed for the keys to reach the
            // grid.
            var grid = Grid(30, 3, 480, 300);
            grid.Focus();
            HostInput.Key(Key.Down);                // nothing selected: nothing to move
            Assert.False(grid.Selection.IsValid);
            HostInput.Tap(PhoneCollection.Screen, 24 + 50, 40 + 10);
            Assert.Equal(new CellRange(0, 0), grid.Selection);

            HostInput.Key(Key.Down);
            HostInput.Key(Key.Right);
            Assert.Equal(new CellRange(1, 1), grid.Selection);
            // End goes to the last column, which is column 2 of 3.
            HostInput.Key(Key.End);
            Assert.Equal(new CellRange(1, 2), grid.Selection);
            HostInput.Key(Key.Tab);                 // past the last column: first column of the next row
            Assert.Equal(new CellRange(2, 0), grid.Selection);
            // Enter moves down one row, like Down.
            HostInput.Key(Key.Enter);
            Assert.Equal(new CellRange(3, 0), grid.Selection);
            HostInput.Key(Key.PageDown);            // a page is the 260 of the view: 6 rows
            Assert.Equal(new CellRange(9, 0), grid.Selection);
            // Row 9 ends at 400, so the grid scrolls until that edge meets the view's bottom:
            // -(400 - 260) = -140.
            Assert.Equal(-(10 * 40 - 260), grid.ScrollPosition.Y);
            HostInput.Key(Key.PageUp);              // 260 above the top of row 9 is in row 2
            Assert.Equal(new CellRange(2, 0), grid.Selection);

            // Modifiers is static and shared by all tests, so it is reset in finally even when a
            // key press throws.
            Keyboard.Modifiers = ModifierKeys.Shift;
            try
            {
                HostInput.Key(Key.Down);
                HostInput.Key(Key.Right);
            }
            finally
            {
                Keyboard.Modifiers = ModifierKeys.None;
            }
            // Shift leaves the anchor at (2,0) while the keys move the other corner to (3,1); the
            // range is written from the moved corner.
            Assert.Equal(new CellRange(3, 1, 2, 0), grid.Selection);
        }

        [Fact]
        public void ACancelledSelectionChangingKeepsTheSelection()
        {
            var grid = Grid(5, 3);
            grid.Select(1, 1);
            int changed = 0;
            grid.SelectionChanged += (s, e) => changed++;
            // Any change whose range starts in row 4 is cancelled.
            grid.SelectionChanging += (s, e) => e.Cancel = e.CellRange.Row == 4;

            // Row 4 spans 160 to 200, so this tap is cancelled: the selection stays and
            // SelectionChanged is not raised.
            HostInput.Tap(PhoneCollection.Screen, 24 + 50, 40 + 170);
            Assert.Equal(new CellRange(1, 1), grid.Selection);
            Assert.Equal(0, changed);
            HostInput.Tap(PhoneCollection.Screen, 24 + 50, 40 + 130);
            // A tap on row 3 passes, and SelectionChanged is raised exactly once.
            Assert.Equal(new CellRange(3, 0), grid.Selection);
            Assert.Equal(1, changed);
        }

        [Fact]
        public void SelectionCoversARangeOfCellsOrOfRows()
        {
            var grid = Grid(5, 3);
            // Selects rows 1 to 2 and columns 0 to 1.
            grid.Select(1, 0, 2, 1, false);
            HostClock.RunPending();
            // (2,1) is inside the range and (2,2) is outside it. Rows.Selected lists each row the
            // range touches.
            Assert.Same(grid.SelectionBackground, Background(Cell(grid.Cells, 2, 1)));
            Assert.Null(Background(Cell(grid.Cells, 2, 2)));
            Assert.Equal(new[] { grid.Rows[1], grid.Rows[2] }, grid.Rows.Selected);

            grid.SelectionMode = SelectionMode.RowRange;
            HostClock.RunPending();
            // RowRange widens the painted range to whole rows, so column 2 is painted too.
            Assert.Same(grid.SelectionBackground, Background(Cell(grid.Cells, 2, 2)));

            // a list box selection marks the rows themselves, and a new selection replaces them
            grid.SelectionMode = SelectionMode.ListBox;
            // In ListBox mode, the rows' Selected flags are set and the earlier rows 1 and 2 are
            // cleared.
            grid.Select(3, 0, 4, 0, false);
            Assert.True(grid.Rows[4].Selected);
            Assert.False(grid.Rows[1].Selected);
            Assert.Equal(new[] { grid.Rows[3], grid.Rows[4] }, grid.Rows.Selected);
        }
    }
}
