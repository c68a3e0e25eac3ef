using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

namespace C1.Phone.FlexGrid
{
	/// <summary>
	/// Represents a range of cells in a <see cref="GridPanel"/>. Row/Column is the cursor cell and
	/// Row2/Column2 the anchor, so the corners need not be in order; -1 stands for "no row" or
	/// "no column" (a whole column or a whole row).
	/// </summary>
	/// <remarks>
	/// This is a value type: copies can be edited without changing the range they came from.
	/// </remarks>
	public struct CellRange
	{
		#region ** fields
		int _row, _col, _row2, _col2;
		static CellRange _empty = new CellRange(-1, -1);
		#endregion

		#region ** ctors
		/// <summary>
		/// Creates a <see cref="CellRange"/> that contains a single cell.
		/// </summary>
		/// <param name="row">Index of the row.</param>
		/// <param name="col">Index of the column.</param>
		public CellRange(int row, int col)
			: this(row, col, row, col)
		{
		}
		/// <summary>
		/// Creates a <see cref="CellRange"/> that contains a block of cells.
		/// </summary>
		/// <param name="row">Index of the first row (the cursor row).</param>
		/// <param name="col">Index of the first column (the cursor column).</param>
		/// <param name="row2">Index of the last row (the anchor row).</param>
		/// <param name="col2">Index of the last column (the anchor column).</param>
		public CellRange(int row, int col, int row2, int col2)
		{
			_row = row;
			_col = col;
			_row2 = row2;
			_col2 = col2;
		}
		/// <summary>
		/// Creates a <see cref="CellRange"/> from the position a <see cref="GridPanel"/> gave a cell element
		/// (the Grid.Row, Grid.Column, Grid.RowSpan and Grid.ColumnSpan attached properties).
		/// </summary>
		/// <param name="e">Cell element created by a <see cref="GridPanel"/>.</param>
		public CellRange(FrameworkElement e)
		{
			_row = (int)e.GetValue(Grid.RowProperty);
			_col = (int)e.GetValue(Grid.ColumnProperty);
			_row2 = _row + Math.Max(1, (int)e.GetValue(Grid.RowSpanProperty)) - 1;
			_col2 = _col + Math.Max(1, (int)e.GetValue(Grid.ColumnSpanProperty)) - 1;
		}
		#endregion

		#region ** object model
		/// <summary>
		/// Gets an invalid range, which stands for "no cells" (or "all cells" when invalidating).
		/// </summary>
		public static CellRange Empty
		{
			get { return _empty; }
		}
		/// <summary>
		/// Gets or sets the index of the first (cursor) row in the range.
		/// </summary>
		public int Row
		{
			get { return _row; }
			set { _row = value; }
		}
		/// <summary>
		/// Gets or sets the index of the first (cursor) column in the range.
		/// </summary>
		public int Column
		{
			get { return _col; }
			set { _col = value; }
		}
		/// <summary>
		/// Gets or sets the index of the last (anchor) row in the range.
		/// </summary>
		public int Row2
		{
			get { return _row2; }
			set { _row2 = value; }
		}
		/// <summary>
		/// Gets or sets the index of the last (anchor) column in the range.
		/// </summary>
		public int Column2
		{
			get { return _col2; }
			set { _col2 = value; }
		}
		/// <summary>
		/// Gets the index of the top row in the range.
		/// </summary>
		public int TopRow
		{
			get { return Math.Min(_row, _row2); }
		}
		/// <summary>
		/// Gets the index of the bottom row in the range.
		/// </summary>
		public int BottomRow
		{
			get { return Math.Max(_row, _row2); }
		}
		/// <summary>
		/// Gets the index of the left column in the range.
		/// </summary>
		public int LeftColumn
		{
			get { return Math.Min(_col, _col2); }
		}
		/// <summary>
		/// Gets the index of the right column in the range.
		/// </summary>
		public int RightColumn
		{
			get { return Math.Max(_col, _col2); }
		}
		/// <summary>
		/// Gets the number of rows in the range.
		/// </summary>
		public int RowSpan
		{
			get { return BottomRow - TopRow + 1; }
		}
		/// <summary>
		/// Gets the number of columns in the range.
		/// </summary>
		public int ColumnSpan
		{
			get { return RightColumn - LeftColumn + 1; }
		}
		/// <summary>
		/// Gets a value that indicates whether all the indices in the range are valid (not negative).
		/// </summary>
		public bool IsValid
		{
			get { return _row > -1 && _col > -1 && _row2 > -1 && _col2 > -1; }
		}
		/// <summary>
		/// Gets a value that indicates whether the range contains exactly one cell.
		/// </summary>
		public bool IsSingleCell
		{
			get { return _row == _row2 && _col == _col2; }
		}
		/// <summary>
		/// Gets the single-cell ranges for every cell in this range (none when the range is invalid).
		/// </summary>
		public IEnumerable<CellRange> Cells
		{
			get
			{
				if (IsValid)
				{
					for (int r = TopRow; r <= BottomRow; r++)
					{
						for (int c = LeftColumn; c <= RightColumn; c++)
						{
							yield return new CellRange(r, c);
						}
					}
				}
			}
		}
		/// <summary>
		/// Checks whether the range contains a given cell.
		/// </summary>
		public bool Contains(int row, int col)
		{
			return ContainsRow(row) && ContainsColumn(col);
		}
		/// <summary>
		/// Checks whether the range contains all cells of another range.
		/// </summary>
		public bool Contains(CellRange rng)
		{
			return Contains(rng.TopRow, rng.LeftColumn) && Contains(rng.BottomRow, rng.RightColumn);
		}
		/// <summary>
		/// Checks whether the range contains a given row.
		/// </summary>
		public bool ContainsRow(int row)
		{
			return row >= TopRow && row <= BottomRow;
		}
		/// <summary>
		/// Checks whether the range contains a given column.
		/// </summary>
		public bool ContainsColumn(int col)
		{
			return col >= LeftColumn && col <= RightColumn;
		}
		/// <summary>
		/// Checks whether the range has any cell in common with another range.
		/// </summary>
		public bool Intersects(CellRange rng)
		{
			return rng.TopRow <= BottomRow && rng.BottomRow >= TopRow &&
				rng.LeftColumn <= RightColumn && rng.RightColumn >= LeftColumn;
		}
		/// <summary>
		/// Gets the cells this range has in common with another range (<see cref="Empty"/> if none).
		/// </summary>
		public CellRange Intersection(CellRange rng)
		{
			if (!IsValid || !rng.IsValid || !Intersects(rng))
			{
				return Empty;
			}
			return new CellRange(
				Math.Max(TopRow, rng.TopRow), Math.Max(LeftColumn, rng.LeftColumn),
				Math.Min(BottomRow, rng.BottomRow), Math.Min(RightColumn, rng.RightColumn));
		}
		/// <summary>
		/// Makes this range a single cell.
		/// </summary>
		public void SetRange(int row, int col)
		{
			_row = _row2 = row;
			_col = _col2 = col;
		}
		#endregion

		#region ** object overrides
		/// <summary>
		/// Compares two ranges corner by corner.
		/// </summary>
		public static bool operator ==(CellRange r1, CellRange r2)
		{
			return r1._row == r2._row && r1._col == r2._col && r1._row2 == r2._row2 && r1._col2 == r2._col2;
		}
		/// <summary>
		/// Compares two ranges corner by corner.
		/// </summary>
		public static bool operator !=(CellRange r1, CellRange r2)
		{
			return !(r1 == r2);
		}
		/// <summary>
		/// Compares this range with another object.
		/// </summary>
		public override bool Equals(object obj)
		{
			return obj is CellRange && (CellRange)obj == this;
		}
		/// <summary>
		/// Gets a hash code made of the four corners.
		/// </summary>
		public override int GetHashCode()
		{
			return _row ^ (_col << 8) ^ (_row2 << 16) ^ (_col2 << 24);
		}
		#endregion
	}

	/// <summary>
	/// Maps cell ranges to the elements that show them.
	/// </summary>
	internal class CellRangeDictionary : Dictionary<CellRange, FrameworkElement>
	{
	}
}
