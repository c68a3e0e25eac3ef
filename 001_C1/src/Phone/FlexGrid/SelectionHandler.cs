using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using C1.Util;

namespace C1.Phone.FlexGrid
{
	//------------------------------------------------------------------
	#region ** selection helper

	class SelectionHandler
	{
		// ** fields
		C1FlexGrid _grid;
		CellRange _sel = CellRange.Empty;
		SelectionMode _selMode = Phone.FlexGrid.SelectionMode.CellRange; // default selection mode (like SL/WPF!)
		/// <summary>
		/// This dictionary is reused by every GetRangeDelta call. A returned result is only valid
		/// until the next call.
		/// </summary>
		CellRangeDictionary _invCells = new CellRangeDictionary();

		// ** ctor
		internal SelectionHandler(C1FlexGrid grid)
		{
			_grid = grid;
		}

		// ** object model
		public SelectionMode SelectionMode
		{
			get { return _selMode; }
			set
			{
				if (value != _selMode)
				{
					_selMode = value;
					_grid.Invalidate();
				}
			}
		}
		public CellRange Selection
		{
			get { return _sel; }
			// Assigning Selection always scrolls the new cursor cell into view.
			set { Select(value.Row, value.Column, value.Row2, value.Column2, true); }
		}
		/// <summary>
		/// A negative argument keeps the current value of that corner, so a corner can't be set to
		/// -1 here.
		/// </summary>
		public void Select(int row, int col, int row2, int col2, bool scrollIntoView)
		{
			// change the selection
			var old = _sel;
			var sel = _sel;
			if (row > -1) sel.Row = row;
			if (col > -1) sel.Column = col;
			if (row2 > -1) sel.Row2 = row2;
			if (col2 > -1) sel.Column2 = col2;
			sel = AdjustSelection(sel, false);

			// get out if we didn't change anything
			if (sel == _sel)
			{
				if (scrollIntoView)
				{
					_grid.ScrollIntoView(sel.Row, sel.Column);
				}
				// An unchanged selection raises no events but still honors scrollIntoView.
				return;
			}

			// fire the SelectionChanging event
			var e = new CellRangeEventArgs(_grid.Cells, sel);
			// SelectionChanging fires before the editor check. While editing, handlers see a
			// change that is then dropped, and SelectionChanged is not raised.
			_grid.OnSelectionChanging(e);

			// check whether the cancel flag is set
			if (e.Cancel)
			{
				return;
			}
			// no selection change while a cell is being edited
			if (_grid.ActiveEditor != null)
			{
				return;
			}

			// select items
			_sel = sel;
			if (_grid.SelectionMode == Phone.FlexGrid.SelectionMode.ListBox)
			{
				var rows = _grid.Rows;
				for (int r = 0; r < rows.Count; r++)
				{
					// This overwrites every row flag, so rows selected individually are cleared by
					// any range change.
					rows[r].Selected = sel.ContainsRow(r);// tell what rows are selected and which not.
				}
			}
			_grid.UpdateSelectedItems();

			// we're done changing the selection, refresh
			if (scrollIntoView)
			{
				_grid.ScrollIntoView(sel.Row, sel.Column);
			}
			// update selection in all cells
			foreach (var r in GetRangeDelta(old, sel).Keys)
			{
				_grid.Cells.Invalidate(r);
			}
			// update headers (if headers' backgrounds are styled to match selection)
			if (_grid.ColumnHeaderSelectedBackground != null)
			{
				UpdateHeaderBackground(true);
			}
			if (_grid.RowHeaderSelectedBackground != null)
			{
				UpdateHeaderBackground(false);
			}

			// fire the SelectionChanged event
			_grid.OnSelectionChanged(e);
		}

		// ** implementation

		void UpdateHeaderBackground(bool columns)
		{
			var panel = columns ? _grid.ColumnHeaders : _grid.RowHeaders;
			var defBkg = columns ? _grid.ColumnHeaderBackground : _grid.RowHeaderBackground;
			var selBkg = columns ? _grid.ColumnHeaderSelectedBackground : _grid.RowHeaderSelectedBackground;
			// Brings the header cells up to date with the current view before they are restyled.
			panel.UpdateLayout();
			foreach (var ele in panel.Children)
			{
				var bdr = ele as Border;
				if (bdr != null)
				{
					var rng = new CellRange(bdr);
					if (columns)
					{
						// A negative row marks the range as a column header, which
						// GetSelectedState tests separately.
						rng.Row = -1;
					}
					else
					{
						rng.Column = -1;
					}
					bdr.Background = GetSelectedState(rng) == SelectedState.None
						? defBkg
						: selBkg;
				}
			}
		}
		public SelectedState GetSelectedState(CellRange range)
		{
			// ** quick test: the current cell is always selected
			var sel = _grid.Selection;
			// The cursor state takes precedence over plain Selected.
			if (range.Contains(sel.Row, sel.Column))
			{
				return SelectedState.Cursor;
			}

			// ** quick test: stand-alone selected rows/columns
			if ((_grid.Rows.IsSelected(range.Row)) || (_grid.Columns.IsSelected(range.Column)))
			{
				return SelectedState.Selected;
			}

			// ** adjust selection based on the selection mode
			sel = AdjustSelection(sel, true);
			if ((range.Row < 0 && sel.ContainsColumn(range.Column)) || (range.Column < 0 && sel.ContainsRow(range.Row)))
			{
				return SelectedState.Selected;
			}

			// ** list box selection mode
			if (_grid.SelectionMode == Phone.FlexGrid.SelectionMode.ListBox)
			{
				return SelectedState.None;
			}

			// ** test the cell range
			if (!range.Intersects(sel))
			{
				return SelectedState.None;
			}

			// looks like we're in the selection
			return SelectedState.Selected;
		}

		/// <summary>
		/// Moves the active cell based on row/col movement requests, with possible extended selection.
		/// </summary>
		/// <param name="rowMove">Should the current cell move up or down a row?</param>
		/// <param name="colMove">Should the current cell move left or right a column?</param>
		/// <param name="extend">Whether to extend the selection to the new active cell.</param>
		public void MoveSelection(SelMove rowMove, SelMove colMove, bool extend, double pageSize)
		{
			var rows = _grid.Rows;
			var cols = _grid.Columns;
			var rng = GetReferenceCell(rowMove, colMove, extend);
			bool focus = C1.Util.Util.ContainsFocus(_grid);

			// implement next/previous cell (skip empty columns)
			if (rowMove == SelMove.NextCell)
			{
				var col = cols.FindVisibleCell(rng.Column, SelMove.Next, pageSize);
				var row = rng.Row;
				if (col == rng.Column)
				{
					// The column didn't move, so wrap to the next row. On the last row the row
					// stays the same and the cursor stays put.
					row = rows.FindVisibleCell(row, SelMove.Next, pageSize);
					if (row > rng.Row)
					{
						col = cols.FindVisibleCell(0, SelMove.Next, pageSize);
						col = cols.FindVisibleCell(col, SelMove.Previous, pageSize);
					}
				}
				_grid.Select(row, col, true);
			}
			else if (rowMove == SelMove.PreviousCell)
			{
				var col = cols.FindVisibleCell(rng.Column, SelMove.Previous, pageSize);
				var row = rng.Row;
				if (col == rng.Column)
				{
					row = rows.FindVisibleCell(row, SelMove.Previous, pageSize);
					if (row < rng.Row)
					{
						col = cols.FindVisibleCell(cols.Count - 1, SelMove.Previous, pageSize);
						col = cols.FindVisibleCell(col, SelMove.Next, pageSize);
					}
				}
				_grid.Select(row, col, true);
			}
			else // implement movement in any other direction
			{
				int row = rows.FindVisibleCell(rng.Row, rowMove, pageSize);
				int col = cols.FindVisibleCell(rng.Column, colMove, pageSize);
				if (extend)
				{
					CellRange sel = _grid.Selection;
					_grid.Select(row, col, sel.Row2, sel.Column2, true);
				}
				else
				{
					_grid.Select(row, col, true);
				}
				// ScrollIntoView triggered by Select and seems not enough here
				// freeze cells, non-frozen columns or rows
				Point pt = _grid.ScrollPosition;
				// When the move goes from scrollable rows into frozen rows, scrolling resets to
				// the top so the scrollable area starts from its first row.
				if (rng.Row >= _grid.Rows.Frozen && row < _grid.Rows.Frozen)
				{
					pt.Y = 0;
				}
				if (rng.Column >= _grid.Columns.Frozen && col < _grid.Columns.Frozen)
				{
					pt.X = 0;
				}
				_grid.ScrollPosition = pt;
			}
			// Focus is given back only if the grid had it before the move.
			if (focus && !C1.Util.Util.ContainsFocus(_grid))
			{
				_grid.Focus();
			}
		}

		// ** implementation

		// adjust selection for selection mode and current grid view 
		internal CellRange AdjustSelection(CellRange rng, bool invalidating)
		{
			switch (this.SelectionMode)
			{
				case Phone.FlexGrid.SelectionMode.Cell:
					rng = new CellRange(rng.Row, rng.Column);
					break;
				case Phone.FlexGrid.SelectionMode.Row:
					// Row mode keeps a single row. The full width is used only when painting.
					rng.Row2 = rng.Row;
					if (invalidating)
					{
						rng.Column = 0;
						rng.Column2 = _grid.Columns.Count - 1;
					}
					break;
				case Phone.FlexGrid.SelectionMode.RowRange:
				case Phone.FlexGrid.SelectionMode.ListBox:
					if (invalidating)
					{
						rng.Column = 0;
						rng.Column2 = _grid.Columns.Count - 1;
					}
					break;
			}
			// adjust selection to visible grid area
			if (invalidating)
			{
				var gridView = _grid.ViewRange;
				// Frozen rows and columns stay visible, so the view is extended back to index 0
				// before clipping.
				if (_grid.Columns.Frozen > 0)
				{
					gridView.Column = 0;
				}
				if (_grid.Rows.Frozen > 0)
				{
					gridView.Row = 0;
				}
				rng = rng.Intersection(gridView);
			}
			return rng;
		}

		// gets the merged range
		private CellRangeDictionary GetRangeDelta(CellRange r1, CellRange r2)
		{
			_invCells.Clear();
			// The cursor cells are added before clipping, so they are repainted even when outside
			// the view.
			_invCells[new CellRange(r1.Row, r1.Column)] = null;
			_invCells[new CellRange(r2.Row, r2.Column)] = null;
			r1 = AdjustSelection(r1, true);
			r2 = AdjustSelection(r2, true);
			// Cells in exactly one of the two clipped ranges, the symmetric difference.
			foreach (var r in r1.Cells)
			{
				if (!r2.Contains(r))
				{
					_invCells[r] = null;
				}
			}
			foreach (var r in r2.Cells)
			{
				if (!r1.Contains(r))
				{
					_invCells[r] = null;
				}
			}
			return _invCells;
		}
		// gets the reference cell for MoveSelection.
		private CellRange GetReferenceCell(SelMove rowMove, SelMove colMove, bool extend)
		{
			// get current cell (the base from which selection will grow)
			var rng = _grid.Selection;
			// The move starts from the cursor cell alone, not the whole range.
			rng.SetRange(rng.Row, rng.Column); // discard existing selection

			// extend to full merged cell size
			if (!(_grid.Rows[rng.Row] is GroupRow)) // but no merged range for goup row
			{
				rng = _grid.GetMergedRange(_grid.Cells, rng);
			}

			// shrink to next cell to provide the base for a new selection

			// A forward move starts from the far edge of a merged cell, so it leaves the merged
			// range instead of landing inside it.
			if (rowMove == SelMove.Next || rowMove == SelMove.NextCell)
			{
				rng.Row = rng.BottomRow;
			}
			if (colMove == SelMove.Next || colMove == SelMove.NextCell)
			{
				rng.Column = rng.RightColumn;
			}
			return rng;
		}
	}
	#endregion
}
