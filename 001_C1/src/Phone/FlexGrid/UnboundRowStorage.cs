using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.IO.IsolatedStorage;
using System.Globalization;

namespace C1.Phone.FlexGrid
{
    /// <summary>
    /// Keeps one row's cell values keyed by column. SetValue returns false when nothing is stored,
    /// so callers can tell a rejected or unchanged write apart.
    /// </summary>
    internal class UnboundRowStorage : Dictionary<Column, object>
    {
        // ** fields
        Row _row;

        // ** ctor
        public UnboundRowStorage(Row row)
        {
            _row = row;
        }

        // returns true if the value was written to data and should be cached
        public bool SetValue(Column col, object value)
        {
            // if value didn't change, return false
            object val;
            // An unchanged value is not stored again and reports false.
            if (TryGetValue(col, out val) && Object.Equals(val, value) == true)
            {
                return false;
            }

            // if row is bound, try to match the associated column type
            bool bind = _row.Rows.CellType == CellType.Cell && col.Columns.CellType == CellType.Cell;
            // With an items source set, a row without a data item is not treated as bound, so its
            // values skip the column-type conversion.
            if (_row.Rows.Grid.ItemsSource != null && _row.DataItem == null)
            {
                bind = false;
            }
            Type dataType = col.DataType;
            // Only typed columns get converted; a null value, or a column typed as object, falls
            // through to the text parsing below.
            if (bind && value != null && dataType != null && dataType != typeof(object))
            {
                //only set value if it can be converted to the column type succesfully.
                //otherwise, report to the user the write failed.
                if (C1FlexGrid.TryChangeType(col, ref value))
                {
                    this[col] = value;
                    return true;
                }
                else
                {
                    // A failed conversion leaves the stored value as it was and reports false.
                    return false;
                }
            }
            
            //auto convert to int or double
            string s = value as string;
            if (s != null)
            {
                // Parsing follows the current UI culture, so "1,5" can be read as 1.5 under a
                // culture whose decimal separator is a comma.
                CultureInfo ci = CultureInfo.CurrentUICulture;
                int i;
                // Int is tried first so "12" is stored as 12 rather than 12.0. NumberStyles.Any
                // also accepts currency and thousands separators.
                if (int.TryParse(s, NumberStyles.Any, ci, out i))
                {
                    this[col] = i; return true;
                }
                double d;
                // Text that is not a number, such as "abc", fails both parses and is stored as the
                // string itself.
                if (double.TryParse(s, NumberStyles.Any, ci, out d))
                {
                    this[col] = d; return true;
                }
            }

            this[col] = value;
            return true;
        }
    }
}
