using System;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media.Animation;

namespace C1.Phone.FlexGrid
{
	using Util = C1.Util.Util;

	/// <summary>
	/// Drives cell editing for one grid. _editor is non-null only while a cell editor is active.
	/// _editRange outlives the cell edit: FinishEditing keeps it, and only CommitRowChanges clears
	/// it. So _editRange tracks the row being edited and _editor tracks the cell.
	/// </summary>
	internal class EditHandler
	{
		C1FlexGrid _grid;
		FrameworkElement _editor;
		CellRange _editRange;
		bool _fullEdit;
		ValidationErrorEventArgs _validationErrors;
		/// <summary>
		/// Read after the editor is created. On cancel it is written back only for single-cell
		/// ranges.
		/// </summary>
		object _editingCellOriginalValue;

		internal EditHandler(C1FlexGrid grid)
		{
			_grid = grid;
			_editRange = CellRange.Empty;

			_grid.DoubleTap += _grid_DoubleTap;
			_grid.LostFocus += _grid_LostFocus;
			_grid.SelectionChanging += _grid_SelectionChanging;
			_grid.KeyDown += _grid_KeyDown;
		}

		/// <summary>
		/// Returns true only when an editor was created. Returns false when the pending edit cannot
		/// finish, the cell is not editable, BeginningEdit is canceled, or the row object changes
		/// during select and scroll. fullEdit keeps cursor keys inside the editor.
		/// </summary>
		public bool StartEditing(bool fullEdit, int row, int col)
		{
			// end of current edit if there is one
			if (!FinishEditing(false))
			{
				return false;
			}

			// make sure cell allows editing
			if (!AllowEditing(row, col))
			{
				return false;
			}

			// get data item currently being edited (if any)
			var rowToEdit = _grid.Rows[row];

			// fire BeginningEdit (allow canceling)
			var range = _grid.GetMergedRange(_grid.Cells, new CellRange(row, col));
			var e = new CellEditEventArgs(_grid.Cells, range, null, false);
			_grid.OnBeginningEdit(e);
			if (e.Cancel)
			{
				return false;
			}

			// make sure cell is selected
			if (_grid.Selection.Row != row || _grid.Selection.Column != col)
			{
				// Selecting another row raises SelectionChanging, which commits the previous row's
				// item edit.
				_grid.Select(row, col, false);
			}

			// scroll row into view
			_grid.ScrollIntoView(row, col);

			// make sure cell still allows editing
			if (!(AllowEditing(row, col) && rowToEdit == _grid.Rows[row]))
			{
				return false;
			}

			// if the collection view supports editing, start editing item
			var item = _grid.Rows[row].DataItem;
			// Merged ranges open no item edit. Their cells are written one by one when the edit
			// finishes.
			if (item != null && range.IsSingleCell)
			{
				var ecv = _grid.CollectionView as IEditableCollectionView;
				// Skipping the item already in edit keeps one item edit open while moving between
				// cells of a row.
				if (ecv != null && ecv.CurrentEditItem != item)
				{
					ecv.EditItem(item);
				}
			}

			// get editor and prepare it for editing
			var factory = _grid.GetCellFactory();
			_editor = factory.CreateCellEditor(_grid, CellType.Cell, range);
			// With no editor, _editRange and _fullEdit keep their previous values and the method
			// returns false.
			if (_editor != null)
			{
				// prepare cell for editing
				e = new CellEditEventArgs(_grid.Cells, range, _editor, false);
				_grid.OnPrepareCellForEdit(e);

				// start editing the range
				_editRange = range;
				_fullEdit = fullEdit;
				_grid.Cells.ActivateEditor(_editor, _editRange);

				// set focus and caret position on editor
				ActivateEditor();
			}

			// save original editing value (to restore if edit is canceled)
			_editingCellOriginalValue = _grid[row, col];

			// done
			return _editor != null;
		}

		/// <summary>
		/// Returns true when nothing is being edited or the edit ended. Returns false only after
		/// validation errors, leaving _editor and the saved value in place for correction.
		/// </summary>
		public bool FinishEditing(bool cancel)
		{
			// get rid of validation errors
			_validationErrors = null;

			// are we editing?
			if (_editor == null)
			{
				return true;
			}

			// if we're not editing a valid cell range, cancel the editor
			if (!_grid.IsRangeValid(_editRange))
			{
				// Removed rows or columns leave nothing to write to, so the edit is forced to
				// cancel.
				cancel = true;
			}

			// notify listeners
			// give them a chance to cancel the edits
			var e = new CellEditEventArgs(_grid.Cells, _editRange, _editor, cancel);
			// Listeners can turn a commit into a cancel but never the reverse, because the flags
			// are OR-ed.
			_grid.OnCellEditEnding(e);

			// done?
			cancel |= e.Cancel;

			// if cancelling, restore original data
			if (cancel)
			{
				// stop binding so values don't overwrite real data
				Util.CancelBindings(_editor);

				// if range is still valid, update errors
				if (_grid.IsRangeValid(_editRange))
				{
					// Errors are refreshed even on cancel, so they reflect the restored state.
					_grid.Rows[e.Row].UpdateErrors();
					if (_editRange.IsSingleCell)
					{
						// restore original value
						_grid[e.Row, e.Column] = _editingCellOriginalValue;
					}
				}
			}

			// update edited value if not canceling
			else
			{
				// A merged range gets the single editor value in every cell. For example, a 1x3
				// merge is written three times.
				if (!_editRange.IsSingleCell)
				{
					// update all cells in the range
					var value = Util.GetValueFromBindings(_editor);
					foreach (var rng in _editRange.Cells)
					{
						_grid[rng.Row, rng.Column] = value;
					}
				}
				else if (_grid.Columns[e.Column].Binding == null || _grid.Rows[e.Row].DataItem == null)
				{
					// just update this value
					var value = Util.GetValueFromBindings(_editor);
					// Unbound column, or a row without a data item: the value goes through the
					// grid indexer rather than a binding.
					_grid[e.Row, e.Column] = value;
				}
				else
				{
					// update bindings and validation errors
					Util.UpdateBindingSource(_editor);
					// Returning here keeps the editor open. _editor and the original value stay
					// set.
					if (_validationErrors != null)
					{
						return false;
					}
					_grid.Rows[e.Row].UpdateErrors();
				}
			}

			// dispose of editor and invalidate the affected cells
			var editor = _editor;
			_editor = null;
			// an edit ended here (not by the editor's popup) closes that popup too
			var popupEditor = Util.GetFirstChildOfType<C1FlexGridEditor>(editor);
			if (popupEditor != null)
			{
				popupEditor.ClosePopup(cancel);
			}
			_grid.Cells.Invalidate(_editRange);
			// Aggregates are recalculated only for the range's top-left column, if it is still there.
			if (_grid.IsRangeValid(_editRange))
			{
				_grid.UpdateFooterAggregates(_grid.Columns[e.Column]);
			}

			// clear edit data
			_editingCellOriginalValue = null;

			// notify listeners
			_grid.OnCellEditEnded(e);

			// done
			return true;
		}
		public FrameworkElement ActiveEditor
		{
			get { return _editor; }
		}

		#region Private

		/// <summary>
		/// Has no side effects, so StartEditing calls it both before and after selecting. OneTime
		/// and OneWay bindings make the cell read-only. Unbound columns are allowed.
		/// </summary>
		public bool AllowEditing(int row, int col)
		{
			// if the grid is read-only, we're done
			if (_grid.IsReadOnly)
			{
				return false;
			}

			// make sure the cell exists
			if (row < 0 || col < 0 || row > _grid.Rows.Count - 1 || col > _grid.Columns.Count - 1)
			{
				// With 5 rows, only indices 0 to 4 pass.
				return false;
			}

			// check column and row
			var column = _grid.Columns[col];
			var item = _grid.Rows[row];
			if (column.IsReadOnly || item.IsReadOnly)
			{
				return false;
			}

			// check for read-only bindings
			var binding = column.Binding;
			if (binding != null)
			{
				if (binding.Mode == BindingMode.OneTime || binding.Mode == BindingMode.OneWay)
				{
					return false;
				}
			}

			// yes, allowed
			return true;
		}

		/// <summary>
		/// Focuses the first Control inside the editor. A text box also gets all its text selected,
		/// so typing replaces the old value.
		/// </summary>
		private void ActivateEditor()
		{
			// focus and select editor content
			if (_editor != null)
			{
				// handle navigation keys in the editor
				_editor.KeyDown += _editor_KeyDown;

				// focus the editor
				var editor = Util.GetFirstChildOfType<Control>(_editor);
				if (editor != null)
				{
					editor.Focus();

					// select all text if the editor is a text box
					var textbox = Util.GetFirstChildOfType<TextBox>(_editor);
					if (textbox != null)
					{
						textbox.SelectAll();
					}
				}
			}
		}
		/// <summary>
		/// Ends the row-level edit. Returns false, keeping _editRange, when the cell cannot finish
		/// or a RowEditEnding listener cancels. Returns true when no row is being edited. The args
		/// are built before FinishEditing, so Editor still refers to the closed editor.
		/// </summary>
		private bool CommitRowChanges(bool cancel)
		{
			// check edit range
			if (_grid.IsRangeValid(_editRange))
			{
				// notify listeners of RowEditEnding
				var e = new CellEditEventArgs(_grid.Cells, _editRange, _editor, cancel);
				if (!FinishEditing(cancel))
				{
					// RowEditEnding still fires, with Cancel already set, so listeners see the
					// blocked commit.
					e.Cancel = true;
				}
				_grid.OnRowEditEnding(e);
				if (e.Cancel)
				{
					return false;
				}

				// clear edit range
				_editRange = CellRange.Empty;

				// finish editing data
				var ecv = _grid.CollectionView as IEditableCollectionView;
				if (ecv != null)
				{
					if (ecv.IsEditingItem)
					{
						// A view that cannot cancel gets CommitEdit even when cancel is requested.
						if (cancel && ecv.CanCancelEdit)
						{
							ecv.CancelEdit();
						}
						else
						{
							ecv.CommitEdit();
						}
					}
				}

				// notify listeners
				_grid.OnRowEditEnded(e);
			}

			// done
			return true;
		}

		//---------------------------------------------------------------------------
		// event handlers

		private void _grid_KeyDown(object sender, KeyEventArgs e)
		{
			var range = _grid.Selection;
			switch (e.Key)
			{
				// Escape: cancel editing
				case Key.Escape:
					if (_grid.IsRangeValid(_editRange))
					{
						e.Handled = true;
						CommitRowChanges(true);
					}
					break;

				// F2: begin editing
				case Key.F2:
					if (_grid.IsRangeValid(range))
					{
						e.Handled = true;
						StartEditing(true, range.Row, range.Column);
					}
					break;

				// data key: begin editing and update value
				default:
					// Only unmodified or Shift-modified character keys start an edit, so Ctrl and
					// Alt shortcuts pass through.
					if (WantsInputKey(e) && ActiveEditor == null && (Keyboard.Modifiers & ~ModifierKeys.Shift) == ModifierKeys.None)
					{
						_grid.StartEditing(false);
						var textbox = Util.GetFirstChildOfType<TextBox>(_editor);
						if (textbox != null)
						{
							textbox.Focus();
							return;
						}
						if (e.Key == Key.Space)
						{
							var chk = Util.GetFirstChildOfType<CheckBox>(_editor);
							if (chk != null)
							{
								// IsChecked is nullable, and negating null yields null. So
								// indeterminate becomes true, and true and false are flipped.
								chk.IsChecked = (chk.IsChecked.HasValue) ? !chk.IsChecked : true;
							}
						}
					}
					break;
			}
		}
		/// <summary>
		/// True for keys that produce a character and should begin editing.
		/// </summary>
		static bool WantsInputKey(KeyEventArgs e)
		{
			// numerics and letters
			if ((e.Key >= Key.A && e.Key <= Key.Z) ||
				(e.Key >= Key.D0 && e.Key <= Key.D9) ||
				(e.Key >= Key.NumPad0 && e.Key <= Key.NumPad9))
			{
				return true;
			}

			// space and numeric keypad operators
			switch (e.Key)
			{
				case Key.Space:
				case Key.Multiply:
				case Key.Add:
				case Key.Subtract:
				case Key.Decimal:
				case Key.Divide:
					return true;
			}

			// others
			switch (e.PlatformKeyCode)
			{
				case 186: // ";:" for US
				case 187: // "+" any country
				case 188: // "," any country
				case 189: // "-" any country
				case 190: // "." any country
				case 191: // "/?" for US
				case 219: // "[{" for US
				case 220: // "|\" for US
				case 221: // "]}" for US
				case 222: // ""'" for US
					return true;
			}

			// no, this key is not handled
			return false;
		}
		/// <summary>
		/// Edits only when the double tap lands on the selection's anchor cell. Other taps stay
		/// unhandled.
		/// </summary>
		void _grid_DoubleTap(object sender, C1GestureEventArgs e)
		{
			// get grid element under the finger
			var pos = e.GetPosition(_grid);
			var hti = _grid.HitTest(pos);
			if (hti.CellType == CellType.Cell)
			{
				// get selection
				var range = _grid.Selection; // selected range
				if (hti.CellRange.Row == range.Row && hti.CellRange.Column == range.Column)
				{
					// handle the event
					e.Handled = true;

					// begin edit (full)
					StartEditing(true, range.Row, range.Column);
				}
			}
		}
		/// <summary>
		/// Focus moving into the editor stays inside the grid, so no commit happens then.
		/// </summary>
		void _grid_LostFocus(object sender, RoutedEventArgs e)
		{
			// close current edit when the control loses focus
			// but not when we lose focus because the editor is taking focus
			if (!Util.ContainsFocus(_grid))
			{
				if (_grid.IsRangeValid(_editRange))
				{
					CommitRowChanges(false);
				}
			}
		}
		/// <summary>
		/// Leaving the edited row commits it. A failed commit cancels the selection change and
		/// keeps the user on the row. Moving within the row only finishes the cell, and its result
		/// is ignored.
		/// </summary>
		void _grid_SelectionChanging(object sender, CellRangeEventArgs e)
		{
			// check whether we're leaving the row being edited
			if (_grid.IsRangeValid(_editRange) && _editRange.Row != e.Row)
			{
				if (!CommitRowChanges(false))
				{
					e.Cancel = true;
					return;
				}
			}

			// otherwise, finish editing this cell
			else if (_editor != null)
			{
				FinishEditing(false);
			}
		}
		void _editor_KeyDown(object sender, KeyEventArgs e)
		{
			switch (e.Key)
			{
				// F2: allow cursor keys while editing
				case Key.F2:
					e.Handled = true;
					// F2 toggles full edit. While it is on, cursor keys move the caret instead of
					// leaving the cell.
					_fullEdit = !_fullEdit;
					break;

				// Escape: cancel editing
				case Key.Escape:
					e.Handled = true;
					if (FinishEditing(true))
					{
						_grid.Focus();
					}
					break;

				// Tab and Enter: finish editing, go to next cell
				case Key.Tab:
				case Key.Enter:
					// The key is replayed to the grid only after the value is committed, so
					// selection moves past a stored value. On failure it is swallowed and focus
					// stays in the editor.
					if (FinishEditing(false))
					{
						_grid.Focus();
						_grid.HandleKeyDown(e);
					}
					else
					{
						e.Handled = true;
					}
					break;

				// cursor keys: finish editing unless in full edit mode, go to next cell
				case Key.Up:
				case Key.Down:
				case Key.Left:
				case Key.Right:
				case Key.Home:
				case Key.End:
				case Key.PageUp:
				case Key.PageDown:
					if (!_fullEdit)
					{
						if (FinishEditing(false))
						{
							_grid.Focus();
							_grid.HandleKeyDown(e);
						}
						else
						{
							e.Handled = true;
						}
					}
					// Cursor keys are always marked handled here, whatever the full-edit state.
					e.Handled = true;
					break;
			}
		}

		void _editor_PreviewKeyDown(object sender, KeyEventArgs e)
		{
			switch (e.Key)
			{
				case Key.Up:
				case Key.Down:
				case Key.Left:
				case Key.Right:
				case Key.Home:
				case Key.End:
				case Key.PageUp:
				case Key.PageDown:
					if (!_fullEdit)
					{
						FinishEditing(false);
						_grid.Focus();
						_grid.HandleKeyDown(e);
						e.Handled = true;
					}
					break;
			}
		}


		#endregion
	}
}
