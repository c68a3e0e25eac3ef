using System;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;

namespace C1.Phone.FlexGrid
{
	/// <summary>
	/// Converts XAML text to a nullable value of <typeparamref name="T"/>: an empty string or
	/// "null" gives null; enums are parsed by name, other values are looked up among the static
	/// properties of the type's companion class (FontWeights.Bold for FontWeight) or converted
	/// with the invariant culture.
	/// </summary>
	internal class NullableObjectConverter<T> : TypeConverter
		where T : struct
	{
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			return sourceType == typeof(string);
		}
		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			var s = ((string)value).Trim();
			if (s.Length == 0 || string.Equals(s, "null", StringComparison.OrdinalIgnoreCase))
			{
				return null;
			}
			var t = typeof(T);
			if (t.IsEnum)
			{
				return Enum.Parse(t, s, true);
			}
			var holder = t.Assembly.GetType(t.FullName + "s");
			if (holder != null)
			{
				var pi = holder.GetProperty(s, BindingFlags.Public | BindingFlags.Static | BindingFlags.IgnoreCase);
				if (pi != null && pi.PropertyType == t)
				{
					return pi.GetValue(null, null);
				}
			}
			return Convert.ChangeType(s, t, CultureInfo.InvariantCulture);
		}
	}
}
