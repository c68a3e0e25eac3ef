using System;
using System.Collections.Generic;
using System.Collections;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows;
using System.ComponentModel;
using System.Globalization;

namespace C1.Phone.FlexGrid
{
	/// <summary>
	/// Represents an implementation of the <see cref="IValueConverter"/>
	/// interface that supports displaying predefined lists of values in columns.
	/// </summary>
	/// <remarks>
	/// <para><code>ColumnValueConverter</code> supports two predefined list modes:
	/// one in which the displayed value may not be edited by the users (exclusive),
	/// and one in which it may be (inclusive). For example, attempting to set the item
	/// source of a combo box to an enumeration type or a collection of fixed values
	/// results in an exclusive value converter being assigned to the column's value converter;
	/// similarly, when <see cref="C1FlexGrid.AutoGenerateColumns"/> is set to true
	///  and the data includes a nullable enumeration type or a string property that has a 
	/// property name ending in the string "StringList", an inclusive value converter is
	/// assigned.</para>
	/// <para>The values themselves are assigned to the <see cref="Values"/>
	/// property of the value converter.</para>
	/// </remarks>
	public class ColumnValueConverter : IEditValueConverter, IValueConverter
	{
		/// <summary>
		/// The dictionary constructor sets _dct, mapping stored values to display strings. The
		/// collection constructor sets _values. The default constructor leaves both null, so values
		/// pass through unchanged.
		/// </summary>
		Dictionary<object, string> _dct;
		ICollection _values;
		bool _exclusive;

		/// <summary>
		/// Creates a new instance of the <see cref="ColumnValueConverter"/> class.
		/// </summary>
		public ColumnValueConverter()
		{
		}

		/// <summary>
		/// Creates a new instance of the <see cref="ColumnValueConverter"/> class
		/// given a underlying data item value and associated value string.
		/// </summary>
		/// <param name="dictionary">An <see cref="IDictionary"/> that provides the mapping of the underlying data
		/// value and the value used to display it on the associated column.</param>
		public ColumnValueConverter(IDictionary dictionary)
		{
			// keep our own copy of dictionary as Dictionary<object, string>
			// to fix Silverlight enum formats
			_dct = new Dictionary<object, string>();
			foreach (var key in dictionary.Keys)
			{
				// Display text is captured once, by ToString, at construction. Later changes to
				// the source dictionary are not seen.
				_dct[key] = dictionary[key].ToString();
			}

			// exclusive value list by default
			_exclusive = true;
		}

		/// <summary>
		/// Creates a new instance of the <see cref="ColumnValueConverter"/> class
		/// given a underlying data item values and an associated value display flag.
		/// </summary>
		/// <param name="values">An <see cref="ICollection"/> that provides the set of values that are
		/// permitted to display on the associated column.</param>
		/// <param name="exclusive"><c>True</c> if values can only come from the assigned collection;
		/// otherwise <c>false</c>.</param>
		public ColumnValueConverter(ICollection values, bool exclusive)
		{
			_values = values;
			_exclusive = exclusive;
		}

		/// <summary>
		/// Gets the collection of values permitted to display on the associated column. It can be
		/// an <see cref="IDictionary"/> or <see cref="ICollection"/> type.
		/// </summary>
		public ICollection Values
		{
			// In dictionary mode this returns the display strings, not the stored keys.
			get { return _dct != null ? _dct.Values : _values; }
		}

		/// <summary>
		/// Gets a <c>Boolean</c> indicating whether the values displayed on the assigned column are 
		/// exclusive, i.e. a set of predefined values of which the user has to select
		/// one as to the value can only be from <see cref="Values"/>.
		/// </summary>
		public bool Exclusive
		{
			get { return _exclusive; }
		}

		// ** IValueConverter

		/// <summary>
		/// Converts a data value into its display string.
		/// </summary>
		public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			// Only string and object targets get display text. Null values, unknown keys and other
			// targets are returned unchanged.
			if (targetType == typeof(string) || targetType == typeof(object))
			{
				if (_dct != null && value != null && _dct.ContainsKey(value))
				{
					return _dct[value];
				}
			}
			return value;
		}

		/// <summary>
		/// Converts a display value back into a data value.
		/// </summary>
		public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			// Lookup runs first and throws when the value is not in an exclusive list.
			value = Lookup(value);

			// use column DataType if target is object
			var column = parameter as Column;
			// A Column passed as ConverterParameter supplies the real type for object targets.
			if (targetType == typeof(object) && column != null)
			{
				targetType = column.DataType;
			}

			// if value is string and target type is not, handle formats, kind of :(
			if (value is string && column != null)
			{
				// DateTime, we just handle simple date format, and always set to displayed value
				if (targetType == typeof(DateTime) || targetType == typeof(DateTime?))
				{
					DateTime result;
					var dateStyles = DateTimeStyles.AllowWhiteSpaces | DateTimeStyles.AssumeLocal;
					var format = column.Format;
					// Parsing succeeds only with an exact match to the column format. Otherwise
					// the string is returned as is.
					if (!string.IsNullOrEmpty(format) && DateTime.TryParseExact((string)value, format, culture, dateStyles, out result))
					{
						value = result;
					}
				}
			}

			// if target type is nullable, set value to null if it is the empty string
			if (C1FlexGrid.IsNullable(targetType) && object.Equals(value, string.Empty))
			{
				value = null;
			}

			// done
			return value;
		}

		#region Private

		/// <summary>
		/// Maps display text back to the stored value. Text is matched against display strings
		/// first, then against key.ToString(), both ignoring case. For example, with {1:"Red",
		/// 2:"Blue"}, "blue" and "2" both return 2. An exclusive list returns the matching item's
		/// string form, so an int list yields "5", not 5. Non-exclusive lists pass the value
		/// through.
		/// </summary>
		private object Lookup(object value)
		{
			// if we have a dictionary, look up the real value, else return the original value
			if (_dct != null && value != null)
			{
				// improve compare by comparing strings as well, ignore case
				var itemStr = value.ToString();
				foreach (var key in _dct.Keys)
				{
					if (string.Equals(itemStr, _dct[key], StringComparison.OrdinalIgnoreCase))
					{
						return key;
					}
				}
				foreach (var key in _dct.Keys)
				{
					if (string.Equals(itemStr, key.ToString(), StringComparison.OrdinalIgnoreCase))
					{
						return key;
					}
				}
				throw new Exception("Value not found in converter dictionary.");
			}
			if (_values != null && _exclusive && value != null)
			{
				var itemStr = value.ToString();
				foreach (var val in _values)
				{
					// Null list entries are skipped.
					if (val != null && string.Equals(itemStr, val.ToString(), StringComparison.OrdinalIgnoreCase))
					{
						return val.ToString();
					}
				}
				throw new Exception("Value not found in converter value list.");
			}
			return value;
		}

		#endregion
	}

	/// <summary>
	/// Represents the event arguments used with a variety of events referring to a range of cells.
	/// </summary>
	public class CellRangeEventArgs : System.ComponentModel.CancelEventArgs
	{
		private CellRange _range;
		private GridPanel _panel;

		/// <summary>
		/// Creates a new instance of the <see cref="CellRangeEventArgs"/> class.
		/// </summary>
		/// <param name="panel">Panel containing the row that is ending editing.</param>
		/// <param name="range">Cell range involved.</param>
		public CellRangeEventArgs(GridPanel panel, CellRange range)
		{
			_panel = panel;
			_range = range;
		}

		/// <summary>
		/// Gets the grid panel that contains the row that is ending editing.
		/// </summary>
		public GridPanel Panel { get { return _panel; } }

		/// <summary>
		/// Gets the <see cref="CellType"/> of the panel that contains the cell range.
		/// </summary>
		public CellType CellType { get { return _panel.CellType; } }

		/// <summary>
		/// Gets a <see cref="CellRange"/> that indicates the cells being edited.
		/// </summary>
		public CellRange CellRange { get { return _range; } }

		/// <summary>
		/// Gets the index of the row that is ending editing.
		/// </summary>
		public int Row { get { return _range.Row; } }

		/// <summary>
		/// Gets the index of the column that is ending editing.
		/// </summary>
		public int Column { get { return _range.Column; } }
	}

	/// <summary>
	/// Represents the event arguments used with a variety of cell editing events.
	/// </summary>
	public class CellEditEventArgs : CellRangeEventArgs
	{
		private FrameworkElement _editor;
		/// <summary>
		/// CancelEdits is fixed at construction. Listeners veto through the inherited Cancel
		/// property.
		/// </summary>
		private bool _cancelEdits;

		/// <summary>
		/// Creates a new instance of the <see cref="CellEditEventArgs"/> class.
		/// </summary>
		/// <param name="panel">Panel containing the row affected by the edit. </param>
		/// <param name="range">Cell range involved.</param>
		/// <param name="editor">Control used to edit the content.</param>
		/// <param name="cancelEdits">Whether to cancel the pending changes.</param>
		public CellEditEventArgs(GridPanel panel, CellRange range, FrameworkElement editor, bool cancelEdits)
			: base(panel, range)
		{
			_editor = editor;
			_cancelEdits = cancelEdits;
		}

		/// <summary>
		/// Gets a value that indicates whether the row edits should be canceled.
		/// </summary>
		public bool CancelEdits
		{
			get { return _cancelEdits; }
		}

		/// <summary>
		/// Gets or sets the control used to edit the cell content.
		/// </summary>
		public FrameworkElement Editor
		{
			get { return _editor; }
			internal set { _editor = value; }
		}
	}
}
