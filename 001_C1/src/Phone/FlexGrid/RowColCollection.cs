using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;

namespace C1.Phone.FlexGrid
{
	/// <summary>
	/// Base class for the <see cref="RowCollection"/> and <see cref="ColumnCollection"/> classes.
	/// Keeps the items' layout (index, position and size along the panel) and reports every change
	/// to the panels through <see cref="ObservableCollection{T}.CollectionChanged"/>.
	/// </summary>
	/// <typeparam name="T"><see cref="Row"/> or <see cref="Column"/>.</typeparam>
	public class RowColCollection<T> : ObservableCollection<T>
		where T : RowCol
	{
		#region ** fields
		GridPanel _panel;
		int _defaultSize;
		int _frozen;
		double _indent;
		double _totalSize;
		int _maxGroupLevel = -1;
		bool _dirty = true;
		int _defer;             // DeferNotifications nesting
		bool _pending;          // a notification was held back while deferred
		#endregion

		#region ** ctor
		internal RowColCollection(GridPanel panel, int defaultSize)
		{
			_panel = panel;
			_defaultSize = defaultSize;
		}
		#endregion

		#region ** object model
		/// <summary>
		/// Gets or sets the number of leading rows or columns that stay in view when the grid scrolls.
		/// </summary>
		public int Frozen
		{
			get { return _frozen; }
			set
			{
				if (value != _frozen)
				{
					_frozen = Math.Max(0, value);
					OnItemChanged();
				}
			}
		}
		#endregion

		#region ** internal
		/// <summary>
		/// Gets the <see cref="C1FlexGrid"/> that owns the collection (may be null).
		/// </summary>
		internal C1FlexGrid Grid
		{
			get { return _panel != null ? _panel.Grid : null; }
		}
		/// <summary>
		/// Gets the panel that created the collection (other panels may share it).
		/// </summary>
		internal GridPanel Panel
		{
			get { return _panel; }
		}
		/// <summary>
		/// Gets the <see cref="CellType"/> of the panel that created the collection.
		/// </summary>
		internal CellType CellType
		{
			get { return _panel != null ? _panel.CellType : CellType.None; }
		}
		/// <summary>
		/// Gets or sets the size given to items whose size was not set (or was set to -1).
		/// </summary>
		internal int DefaultSize
		{
			get { return _defaultSize; }
			set
			{
				_defaultSize = value;
				OnItemChanged();
			}
		}
		/// <summary>
		/// Gets or sets the space before the first item.
		/// </summary>
		internal double Indent
		{
			get { return _indent; }
			set
			{
				if (value != _indent)
				{
					_indent = value;
					OnItemChanged();
				}
			}
		}
		/// <summary>
		/// Gets whether positions and sizes must be recomputed by <see cref="Update"/>.
		/// </summary>
		internal bool IsDirty
		{
			get { return _dirty; }
		}
		/// <summary>
		/// Recomputes each item's index and position when anything changed.
		/// </summary>
		internal virtual void Update()
		{
			if (_dirty)
			{
				_dirty = false;
				double pos = _indent;
				_maxGroupLevel = -1;
				for (int i = 0; i < Count; i++)
				{
					var item = this[i];
					item.ItemIndex = i;
					item.Position = pos;
					pos += GetItemSize(i);
					var gr = item as GroupRow;
					if (gr != null)
					{
						_maxGroupLevel = Math.Max(_maxGroupLevel, gr.Level);
					}
				}
				_totalSize = pos;
			}
		}
		/// <summary>
		/// Gets the size of an item: 0 when hidden, the default size when none was set.
		/// </summary>
		/// <remarks>
		/// This reads the item alone (no <see cref="Update"/>), so <see cref="ColumnCollection"/> can
		/// call it while sizing its columns.
		/// </remarks>
		internal double GetItemSize(int index)
		{
			var item = this[index];
			if (!item.IsVisible)
			{
				return 0;
			}
			return item.Size < 0 ? _defaultSize : item.Size;
		}
		/// <summary>
		/// Gets the offset of an item from the start of the panel.
		/// </summary>
		internal double GetItemPosition(int index)
		{
			Update();
			return this[index].Position;
		}
		/// <summary>
		/// Gets the extent of all items (including the indent).
		/// </summary>
		internal double GetTotalSize()
		{
			Update();
			return _totalSize;
		}
		/// <summary>
		/// Gets the extent of the frozen items (0 when none are frozen).
		/// </summary>
		internal double GetFrozenSize()
		{
			int last = Math.Min(_frozen, Count) - 1;
			return last < 0 ? 0 : GetItemPosition(last) + GetItemSize(last);
		}
		/// <summary>
		/// Gets the index of the item at a given offset: the last item that starts at or before it
		/// (so offsets past the end give the last item), or -1 before the first item.
		/// </summary>
		internal int GetItemAt(double position)
		{
			Update();
			int lo = 0, hi = Count - 1, index = -1;
			while (lo <= hi)
			{
				int mid = (lo + hi) / 2;
				if (this[mid].Position <= position)
				{
					index = mid;
					lo = mid + 1;
				}
				else
				{
					hi = mid - 1;
				}
			}
			return index;
		}
		/// <summary>
		/// Checks whether an item is one of the frozen items.
		/// </summary>
		internal bool IsFrozen(int index)
		{
			return index > -1 && index < _frozen;
		}
		/// <summary>
		/// Checks whether an item is selected (false for indices outside the collection, such as -1).
		/// </summary>
		internal bool IsSelected(int index)
		{
			return index > -1 && index < Count && this[index].Selected;
		}
		/// <summary>
		/// Gets the indices of the visible items in view: the frozen items, then those between
		/// first and last (inclusive).
		/// </summary>
		internal IEnumerable<int> EnumerateVisibleElements(int first, int last)
		{
			for (int i = 0; i < _frozen && i < first && i < Count; i++)
			{
				if (this[i].IsVisible)
				{
					yield return i;
				}
			}
			for (int i = Math.Max(0, first); i <= last && i < Count; i++)
			{
				if (this[i].IsVisible)
				{
					yield return i;
				}
			}
		}
		/// <summary>
		/// Gets the index of the first visible item, or -1.
		/// </summary>
		internal int FirstVisibleIndex
		{
			get
			{
				foreach (var i in EnumerateVisibleElements(0, Count - 1))
				{
					return i;
				}
				return -1;
			}
		}
		/// <summary>
		/// Gets the deepest <see cref="GroupRow.Level"/> in the collection, or -1 when it has no group rows.
		/// </summary>
		internal int MaxGroupLevel
		{
			get
			{
				Update();
				return _maxGroupLevel;
			}
		}
		/// <summary>
		/// Finds the visible item a selection move lands on; the index itself when there is none.
		/// </summary>
		/// <param name="index">Item the move starts from.</param>
		/// <param name="move">Direction of the move.</param>
		/// <param name="pageSize">Extent of a page, for page moves.</param>
		internal int FindVisibleCell(int index, SelMove move, double pageSize)
		{
			switch (move)
			{
				case SelMove.Next:
					for (int i = index + 1; i < Count; i++)
					{
						if (this[i].IsVisible) return i;
					}
					break;
				case SelMove.Previous:
					for (int i = Math.Min(index, Count) - 1; i > -1; i--)
					{
						if (this[i].IsVisible) return i;
					}
					break;
				case SelMove.Home:
					int first = FindVisibleCell(-1, SelMove.Next, pageSize);
					return first > -1 ? first : index;
				case SelMove.End:
					int last = FindVisibleCell(Count, SelMove.Previous, pageSize);
					return last < Count ? last : index;
				case SelMove.NextPage:
					if (index > -1 && index < Count)
					{
						// go one page down, but at least one visible item
						int i = GetItemAt(GetItemPosition(index) + pageSize);
						while (i > index && !this[i].IsVisible) i--;
						return i > index ? i : FindVisibleCell(index, SelMove.Next, pageSize);
					}
					return FindVisibleCell(index, SelMove.Home, pageSize);
				case SelMove.PreviousPage:
					if (index > -1 && index < Count)
					{
						// go one page up, but at least one visible item
						int i = Math.Max(0, GetItemAt(GetItemPosition(index) - pageSize));
						while (i < index && !this[i].IsVisible) i++;
						return i < index ? i : FindVisibleCell(index, SelMove.Previous, pageSize);
					}
					return FindVisibleCell(index, SelMove.Home, pageSize);
			}
			return index;
		}
		/// <summary>
		/// Holds back change notifications until the returned object is disposed, then raises one
		/// Reset if anything changed meanwhile.
		/// </summary>
		internal IDisposable DeferNotifications()
		{
			_defer++;
			return new Deferral(this);
		}
		/// <summary>
		/// Called by the items when one of their properties changed: layout must be recomputed and
		/// the panels must redraw.
		/// </summary>
		internal void OnItemChanged()
		{
			OnCollectionChanged(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
		}
		#endregion

		#region ** overrides
		/// <summary>
		/// Marks the layout dirty and raises the event (unless notifications are deferred).
		/// </summary>
		protected override void OnCollectionChanged(NotifyCollectionChangedEventArgs e)
		{
			_dirty = true;
			if (_defer > 0)
			{
				_pending = true;
				return;
			}
			base.OnCollectionChanged(e);
		}
		/// <summary>
		/// Attaches the item to this collection.
		/// </summary>
		protected override void InsertItem(int index, T item)
		{
			item.List = this;
			base.InsertItem(index, item);
		}
		/// <summary>
		/// Replaces an item, detaching the old one.
		/// </summary>
		protected override void SetItem(int index, T item)
		{
			this[index].List = null;
			item.List = this;
			base.SetItem(index, item);
		}
		/// <summary>
		/// Detaches and removes an item.
		/// </summary>
		protected override void RemoveItem(int index)
		{
			this[index].List = null;
			base.RemoveItem(index);
		}
		/// <summary>
		/// Detaches and removes all items.
		/// </summary>
		protected override void ClearItems()
		{
			foreach (var item in this)
			{
				item.List = null;
			}
			base.ClearItems();
		}
		#endregion

		#region ** Deferral
		class Deferral : IDisposable
		{
			RowColCollection<T> _owner;
			public Deferral(RowColCollection<T> owner)
			{
				_owner = owner;
			}
			public void Dispose()
			{
				if (_owner != null && --_owner._defer == 0 && _owner._pending)
				{
					_owner._pending = false;
					_owner.OnItemChanged();
				}
				_owner = null;
			}
		}
		#endregion
	}
}
