/*
 * Builds small unbound grids from strings, one character per cell, and checks which range each
 * cell is shown in once merging is switched on. Merging is allowed by the grid's own AllowMerging
 * setting together with a row's or column's setting. Frozen rows and columns cut merges, and an
 * assigned IMergeManager replaces the default decision. The file also checks which brushes,
 * alignment and font weight reach the cells from grid, row and column settings. Each test sets its
 * properties first, then calls GroupingTests.Layout before reading any cell, and calls it again
 * after a later change.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using C1.Phone.FlexGrid;
using Xunit;

namespace C1.Tests
{
    // Merging of equal cells and the styles of rows, columns and the grid, on unbound grids.
    public class MergingTests
    {
        // an unbound grid with one row per string, one column per character
        static C1FlexGrid Grid(params string[] rows)
        {
            var grid = new C1FlexGrid();
            // Columns are counted from the first string only, so every string is expected to be at
            // least that long.
            for (int c = 0; c < rows[0].Length; c++) grid.Columns.Add(new Column());
            foreach (var row in rows)
            {
                grid.Rows.Add(new Row());
                // Each row is filled right after it is added, addressed as Rows.Count - 1:
                // Grid("AX", "AY") puts "A" in (1,0) and "Y" in (1,1).
                for (int c = 0; c < row.Length; c++) grid[grid.Rows.Count - 1, c] = row.Substring(c, 1);
            }
            return grid;
        }

        // the range a cell is shown in
        static CellRange Shown(C1FlexGrid grid, int row, int col)
        {
            // Builds a CellRange from the element found for the cell, so the tests can compare it
            // with the whole range they expect the cell to be merged into.
            return new CellRange(GroupingTests.Cell(grid.Cells, row, col));
        }

        [Fact]
        public void EqualAdjacentCellsMergeWhereTheGridAndTheirRowOrColumnAllowIt()
        {
            var grid = Grid("AX", "AY", "AZ", "BB");
            grid.Columns[0].AllowMerging = true;
            grid.Rows[3].AllowMerging = true;
            GroupingTests.Layout(grid);
            // Column 0 and row 3 allow merging, but the grid's AllowMerging is not yet Cells, so
            // (0,0) is still shown alone.
            Assert.Equal(new CellRange(0, 0), Shown(grid, 0, 0));

            grid.AllowMerging = AllowMerging.Cells;
            GroupingTests.Layout(grid);
            // With AllowMerging.Cells, column 0's "A" in rows 0 to 2 merge down, stopping at the
            // "B" of row 3. Row 3's "B", "B" merge across because that row allows it.
            Assert.Equal(new CellRange(0, 0, 2, 0), Shown(grid, 1, 0));
            Assert.Equal(new CellRange(3, 0, 3, 1), Shown(grid, 3, 1));
            // X differs from both the A beside it and the Y below it, so (0,1) stays a single
            // cell.
            Assert.Equal(new CellRange(0, 1), Shown(grid, 0, 1));
            // Row 2 lies inside the merge that starts at row 0, yet its text still reads the
            // shared "A".
            Assert.Equal("A", GroupingTests.Text(grid.Cells, 2, 0));
        }

        [Fact]
        public void MergingStopsAtTheFrozenBoundaries()
        {
            var grid = Grid("AA", "AA", "AA", "AA");
            grid.AllowMerging = AllowMerging.Cells;
            grid.Columns[0].AllowMerging = true;
            grid.Rows[0].AllowMerging = true;
            grid.Rows.Frozen = 2;
            grid.Columns.Frozen = 1;
            GroupingTests.Layout(grid);

            // Every cell holds "A", so only the frozen boundaries split merges. Two frozen rows
            // cut column 0's run into rows 0–1 and rows 2–3.
            Assert.Equal(new CellRange(0, 0, 1, 0), Shown(grid, 1, 0));
            Assert.Equal(new CellRange(2, 0, 3, 0), Shown(grid, 2, 0));
            // Row 0 allows merging across, but the frozen column boundary between columns 0 and 1
            // keeps (0,1) apart.
            Assert.Equal(new CellRange(0, 1), Shown(grid, 0, 1));
        }

        [Fact]
        public void AGivenMergeManagerDecidesInsteadOfTheDefaultOne()
        {
            var grid = Grid("AB", "CD");
            grid.AllowMerging = AllowMerging.Cells;
            // All four letters differ and no row or column allows merging, so any merge seen here
            // comes from WholeRows.
            grid.MergeManager = new WholeRows();
            GroupingTests.Layout(grid);

            Assert.Equal(new CellRange(1, 0, 1, 1), Shown(grid, 1, 1));
        }

        class WholeRows : IMergeManager
        {
            /// <summary>
            /// Ignores the cell type and the content. It returns the asked cell's row spread over
            /// every column, from 0 to Columns.Count - 1.
            /// </summary>
            public CellRange GetMergedRange(C1FlexGrid grid, CellType cellType, CellRange range)
            {
                return new CellRange(range.Row, 0, range.Row, grid.Columns.Count - 1);
            }
        }

        [Fact]
        public void RowAndColumnStylesAndTheGridsBrushesApplyToTheirCells()
        {
            var white = new SolidColorBrush(Colors.White);
            var gray = new SolidColorBrush(Colors.Gray);
            var red = new SolidColorBrush(Colors.Red);
            var blue = new SolidColorBrush(Colors.Blue);
            var grid = Grid("AB", "CD", "EF");
            grid.RowBackground = white;
            grid.AlternatingRowBackground = gray;
            grid.CursorBackground = blue;
            grid.Columns[1].CellStyle = new CellStyle { Background = red, HorizontalAlignment = HorizontalAlignment.Right };
            grid.Rows[1].FontWeight = FontWeights.Bold;
            grid.Columns[1].HeaderForeground = blue;
            grid.Select(2, 1, false);
            GroupingTests.Layout(grid);

            // Row 0 takes RowBackground and row 1 takes AlternatingRowBackground. Column 1's
            // CellStyle background overrides both at (0,1).
            Assert.Same(white, Background(grid, 0, 0));
            Assert.Same(gray, Background(grid, 1, 0));
            Assert.Same(red, Background(grid, 0, 1));
            // the cursor keeps its own background
            Assert.Same(blue, Background(grid, 2, 1));
            // The column style's right alignment reaches the cell's TextBlock as
            // TextAlignment.Right.
            Assert.Equal(TextAlignment.Right, TextOf(grid.Cells, 0, 1).TextAlignment);
            // FontWeight set on row 1 reaches only that row's text; row 0 keeps Normal.
            Assert.Equal(FontWeights.Bold, TextOf(grid.Cells, 1, 0).FontWeight);
            Assert.Equal(FontWeights.Normal, TextOf(grid.Cells, 0, 0).FontWeight);
            // HeaderForeground is read from the column header panel, not from the cells.
            Assert.Same(blue, TextOf(grid.ColumnHeaders, 0, 1).Foreground);
        }

        static Brush Background(C1FlexGrid grid, int row, int col)
        {
            // The cast expects the cell element to be a Border; any other element type throws
            // InvalidCastException.
            return ((Border)GroupingTests.Cell(grid.Cells, row, col)).Background;
        }

        static TextBlock TextOf(GridPanel panel, int row, int col)
        {
            return C1.Util.Util.GetFirstChildOfType<TextBlock>(GroupingTests.Cell(panel, row, col));
        }
    }
}
