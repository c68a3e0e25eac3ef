using System;

namespace C1.Phone.FlexGrid
{
	/// <summary>
	/// Represents a row in a <see cref="C1FlexGrid"/>: a data row (<see cref="BoundRow"/>), a
	/// <see cref="GroupRow"/>, or an unbound row whose values the row keeps itself.
	/// </summary>
	public class Row : RowCol
	{
		//--- fields
		//
		object _dataItem;
		UnboundRowStorage _values;

		//--- public methods
		//
		/// <summary>
		/// Creates a new unbound row.
		/// </summary>
		public Row()
		{
		}
		/// <summary>
		/// Gets the data item the row is bound to (null for unbound rows and group rows).
		/// </summary>
		public object DataItem
		{
			get { return _dataItem; }
			protected internal set { _dataItem = value; }
		}
		/// <summary>
		/// Gets the <see cref="RowCollection"/> that owns the row (null when the row is not in a grid).
		/// </summary>
		public RowCollection Rows
		{
			get { return List as RowCollection; }
		}
		/// <summary>
		/// Gets the index of the row in its <see cref="Rows"/> collection (-1 when not in one).
		/// </summary>
		public int Index
		{
			get
			{
				var rows = Rows;
				if (rows == null)
				{
					return -1;
				}
				rows.Update();
				return ItemIndex;
			}
		}
		/// <summary>
		/// Gets the rendered height of the row (0 when the row is hidden).
		/// </summary>
		public double ActualHeight
		{
			get
			{
				int index = Index;
				return index < 0 ? 0 : Rows.GetItemSize(index);
			}
		}
		/// <summary>
		/// Gets or sets the value of the cell in a given column.
		/// </summary>
		/// <remarks>
		/// Bound rows read and write the data item through the column's binding (writing needs a
		/// two-way binding). Other cells keep their values in the row, converted by the rules of
		/// <see cref="UnboundRowStorage"/>; a value that does not convert to the column's
		/// <see cref="Column.DataType"/> is refused and the old value stays.
		/// </remarks>
		public object this[Column col]
		{
			get
			{
				if (_dataItem != null && col.ValueBinding != null)
				{
					return BindingHelper.GetValue(col.ValueBinding, _dataItem);
				}
				object value = null;
				if (_values != null)
				{
					_values.TryGetValue(col, out value);
				}
				return value;
			}
			set
			{
				if (_dataItem != null && col.ValueBinding != null)
				{
					BindingHelper.SetValue(col.ValueBinding, _dataItem, value);
					return;
				}
				if (_values == null)
				{
					_values = new UnboundRowStorage(this);
				}
				// header panels are repainted by GridPanel's indexer; data cells are repainted here
				var panel = GridPanel;
				if (_values.SetValue(col, value) && panel != null && panel.CellType == CellType.Cell)
				{
					panel.Invalidate(new CellRange(Index, col.Index));
				}
			}
		}
		/// <summary>
		/// Gets the text shown for the value of an unbound cell, through the column's
		/// <see cref="Column.ValueConverter"/> and <see cref="Column.Format"/>.
		/// </summary>
		/// <param name="col">Column of the cell.</param>
		/// <returns>The formatted value.</returns>
		public string GetDataFormatted(Column col)
		{
			return col.FormatValue(this[col]);
		}

		/// <summary>
		/// Gets the <see cref="C1FlexGrid"/> that owns the row (may be null).
		/// </summary>
		public override C1FlexGrid Grid
		{
			get { return Rows != null ? Rows.Grid : null; }
		}
		/// <summary>
		/// Gets the <see cref="GridPanel"/> that owns the row's collection (may be null).
		/// </summary>
		public override GridPanel GridPanel
		{
			get { return Rows != null ? Rows.Panel : null; }
		}

		//--- internal methods
		//
		/// <summary>
		/// Refreshes the row after its values were committed or restored: its cells are built
		/// again from the current values, so they show the item's current state.
		/// </summary>
		internal void UpdateErrors()
		{
			var panel = GridPanel;
			int index = Index;
			if (panel != null && index > -1 && panel.Columns.Count > 0)
			{
				panel.Invalidate(new CellRange(index, 0, index, panel.Columns.Count - 1));
			}
		}
		/// <summary>
		/// Tells the owning collection that the row changed, so layout and cells are refreshed.
		/// </summary>
		protected override void OnPropertyChanged(string name)
		{
			var rows = Rows;
			if (rows != null)
			{
				rows.OnItemChanged();
			}
		}
	}
}
