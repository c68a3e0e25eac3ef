using System;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;
using System.Text;
using System.Windows;
using System.Windows.Data;

namespace C1.Phone.FlexGrid
{
	/// <summary>
	/// Represents a column in a <see cref="C1FlexGrid"/>.
	/// </summary>
	public class Column : RowCol
	{
		//--- fields
		//
		GridLength _width = new GridLength(1, GridUnitType.Auto);
		double _minWidth;
		double _maxWidth = double.PositiveInfinity;
		Binding _binding;       // binding as given by the caller
		Binding _showBinding;   // the same binding through ValueConverter and Format (null if neither is set)
		IValueConverter _converter;
		string _format;
		Type _dataType;
		Aggregate _groupAggregate;

		//--- public methods
		//
		/// <summary>
		/// Creates a new column.
		/// </summary>
		public Column()
		{
			Flags = RowColFlags.ColumnDefault;
		}
		/// <summary>
		/// Gets or sets the name of the column, used to find it in the <see cref="ColumnCollection"/>.
		/// </summary>
		public string ColumnName { get; set; }
		/// <summary>
		/// Gets the path of the property the column is bound to (null for unbound columns).
		/// </summary>
		public string BoundPropertyName
		{
			get { return _binding != null && _binding.Path != null ? _binding.Path.Path : null; }
		}
		/// <summary>
		/// Gets or sets the width of the column: pixels, Auto (the default width of the grid's
		/// columns) or star (a share of the space left by the other columns).
		/// </summary>
		public GridLength Width
		{
			get { return _width; }
			set
			{
				_width = value;
				OnPropertyChanged("Width");
			}
		}
		/// <summary>
		/// Gets or sets the smallest width of a star column.
		/// </summary>
		public double MinWidth
		{
			get { return _minWidth; }
			set
			{
				_minWidth = value;
				OnPropertyChanged("MinWidth");
			}
		}
		/// <summary>
		/// Gets or sets the largest width of a star column.
		/// </summary>
		public double MaxWidth
		{
			get { return _maxWidth; }
			set
			{
				_maxWidth = value;
				OnPropertyChanged("MaxWidth");
			}
		}
		/// <summary>
		/// Gets the rendered width of the column (0 when the column is hidden).
		/// </summary>
		public double ActualWidth
		{
			get
			{
				int index = Index;
				return index < 0 ? 0 : Columns.GetItemSize(index);
			}
		}
		/// <summary>
		/// Gets the index of the column in its <see cref="Columns"/> collection (-1 when not in one).
		/// </summary>
		public int Index
		{
			get
			{
				var cols = Columns;
				if (cols == null)
				{
					return -1;
				}
				cols.Update();
				return ItemIndex;
			}
		}
		/// <summary>
		/// Gets the <see cref="ColumnCollection"/> that owns the column.
		/// </summary>
		public ColumnCollection Columns
		{
			get { return List as ColumnCollection; }
		}
		/// <summary>
		/// Gets or sets the type of the values in the column (by default, the type of the bound
		/// property). Columns of type <b>bool</b> show check boxes, and values written to unbound
		/// cells are converted to this type.
		/// </summary>
		[TypeConverter(typeof(DataTypeConverter))]
		public Type DataType
		{
			get
			{
				if (_dataType == null && PropertyInfo != null)
				{
					return PropertyInfo.PropertyType;
				}
				return _dataType;
			}
			set { _dataType = value; }
		}
		/// <summary>
		/// Gets or sets the aggregate shown for this column in group rows and column footers.
		/// </summary>
		public Aggregate GroupAggregate
		{
			get { return _groupAggregate; }
			set
			{
				if (value != _groupAggregate)
				{
					_groupAggregate = value;
					if (Grid != null)
					{
						Grid.UpdateFooterAggregates(this);
					}
				}
			}
		}
		/// <summary>
		/// Gets or sets a template used to build the content of the column's bound cells.
		/// </summary>
		public DataTemplate CellTemplate { get; set; }
		/// <summary>
		/// Gets or sets the binding that gives the column's value for each data item.
		/// </summary>
		/// <remarks>
		/// When <see cref="ValueConverter"/> or <see cref="Format"/> is set, the binding returned
		/// shows the value through them; its path and mode are the ones given.
		/// </remarks>
		public Binding Binding
		{
			get { return _showBinding ?? _binding; }
			set
			{
				_binding = value;
				UpdateShowBinding();
			}
		}
		/// <summary>
		/// Gets the property of the grid's data items that the column is bound to (null when the
		/// binding's path does not name one property of the item type).
		/// </summary>
		public PropertyInfo PropertyInfo
		{
			get
			{
				var grid = Grid;
				var name = BoundPropertyName;
				return grid != null && name != null ? grid.GetItemProperty(name) : null;
			}
		}
		/// <summary>
		/// Gets or sets a converter that turns values into the text shown (and back when editing),
		/// such as a <see cref="ColumnValueConverter"/> with a list of values.
		/// </summary>
		public IValueConverter ValueConverter
		{
			get { return _converter; }
			set
			{
				_converter = value;
				UpdateShowBinding();
			}
		}
		/// <summary>
		/// Gets or sets the .NET format string used to show the column's values (for example "n2" or "d").
		/// </summary>
		public string Format
		{
			get { return _format; }
			set
			{
				_format = value;
				UpdateShowBinding();
			}
		}
		/// <summary>
		/// Gets the text shown in the column header when the header cell has no value of its own:
		/// the column's name or bound property with a space before each inner capital
		/// ("FirstName" gives "First Name").
		/// </summary>
		public string GetHeader()
		{
			var name = !string.IsNullOrEmpty(ColumnName) ? ColumnName : BoundPropertyName;
			if (name == null)
			{
				return null;
			}
			var sb = new StringBuilder();
			for (int i = 0; i < name.Length; i++)
			{
				if (i > 0 && char.IsUpper(name[i]) && char.IsLower(name[i - 1]))
				{
					sb.Append(' ');
				}
				sb.Append(name[i]);
			}
			return sb.ToString();
		}

		/// <summary>
		/// Gets the <see cref="C1FlexGrid"/> that owns the column (may be null).
		/// </summary>
		public override C1FlexGrid Grid
		{
			get { return Columns != null ? Columns.Grid : null; }
		}
		/// <summary>
		/// Gets the <see cref="GridPanel"/> that owns the column's collection (may be null).
		/// </summary>
		public override GridPanel GridPanel
		{
			get { return Columns != null ? Columns.Panel : null; }
		}

		//--- internal methods
		//
		/// <summary>
		/// Gets the binding as given, which reads and writes the raw value.
		/// </summary>
		internal Binding ValueBinding
		{
			get { return _binding; }
		}
		/// <summary>
		/// Gets a two-way binding for the editor of a bound cell, converting through
		/// <see cref="ValueConverter"/> (or a plain <see cref="ColumnValueConverter"/>) with the
		/// column as converter parameter; null for unbound cells.
		/// </summary>
		internal Binding GetEditBinding(Row row)
		{
			if (_binding == null || row.DataItem == null)
			{
				return null;
			}
			return new Binding(BoundPropertyName)
			{
				Mode = BindingMode.TwoWay,
				Converter = _converter ?? new ColumnValueConverter(),
				ConverterParameter = this
			};
		}
		/// <summary>
		/// Gets the text for a value: through <see cref="ValueConverter"/>, then <see cref="Format"/>.
		/// </summary>
		internal string FormatValue(object value)
		{
			var ci = C1FlexGrid.GetCultureInfo();
			if (_converter != null)
			{
				value = _converter.Convert(value, typeof(string), this, ci);
			}
			var f = value as IFormattable;
			if (f != null && !string.IsNullOrEmpty(_format))
			{
				return f.ToString(_format, ci);
			}
			return value != null ? value.ToString() : null;
		}
		/// <summary>
		/// Any change of the column lays out and repaints its grid.
		/// </summary>
		protected override void OnPropertyChanged(string name)
		{
			var cols = Columns;
			if (cols != null)
			{
				cols.OnItemChanged();
			}
		}

		// builds the binding used to show values (same path and mode, through FormatValue)
		void UpdateShowBinding()
		{
			_showBinding = null;
			if (_binding != null && _binding.Path != null && (_converter != null || !string.IsNullOrEmpty(_format)))
			{
				_showBinding = new Binding(_binding.Path.Path)
				{
					Mode = _binding.Mode,
					Converter = new ShowConverter(this)
				};
			}
			OnPropertyChanged("Binding");
		}

		// shows bound values the way unbound values are shown (check boxes get the raw value)
		class ShowConverter : IValueConverter
		{
			Column _col;
			public ShowConverter(Column col)
			{
				_col = col;
			}
			public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
			{
				if (_col._binding.Converter != null)
				{
					value = _col._binding.Converter.Convert(value, targetType, _col._binding.ConverterParameter, culture);
				}
				return targetType == typeof(string) || targetType == typeof(object) ? _col.FormatValue(value) : value;
			}
			public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
			{
				return value;
			}
		}
	}
}
