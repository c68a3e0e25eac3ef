using System;
using C1.Util;
using System.Linq;
using System.Windows;
using System.Windows.Data;
using System.Windows.Controls;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;

namespace C1.Phone.FlexGrid
{
	/// <summary>
	/// Represents a collection of <see cref="Row"/> objects.
	/// </summary>
	public class RowCollection : RowColCollection<Row>
	{
		#region ** ctor
		internal RowCollection(GridPanel panel, int defaultSize)
			: base(panel, defaultSize)
		{
		}
		#endregion

		#region ** object models

		/// <summary>
		/// Gets an enumerator for the data items bound to the rows in a given range.
		/// </summary>
		/// <param name="rng">Range of rows to look into (columns are ignored).</param>
		/// <returns>An <see cref="IEnumerable"/> containing the data items in the given range.</returns>
		public IEnumerable GetDataItems(CellRange rng)
		{
			for (int r = rng.TopRow; r <= rng.BottomRow; r++)
			{
				var row = this[r];
				// Group rows are skipped, so the sequence can be shorter than the range; only data
				// rows yield items.
				if (!(row is GroupRow)) // issue 738
				{
					yield return row.DataItem;
				}
			}
		}

		/// <summary>
		/// Gets a list containing the selected rows.
		/// </summary>
		/// <returns>A <see cref="List{Row}"/> with the selected rows.
		/// </returns>
		public List<Row> Selected
		{
			get
			{
				var rows = Grid.Rows;
				var sel = Grid.Selection;
				var list = Grid.SelectionMode == SelectionMode.ListBox;
				var ret = new List<Row>();
				for (int i = 0; i < rows.Count; i++)
				{
					// In ListBox mode only the per-row Selected flag counts. In other modes a row
					// also counts when the selection range covers it.
					if (rows[i].Selected || (!list && sel.ContainsRow(i)))
					{
						ret.Add(rows[i]);
					}
				}
				return ret;
			}
		}
		#endregion
	}
	/// <summary>
	/// Represents a collection of <see cref="Column"/> objects.
	/// </summary>
	public class ColumnCollection : RowColCollection<Column>
	{
		#region ** fields
		double _starCount, _availableSize;
		#endregion

		#region ** ctor
		internal ColumnCollection(GridPanel panel, int defaultSize)
			: base(panel, defaultSize)
		{
		}

		#endregion

		#region ** object model
		/// <summary>
		/// Gets the column with the specified name, if it belongs to the collection.
		/// </summary>
		/// <param name="colName">Case-insensitive name of the column to find.</param>
		/// <returns>The <see cref="Column"/> with the specified name.</returns>
		public Column this[string colName]
		{
			get { return this[IndexOf(colName)]; }
		}
		/// <summary>
		/// Determines whether the column specified is in the collection.
		/// </summary>
		/// <param name="colName">Case-insensitive name of the column to seek.</param>
		/// <returns><c>True</c> if a column in the collection has the specified name, <c>false</c> otherwise.</returns>
		public bool Contains(string colName)
		{
			return IndexOf(colName) > -1;
		}
		/// <summary>
		/// Gets the index of a column with the specified name.
		/// </summary>
		/// <param name="colName">Case-insensitive name of the column to seek.</param>
		/// <returns>The index of the column with the specified name, or -1 if the name is not found.</returns>
		public int IndexOf(string colName)
		{
			// search by columnname first
			for (int i = 0; i < this.Count; i++)
			{
				// A ColumnName match on any column beats a BoundPropertyName match, even on an
				// earlier column. A null name matches the first column whose name is null.
				if (string.Equals(colName, this[i].ColumnName, StringComparison.OrdinalIgnoreCase))
				{
					return i;
				}
			}
			// search by boundpropertyname second
			for (int i = 0; i < this.Count; i++)
			{
				if (string.Equals(colName, this[i].BoundPropertyName, StringComparison.OrdinalIgnoreCase))
				{
					return i;
				}
			}
			// not found
			return -1;
		}
		/// <summary>
		/// Gets a list containing the selected columns.
		/// </summary>
		/// <returns>A <see cref="List{Column}"/> with the selected columns.</returns>
		public List<Column> Selected
		{
			get
			{
				var ret = new List<Column>();
				foreach (var col in this)
				{
					if (col.Selected)
					{
						ret.Add(col);
					}
				}
				return ret;
			}
		}
		#endregion

		#region ** implementation

		/// <summary>
		/// Nothing is stored or raised while the last Update found no star columns, or while the
		/// size is unchanged. Repeated layout passes at the same width therefore cause no Reset.
		/// </summary>
		internal void UpdateStarSizes(double sz)
		{
			if (_starCount > 0 && sz != _availableSize)
			{
				_availableSize = sz;
				this.OnCollectionChanged(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
			}
		}
		internal override void Update()
		{
			if (IsDirty)
			{
				// initialize
				_starCount = 0;
				double fixedSize = 0;

				// calculate total star size, fixed size for non-star columns
				for (int i = 0; i < this.Count; i++)
				{
					Column col = this[i];
					if (col.Width.IsStar)
					{
						_starCount += col.Width.Value;
					}
					else
					{
						if (col.Width.IsAuto)
						{
							col.SetSize(-1);
							fixedSize += this.GetItemSize(i);
						}
						else
						{
							col.SetSize(col.Width.Value);
							fixedSize += this.GetItemSize(i);
						}
					}
				}

				// with star columns
				if (_starCount > 0 && Grid != null)
				{
					// calculate new star size
					double rawSize = _availableSize - this.Indent - fixedSize;
					// baseSize is pixels per star unit, truncated, and rest is the leftover.
					// Example: 301 free, columns 1* and 2*: base 100, rest 1, so the first star
					// column gets 101 and the second gets 200. With no free space, base is 0 and
					// rest is not positive, so star columns fall back to MinWidth.
					int baseSize = (rawSize > 0) ? (int)(rawSize / _starCount) : 0;
					int rest = (int)(rawSize - baseSize * _starCount + 0.5);

					// assign space to star columns
					foreach (var col in this)
					{
						if (col.Width.IsStar)
						{
							// set star column size, fit rounding diffs to columns
							double newWidth = col.Width.Value * baseSize;
							// Each star column takes at most one leftover pixel, in collection
							// order. Any leftover beyond the number of star columns is dropped.
							if (rest > 0)
							{
								newWidth++;
								rest--;
							}
							// MaxWidth is applied before MinWidth, so MinWidth wins if the two
							// conflict.
							if (newWidth > col.MaxWidth)
							{
								newWidth = col.MaxWidth;
							}
							if (newWidth < col.MinWidth)
							{
								newWidth = col.MinWidth;
							}
							col.SetSize(newWidth);
						}
					}
				}
				
				// update propagation
				base.Update();
			}
		}
		#endregion
	}

	/// <summary>
	/// Provides methods that allow a Type object to be converted 
	/// into another representation. 
	/// </summary>
	public class DataTypeConverter : System.ComponentModel.TypeConverter
	{
		//----------------------------------------------------
		#region ** TypeConverter

		/// <summary>
		/// Returns whether this type  converter can convert an object of the given type to 
		/// the type of this converter.
		/// </summary>
		/// <param name="context">An <see cref="System.ComponentModel.ITypeDescriptorContext"/> that provides a format context.</param>
		/// <param name="sourceType">A <see cref="System.Type"/> that you wish to convert from.</param>
		/// <returns><c>True</c> if this converter can perform the conversion; otherwise, <c>false</c>.</returns>
		public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType)
		{
			return sourceType == typeof(string);
		}

		/// <summary>
		/// Converts the specified type name to a <see cref="System.Type"/>.
		/// </summary>
		/// <param name="context">An <see cref="System.ComponentModel.ITypeDescriptorContext"/> that provides a format context.</param>
		/// <param name="culture">An optional <see cref="System.Globalization.CultureInfo"/>.</param>
		/// <param name="value">The object to convert.</param>
		/// <returns>The converted object.</returns>
		public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
		{
			// Lookup ignores case and returns null instead of throwing for an unknown name. A
			// non-string value makes the cast throw.
			return Type.GetType((string)value, false, true);
		}
		#endregion
	}

	/// <summary>
	/// Class to help with single property binding evaluation
	/// </summary>
    static class BindingHelper
    {
        /// <summary>
        /// One shared element serves every call. Calls must not overlap and must run on the thread
        /// that owns it.
        /// </summary>
        static FrameworkElement _obj = new TextBlock();
        static DependencyProperty _prop = FrameworkElement.TagProperty;

        internal static object GetValue(Binding b, object item)
        {
            _obj.DataContext = item;
            // Each call replaces the previous binding on the shared property.
            _obj.SetBinding(_prop, b);
            var val = _obj.GetValue(_prop);
            // Clearing DataContext stops the shared element from holding on to the item after the
            // call.
            _obj.DataContext = null;
            return val;
        }
        internal static void SetValue(Binding b, object item, object value)
        {
            _obj.DataContext = item;
            _obj.SetBinding(_prop, b);
            // The item changes only through the binding, so b needs a mode that writes back to the
            // source.
            _obj.SetValue(_prop, value);
            _obj.DataContext = null;
        }
    }
}
