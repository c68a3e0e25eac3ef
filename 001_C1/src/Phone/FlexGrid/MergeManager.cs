using System;
using System.Windows;
using System.Windows.Controls;
using C1.Util;


#if WINDOWS_PHONE
using Microsoft.Phone.Controls;
using System.IO.IsolatedStorage;
using System.Windows.Resources;
using System.Xml.Serialization;
#endif

namespace C1.Phone.FlexGrid
{
    /// <summary>
    /// Contains methods that extend an <see cref="IMergeManager"/> interface
    /// to provide more advanced merging capabilities based on <see cref="CellType"/> 
    /// and <see cref="CellRange"/> information.
    /// </summary>
    public class MergeManager : IMergeManager
    {
        /// <summary>
        /// Returns the range to merge for a supplied <see cref="C1FlexGrid"/>,
        /// <see cref="CellType"/> and <see cref="CellRange"/>. 
        /// </summary>
        /// <param name="grid">The <see cref="C1FlexGrid"/> that will display the range.</param>
        /// <param name="cellType">Type of cell in the grid over which the range will be displayed.</param>
        /// <param name="range"><see cref="CellRange"/> to merge.</param>
        /// <returns>A <see cref="CellRange"/> that represents the merged range for a given type and range of cells.</returns>
        public CellRange GetMergedRange(C1FlexGrid grid, CellType cellType, CellRange range)
        {
            switch (cellType)
            {
                case CellType.Cell:
                    // don't merge hierarchical grids
                    if (!string.IsNullOrEmpty(grid.ChildItemsPath)) return range;
                   
                    return GetMergedRange(grid, grid.Cells, range);                    
                case CellType.ColumnHeader:
                    return GetMergedRange(grid, grid.ColumnHeaders, range);                    
                case CellType.RowHeader:
                    return GetMergedRange(grid, grid.RowHeaders, range);                    
                case CellType.TopLeft:
                    return GetMergedRange(grid, grid.TopLeftCells, range);
                default:
                    return range;
            }
           
        }

        CellRange GetMergedRange(C1FlexGrid grid, GridPanel panel, CellRange range)
        {
            // get info
            int r = range.Row, c = range.Column;
            CellRange rng = panel.ViewRange;
            RowCollection rows = panel.Rows;
            ColumnCollection cols = panel.Columns;

            // get frozen status of initial cell
            var frozenCol = cols.IsFrozen(range.Column);
            if (frozenCol)
            {
                rng.Column = 0;
                rng.Column2 = cols.Frozen - 1;
            }
            var frozenRow = rows.IsFrozen(range.Row);
            if (frozenRow)
            {
                rng.Row = 0;
                rng.Row2 = rows.Frozen - 1;
            }

            // group cells span all columns
            if (panel.Rows[r] is GroupRow)
            {
                while (range.Column > 0 &&
                    panel[r, range.Column] == null &&
                    panel[r, range.Column - 1] == null &&
                    panel.Columns[range.Column - 1].GroupAggregate == Aggregate.None)
                {
                    // all leading columns between different frozen statuses are null... 
                    // must note span them
                    if (cols.IsFrozen(range.Column - 1) != frozenCol)
                        break;

                    // all good, continue with extending the range
                    range.Column--;
                }
                while (range.Column2 < panel.Columns.Count - 1 &&
                    panel[r, range.Column2 + 1] == null &&
                    panel.Columns[range.Column2].GroupAggregate == Aggregate.None &&
                    panel.Columns[range.Column2 + 1].GroupAggregate == Aggregate.None &&
                    cols.IsFrozen(range.Column2 + 1) == frozenCol)
                {
                    range.Column2++;
                }

                // done merging group row
                return range;
            }

            // merge columns vertically (using value)
            if (panel.Columns[c].AllowMerging)
            {
                // get cell value
                var value = panel[r, c];
                if (value != null && !object.Equals(value, string.Empty))
                {
                    // look up
                    for (int rUp = r - 1; rUp >= rng.TopRow && rows.IsFrozen(rUp) == frozenRow; rUp--)
                    {
                        // do not merge group rows
                        if (panel.Rows[rUp] is GroupRow)
                            break;

                        // check value
                        var val = panel[rUp, c];
                        if (!object.Equals(value, val))
                            break;

                        // extend range
                        range.Row = rUp;
                    }

                    // look down
                    for (int rDn = r + 1; rDn <= rng.BottomRow && rows.IsFrozen(rDn) == frozenRow; rDn++)
                    {
                        // do not merge group rows
                        if (panel.Rows[rDn] is GroupRow)
                            break;

                        // check value
                        var val = panel[rDn, c];
                        if (!object.Equals(value, val))
                            break;

                        // extend range
                        range.Row2 = rDn;
                    }
                }
            }

            // merge rows horizontally (using value) 
            if (range.IsSingleCell && panel.Rows[r].AllowMerging) // when the row's AllowMerging is false, do not merge cells of the row horizontally.
            {
                // get cell value
                var value = panel[range.Row, range.Column];
                if (value != null && !object.Equals(value, string.Empty))
                {
                    // look left
                    for (int cLeft = c - 1; cLeft >= rng.LeftColumn && cols.IsFrozen(cLeft) == frozenCol; cLeft--)
                    {
                        // check value
                        var val = panel[r, cLeft];
                        if (!object.Equals(value, val))
                            break;

                        // extend range
                        range.Column = cLeft;
                    }


                    // look right
                    for (int cRight = c + 1; cRight <= rng.RightColumn && cols.IsFrozen(cRight) == frozenCol; cRight++)
                    {
                        // check value
                        var val = panel[r, cRight];
                        if (!object.Equals(value, val))
                            break;

                        // extend range
                        range.Column2 = cRight;
                    }
                }
            }

            // done
            return range;
        }
    }
}
