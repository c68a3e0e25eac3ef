using System;
using System.Collections.Generic;

namespace C1.Phone.FlexGrid
{
	/// <summary>
	/// Represents a group row in a <see cref="C1FlexGrid"/>.
	/// </summary>
	public class GroupRow : Row
	{
		public GroupRow()
		{
			// Group rows start read-only; the caller can still clear IsReadOnly.
			IsReadOnly = true;
		}
		private System.Windows.Data.CollectionViewGroup _groupData;
		private int _level = -1;
		

		//--- public methods
		//
		/// <summary>
		/// Gets or sets the <b>CollectionViewGroup</b> object that defines this group row.
		/// </summary>
        public System.Windows.Data.CollectionViewGroup Group
		{
			get { return _groupData; }
			set { _groupData = value; }
		}
		/// <summary>
		/// Gets or sets the level of the current group row in an outline.
		/// </summary>
		public int Level
		{
			get { return _level; }
			set
			{
				if (value != _level)
				{
					// The comparison uses the raw value, before clamping. Assigning a negative
					// value while the level is already 0 still raises "Level". The first
					// assignment always raises, because the field starts at -1.
					_level = Math.Max(0, value);
					OnPropertyChanged("Level");
				}
			}
		}
		/// <summary>
		/// Gets a value that reflects whether the group row has child rows.
		/// </summary>
		/// <returns><b>true</b> if the group row has child rows, otherwise <b>false</b>.</returns>
		public bool HasChildren
		{
			get
			{
				// check whether rows have been created
				if (Grid != null && Rows != null)
				{
					// force update
					Rows.Update();

					// get next/previous element
					bool below = Grid.GroupRowPosition == GroupRowPosition.AboveData;
					// With GroupRowPosition.AboveData, children follow the group row; otherwise
					// they precede it. So this checks the row after or before the group row.
					Row next = below && Index < Rows.Count - 1
						? Rows[Index + 1]
						: !below && Index > 0 ? Rows[Index - 1] : null;

					// has children: next row is not a group or has a deeper level
					GroupRow gr = next as GroupRow;
					// The group has children if the adjacent row is a data row or a group at a
					// deeper level. A group at the same or a shallower level means it is empty.
					return next != null && (gr == null || gr.Level > this.Level);
				}
				// This also returns true when the row is not attached to a grid or row collection.
				return true;
			}
		}
		/// <summary>
		/// Gets a value that determines whether the group row is collapsed.
		/// </summary>
		/// <remarks>
		/// Changing the value of this property automatically expands or collapses the group row. 
		/// The grid raises events before and after the change, and the change can be canceled.
		/// </remarks>
		public bool IsCollapsed
		{
			get { return GetFlag(RowColFlags.Collapsed); }
			// This does nothing if the value is unchanged or the row is not in a collection.
			set { if (value != IsCollapsed && Rows != null) SetCollapsed(value); }
		}

		internal void SetCollapsed(bool collapsed)
		{
			RowCollection rows = Rows;

			// The range is computed from group levels, not from flags, so it is the same before
			// and after the flag change.
			CellRange rng = GetCellRange();
			CellRangeEventArgs e = new CellRangeEventArgs(
				Grid.Cells, new CellRange(Index, -1));
			rows.Grid.OnGroupCollapsedChanging(e);
			if (!e.Cancel)
			{
				// Row flag notifications are batched until this block ends.
				using (rows.DeferNotifications())
				{
					bool below = Grid == null || Grid.GroupRowPosition == GroupRowPosition.AboveData;

					// set group flag
					this.SetFlag(RowColFlags.Collapsed, collapsed);

					// update child flags
					if (below)
					{
						// The loop starts after the group row itself. A nested group that is
						// already collapsed gets the flag, but its own children are skipped and
						// keep ParentCollapsed. They stay hidden when this group expands.
						for (int r = rng.TopRow + 1; r <= rng.BottomRow; r++)
						{
							rows[r].SetFlag(RowColFlags.ParentCollapsed, collapsed);

							// skip sub-groups
							GroupRow gr = rows[r] as GroupRow;
							if (gr != null && gr.IsCollapsed)
							{
								r = gr.GetCellRange().BottomRow;
							}
						}
					}
					else
					{
						// This mirrors the loop above for group rows placed below their data. The
						// group row is BottomRow, so the walk goes upward and a collapsed subgroup
						// jumps to its TopRow.
						for (int r = rng.BottomRow - 1; r >= rng.TopRow; r--)
						{
							rows[r].SetFlag(RowColFlags.ParentCollapsed, collapsed);

							// skip sub-groups
							GroupRow gr = rows[r] as GroupRow;
							if (gr != null && gr.IsCollapsed)
							{
								r = gr.GetCellRange().TopRow;
							}
						}
					}
				}
				rows.Grid.OnGroupCollapsedChanged(e);
			}
		}
		/// <summary>
		/// Gets the range of cells that make up data section of the outline owned by this row.
		/// </summary>
		/// <returns>A <see cref="CellRange"/> that represents the section requested.</returns>
		public CellRange GetCellRange()
		{
			RowCollection rows = Rows;
			int first = Index;
			int last = Index;
			bool below = Grid == null || Grid.GroupRowPosition == GroupRowPosition.AboveData;

			// get last
			if (below)
			{
				// The range ends just before the next group at the same or a shallower level, or
				// at the last row. For example, a level-0 group at row 2, data at 3–4, a level-1
				// group at 5, data at 6 and a level-0 group at 7 gives rows 2–6.
				last = rows.Count - 1;
				for (int r = first + 1; r <= last; r++)
				{
					GroupRow gr = rows[r] as GroupRow;
					if (gr != null && gr.Level <= this.Level)
					{
						last = r - 1;
						break;
					}
				}
			}
			else
			{
				// This mirrors the loop above: the range starts just after the previous group at
				// the same or a shallower level, or at row 0.
				first = 0;
				for (int r = last - 1; r >= first; r--)
				{
					GroupRow gr = rows[r] as GroupRow;
					if (gr != null && gr.Level <= this.Level)
					{
						first = r + 1;
						break;
					}
				}
			}

			// return range
			return new CellRange(first, 0, last, Grid.Columns.Count - 1);
		}
		/// <summary>
		/// Gets a collection with the data items represented by the data section of the outline owned by this row.
		/// </summary>
		public System.Collections.IEnumerable GetDataItems()
		{
			// The range passed here includes the group row's own position as well as its data
			// rows.
			CellRange rng = GetCellRange();
			return Rows.GetDataItems(rng);
		}
	}
}
