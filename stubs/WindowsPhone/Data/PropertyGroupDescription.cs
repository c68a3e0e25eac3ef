// Stand-in for Silverlight's System.Windows.Data.PropertyGroupDescription: groups by a property's value.
using System.ComponentModel;
using System.Globalization;

namespace System.Windows.Data
{
    /// <summary>Groups items by the value of one of their properties.</summary>
    public partial class PropertyGroupDescription : GroupDescription
    {
        /// <summary>Creates a description that groups by the named property.</summary>
        public PropertyGroupDescription(string propertyName)
        {
            PropertyName = propertyName;
        }
        /// <summary>The property grouped by.</summary>
        public string PropertyName { get; set; }

        /// <summary>The property's value on the item (the item itself when no property is named).</summary>
        public override object GroupNameFromItem(object item, int level, CultureInfo culture)
        {
            if (item == null || string.IsNullOrEmpty(PropertyName)) return item;
            var pi = item.GetType().GetProperty(PropertyName);
            return pi != null ? pi.GetValue(item, null) : null;
        }
    }
}
