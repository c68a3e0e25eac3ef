using System;
using System.ComponentModel;
using System.Windows.Media;
using System.Windows;
using System.Windows.Controls;
using System.Collections;

using System.Collections.Generic;

namespace C1.Phone.FlexGrid
{
	/// <summary>
	/// Base class for the <see cref="Row"/> and <see cref="Column"/> classes.
	/// </summary>
	public abstract class RowCol
	{
		//--- public methods
		//
		/// <summary>
		/// Gets a value that determines whether the row/cell is visible.
		/// </summary>
		[DefaultValue(true)]
		public bool Visible
		{
			get { return GetFlag(RowColFlags.Visible); }
			set { SetFlag(RowColFlags.Visible, value); }
		}


		/// <summary>
		/// Gets a value that reflects whether the row/cell is visible.
		/// </summary>
		/// <remarks>
		/// This property returns <c>false</c> when the row has <see cref="Visible"/> set to <c>false</c>
		/// or when the row has a collapsed parent row, and it returns <c>true</c> if the row is visible.
		/// </remarks>
		public bool IsVisible
		{
			// Visible keeps the value set by the caller, and ParentCollapsed is set separately
			// when an enclosing group row collapses. Expanding the group therefore restores each
			// row's own Visible setting.
			get { return GetFlag(RowColFlags.Visible) && !GetFlag(RowColFlags.ParentCollapsed); }
		}

		/// <summary>
		/// Gets a value that determines whether the user can resize the column or row.
		/// </summary>
		[DefaultValue(true)]
		public bool AllowResizing
		{
			// The flag-backed properties are stored as bits in one RowColFlags value. The
			// DefaultValue attributes describe the bits expected in RowDefault.
			get { return GetFlag(RowColFlags.AllowResizing); }
			set { SetFlag(RowColFlags.AllowResizing, value); }
		}

		/// <summary>
		/// Gets a value that determines whether the user can drag the column or row.
		/// </summary>
		[DefaultValue(true)]
		public bool AllowDragging
		{
			get { return GetFlag(RowColFlags.AllowDragging); }
			set { SetFlag(RowColFlags.AllowDragging, value); }
		}

		/// <summary>
		/// Gets a value that determines whether this row or column can be merged
		/// if it has identical values in adjacent cells.
		/// </summary>
		/// <remarks>
		/// This property only applies if the <see cref="C1FlexGrid.AllowMerging"/>
		/// property value is set to Spill, Columns, or Rows, or All. 
		/// If the row or column is bound, then the data type of the bound object must
		/// implement the IComparable interface.
		/// </remarks>
		/// <seealso cref="C1FlexGrid.AllowMerging"/>
		public bool AllowMerging
		{
			get { return GetFlag(RowColFlags.AllowMerging); }
			set { SetFlag(RowColFlags.AllowMerging, value); }
		}

		/// <summary>
		/// Gets or sets a value that determines whether the row/column is part of the current selection.
		/// </summary>
		/// <remarks>
		/// Use the row and columns' <see cref="Selected"/> property to select or unselect
		/// them programmatically when the grid's <see cref="C1FlexGrid.SelectionMode"/>
		/// property is set to one of the desired selection modes (<see cref="SelectionMode.ListBox"/> or
		/// <see cref="SelectionMode.MultiRange"/>). 
		/// 
		/// For example, you can select all the rows that match a certain condition with the following code:
		/// <code lang="cs">
		/// foreach (Row r in _grid.Rows)
		/// {
		///     Order order = r.DataItem as Order;
		///     if (order != null)
		///         r.Selected = order.Freight > 100;
		/// }
		/// </code>
		/// <code lang="vb">
		/// For Each r As Object In _grid.Rows
		///     Dim order As Order = TryCast(r.DataItem, Order)
		///     If order IsNot Nothing Then
		///         r.Selected = order.Freight > 100
		///     End If
		/// Next r
		/// </code>
		/// </remarks>
		public virtual bool Selected
		{
			// This is virtual so that derived rows or columns can add behaviour to selection. The
			// base version only sets a flag bit.
			get { return this.GetFlag(RowColFlags.Selected); }
			set { this.SetFlag(RowColFlags.Selected, value); }
		}

		/// <summary>
		/// Gets or sets a value that determines whether the grid's user interface allows
		/// users to enter data on this column or row.
		/// </summary>
		public bool IsReadOnly
		{
			get { return GetFlag(RowColFlags.ReadOnly); }
			set
			{
				SetFlag(RowColFlags.ReadOnly, value);
			}
		}

		//--- public styles
		//

		/// <summary>
		/// Gets or sets the cell style that applies to cells in this column or row.
		/// </summary>
		/// <remarks>
		/// Use this property to specify alternate font, colors, and alignment for
		/// individual rows or columns.
		///  
		/// When you set one of the individual styles (such as the <b>FontFamily</b>
		/// or the <b>HorizontalAlignment</b>), this is actually mapped into the corresponding
		/// <see cref="CellStyle"/> property, so if you set the column's
		/// <b>HorizontalAlignment</b> property in code or XAML, then you will find that
		/// you can reference the <see cref="CellStyle"/> property to get your value.
		/// </remarks>
		public CellStyle CellStyle
		{
			get { return _style; }
			set
			{
				// Detaching the handler from the old style comes before the swap. Without it, a
				// style that was replaced or shared with other rows would keep invalidating this
				// grid. When Grid is null (not attached), only the subscription changes.
				if (_style != value)
				{
					if (_style != null) _style.PropertyChanged -= _style_PropertyChanged;
					_style = value;
					if (_style != null) _style.PropertyChanged += _style_PropertyChanged;
					if (Grid != null) Grid.Invalidate();
				}
			}
		}
		/// <summary>
		/// Gets or sets the cell style that applies to the header cell in this column or row.
		/// </summary>
		/// <remarks>
		/// Use this property to specify alternate font, colors, and alignment for individual
		/// column or row headers.
		/// 
		/// When you set one of the individual style properties (such as the <b>HeaderFontFamily</b>)
		/// the value is actually mapped into the corresponding <see cref="HeaderCellStyle"/> properties.
		/// </remarks>
		public CellStyle HeaderCellStyle
		{
			get { return _styleHdr; }
			set
			{
				// This follows the same rules as CellStyle. Both styles share one handler, so a
				// change to either one repaints the whole grid.
				if (_styleHdr != value)
				{
					if (_styleHdr != null) _styleHdr.PropertyChanged -= _style_PropertyChanged;
					_styleHdr = value;
					if (_styleHdr != null) _styleHdr.PropertyChanged += _style_PropertyChanged;
					if (Grid != null) Grid.Invalidate();
				}
			}
		}

		/// <summary>
		/// Gets or sets the FontFamily to use for cells in this column or row.
		/// </summary>
		/// <remarks>
		/// The <see cref="FontFamily"/> property is one of the shortcut properties that is actually
		/// shorthand for <see cref="CellStyle.FontFamily"/> property.
		/// </remarks>
		[DefaultValue(null)]
		public FontFamily FontFamily
		{
			// The getters never create a style and return null when none is set. The setters go
			// through GetStyle, so even assigning null creates an empty CellStyle on first use.
			get { return (CellStyle != null) ? CellStyle.FontFamily : null; }
			set { this.GetStyle(false).FontFamily = value; }
		}
		/// <summary>
		/// Gets or sets the FontWeight to use for cells in this column or row.
		/// </summary>
		[TypeConverter(typeof(NullableObjectConverter<FontWeight>))]
		[DefaultValue(null)]
		public FontWeight? FontWeight
		{
			get { return (CellStyle != null) ? CellStyle.FontWeight : null; }
			set { this.GetStyle(false).FontWeight = value; }
		}
		/// <summary>
		/// Gets or sets the FontStyle to use for cells in this column or row.
		/// </summary>
		[TypeConverter(typeof(NullableObjectConverter<FontStyle>))]
		[DefaultValue(null)]
		public FontStyle? FontStyle
		{
			get { return (CellStyle != null) ? CellStyle.FontStyle : null; }
			set { this.GetStyle(false).FontStyle = value; }
		}
		/// <summary>
		/// Gets or sets the font size to use for cells in this column or row.
		/// </summary>
		[TypeConverter(typeof(NullableObjectConverter<double>))]
		[DefaultValue(typeof(double?), null)]
		public double? FontSize
		{
			get { return (CellStyle != null) ? CellStyle.FontSize : null; }
			set { this.GetStyle(false).FontSize = value; }
		}
		/// <summary>
		/// Gets or sets a value that determines whether cell text should wrap.
		/// </summary>
		[DefaultValue(null)]
		[TypeConverter(typeof(NullableObjectConverter<bool>))]
		public bool? TextWrapping
		{
			get { return (CellStyle != null) ? CellStyle.TextWrapping : null; }
			set { this.GetStyle(false).TextWrapping = value; }
		}
		/// <summary>
		/// Gets or sets a value that determines whether cell text should be trimmed.
		/// </summary>
		[TypeConverter(typeof(NullableObjectConverter<TextTrimming>))]
		[DefaultValue(null)]
		public TextTrimming? TextTrimming
		{
			get { return (CellStyle != null) ? CellStyle.TextTrimming : null; }
			set { this.GetStyle(false).TextTrimming = value; }
		}
		/// <summary>
		/// Gets or sets the background color to use for cells in this column or row.
		/// </summary>
		[DefaultValue(null)]
		public Brush Background
		{
			get { return (CellStyle != null) ? CellStyle.Background : null; }
			set { this.GetStyle(false).Background = value; }
		}
		/// <summary>
		/// Gets or sets the foreground color to use for cells in this column or row.
		/// </summary>
		[DefaultValue(null)]
		public Brush Foreground
		{
			get { return (CellStyle != null) ? CellStyle.Foreground : null; }
			set { this.GetStyle(false).Foreground = value; }
		}
		/// <summary>
		/// Gets or sets the text alignment in cells in this column or row.
		/// </summary>
		[DefaultValue(null)]
		[TypeConverter(typeof(NullableObjectConverter<HorizontalAlignment>))]
		public HorizontalAlignment? HorizontalAlignment
		{
			get { return (CellStyle != null) ? CellStyle.HorizontalAlignment : null; }
			set { this.GetStyle(false).HorizontalAlignment = value; }
		}
		/// <summary>
		/// Gets or sets the vertical alignment of the text in cells in this column or row.
		/// </summary>
		[DefaultValue(null)]
		[TypeConverter(typeof(NullableObjectConverter<VerticalAlignment>))]
		public VerticalAlignment? VerticalAlignment
		{
			get { return (CellStyle != null) ? CellStyle.VerticalAlignment : null; }
			set { this.GetStyle(false).VerticalAlignment = value; }
		}

		/// <summary>
		/// Gets or sets the FontFamily to use for the header cell in this column or row.
		/// </summary>
		/// <remarks>
		/// The <see cref="HeaderFontFamily"/> property is one of the shortcut properties that is actually
		/// shorthand for <see cref="HeaderCellStyle"/>.<see cref="FontFamily"/> property. 
		/// </remarks>
		[DefaultValue(null)]
		public FontFamily HeaderFontFamily
		{
			// The header shortcuts work the same way, but they target HeaderCellStyle through
			// GetStyle(true).
			get { return (HeaderCellStyle != null) ? HeaderCellStyle.FontFamily : null; }
			set { this.GetStyle(true).FontFamily = value; }
		}
		/// <summary>
		/// Gets or sets the FontWeight to use for the header cell in this column or row.
		/// </summary>
		[DefaultValue(null)]
		[TypeConverter(typeof(NullableObjectConverter<FontWeight>))]
		public FontWeight? HeaderFontWeight
		{
			get { return (HeaderCellStyle != null) ? HeaderCellStyle.FontWeight : null; }
			set { this.GetStyle(true).FontWeight = value; }
		}
		/// <summary>
		/// Gets or sets the FontStyle to use for the header cell in this column or row.
		/// </summary>
		[DefaultValue(null)]
		[TypeConverter(typeof(NullableObjectConverter<FontStyle>))]
		public FontStyle? HeaderFontStyle
		{
			get { return (HeaderCellStyle != null) ? HeaderCellStyle.FontStyle : null; }
			set { this.GetStyle(true).FontStyle = value; }
		}
		/// <summary>
		/// Gets or sets the font size to use for the header cell in this column or row.
		/// </summary>
		[TypeConverter(typeof(NullableObjectConverter<double>))]
		[DefaultValue(null)]
		public double? HeaderFontSize
		{
			get { return (HeaderCellStyle != null) ? HeaderCellStyle.FontSize : null; }
			set { this.GetStyle(true).FontSize = value; }
		}
		/// <summary>
		/// Gets or sets a value that determines whether the header cell text should wrap.
		/// </summary>
		[TypeConverter(typeof(NullableObjectConverter<bool>))]
		[DefaultValue(null)]
		public bool? HeaderTextWrapping
		{
			get { return (HeaderCellStyle != null) ? HeaderCellStyle.TextWrapping : null; }
			set { this.GetStyle(true).TextWrapping = value; }
		}
		/// <summary>
		/// Gets or sets a value that determines whether the header cell text should be trimmed.
		/// </summary>
		[TypeConverter(typeof(NullableObjectConverter<TextTrimming>))]
		[DefaultValue(null)]
		public TextTrimming? HeaderTextTrimming
		{
			get { return (HeaderCellStyle != null) ? HeaderCellStyle.TextTrimming : null; }
			set { this.GetStyle(true).TextTrimming = value; }
		}
		/// <summary>
		/// Gets or sets the background color to use for the header cell in this column or row.
		/// </summary>
		[DefaultValue(null)]
		public Brush HeaderBackground
		{
			get { return (HeaderCellStyle != null) ? HeaderCellStyle.Background : null; }
			set { this.GetStyle(true).Background = value; }
		}
		/// <summary>
		/// Gets or sets the foreground color to use for the header cell in this column or row.
		/// </summary>
		[DefaultValue(null)]
		public Brush HeaderForeground
		{
			get { return (HeaderCellStyle != null) ? HeaderCellStyle.Foreground : null; }
			set { this.GetStyle(true).Foreground = value; }
		}
		/// <summary>
		/// Gets or sets the text alignment in the header cells for this column or row.
		/// </summary>
		[DefaultValue(null)]
		[TypeConverter(typeof(NullableObjectConverter<HorizontalAlignment>))]
		public HorizontalAlignment? HeaderHorizontalAlignment
		{
			get { return (HeaderCellStyle != null) ? HeaderCellStyle.HorizontalAlignment : null; }
			set { this.GetStyle(true).HorizontalAlignment = value; }
		}
		/// <summary>
		/// Gets or sets the vertical alignment of the text in the header cells for this column or row.
		/// </summary>
		[DefaultValue(null)]
		[TypeConverter(typeof(NullableObjectConverter<VerticalAlignment>))]
		public VerticalAlignment? HeaderVerticalAlignment
		{
			get { return (HeaderCellStyle != null) ? HeaderCellStyle.VerticalAlignment : null; }
			set { this.GetStyle(true).VerticalAlignment = value; }
		}

		/// <summary>
		/// Gets the <see cref="CellStyle"/> that represents the corresponding
		/// <see cref="CellStyle"/> or <see cref="HeaderCellStyle"/> style of this row/column,
		/// creating one if necessary.
		/// </summary>
		/// <param name="header"><c>True</c> to return the <see cref="HeaderCellStyle"/>, 
		/// <c>false</c> to return the <see cref="CellStyle"/>.
		/// </param>
		/// <returns>The <see cref="CellStyle"/> that represents the requested style.</returns>
		private CellStyle GetStyle(bool header)
		{
			if (header)
			{
				// Assigning through the property, not the field, subscribes the change handler and
				// invalidates the grid.
				if (this.HeaderCellStyle == null)
					this.HeaderCellStyle = new CellStyle();
				return this.HeaderCellStyle;
			}
			else
			{
				if (this.CellStyle == null)
					this.CellStyle = new CellStyle();
				return this.CellStyle;
			}
		}

		/// <summary>
		/// Any property change on CellStyle or HeaderCellStyle invalidates the whole grid, not only
		/// this row or column.
		/// </summary>
		void _style_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			if (Grid != null) Grid.Invalidate();
		}

		//--- internal methodss
		//
		/// <summary>
		/// Gets or sets the size of the row.
		/// </summary>
		internal double Size
		{
			get { return _size; }
			set
			{
				// The Size notification is raised only when the value actually changes. SetSize
				// below updates the same field with no notification.
				if (value != _size)
				{
					_size = value;
					OnPropertyChanged("Size");
				}
			}
		}
		/// <summary>
		/// Gets or sets the position of the row.
		/// </summary>
		internal double Position
		{
			get { return _position; }
			// Position, ItemIndex and DataIndex are plain stores. They raise no notification, so
			// callers must refresh any layout that depends on them.
			set { _position = value; }
		}

		/// <summary>
		/// Gets or sets the index of the row.
		/// </summary>
		internal int ItemIndex
		{
			get { return _index; }
			set { _index = value; }
		}
		/// <summary>
		/// Gets or sets the index of the row in the underlying data source.
		/// </summary>
		internal int DataIndex
		{
			get { return _dataIndex; }
			set { _dataIndex = value; }
		}

		/// <summary>
		/// Gets the value of one of the <see cref="RowColFlags"/> flags.
		/// </summary>
		/// <param name="flag">Flag to retrieve.</param>
		/// <returns>The value of the requested flag.</returns>
		internal bool GetFlag(RowColFlags flag)
		{
			// This returns true if any bit of the given flag is set. A flag made of several bits
			// counts as set when only some of them are.
			return (_flags & flag) != 0;
		}
		/// <summary>
		/// Sets the value of one of the <see cref="RowColFlags"/> flags.
		/// </summary>
		/// <param name="flag">One of the <see cref="RowColFlags"/> flags</param>
		/// <param name="value">New value for the flag.</param>
		internal void SetFlag(RowColFlags flag, bool value)
		{
			// Setting a flag to its current value raises nothing.
			if (value != this.GetFlag(flag))
			{
				_flags = value ? _flags | flag : _flags & ~flag;
				// The notification name is the flag's enum name, for example "Visible" or
				// "Collapsed", not the name of the public property. Listeners must match on those
				// names.
				OnPropertyChanged(flag.ToString());
			}
		}
		/// <summary>
		/// Sets the row's size without raising the PropertyChanged event.
		/// </summary>
		/// <param name="size">The new size for the row.</param>
		internal void SetSize(double size)
		{
			// Use this for bulk layout, when one refresh follows many size changes. Size would
			// raise a notification for each one.
			_size = size;
		}
		/// <summary>
		/// Raises the PropertyChanged event.
		/// </summary>
		/// <param name="name">The name of the property that has changed.</param>
		protected abstract void OnPropertyChanged(string name);

		/// <summary>
		/// These start at -1 rather than 0, so a value never assigned cannot be confused with a
		/// zero size or a first index.
		/// </summary>
		private double _size = -1;
		private double _position = -1;
		private int _index = -1;
		private int _dataIndex = -1;
		private RowColFlags _flags = RowColFlags.RowDefault;

		/// <summary>
		/// Gets or sets the collection that owns this row.
		/// </summary>
		internal IList List
		{
			get { return _list; }
			set { _list = value; }
		}
		/// <summary>
		/// Gets or sets the flags of the row, such as Visible, ReadOnly, etc.
		/// </summary>
		internal RowColFlags Flags
		{
			get { return _flags; }
			// Assigning Flags replaces every bit at once and raises no notification, unlike
			// SetFlag.
			set { _flags = value; }
		}

		public object Tag
		{
			get { return _tag; }
			set { _tag = value; }
		}

		/// <summary>
		/// Grid may be null; every use in this class checks for null first.
		/// </summary>
		public abstract C1FlexGrid Grid { get; }
		public abstract GridPanel GridPanel { get; }

		private IList _list;
		private object _tag;
		private CellStyle _style;
		private CellStyle _styleHdr;
	}
}
