// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Binding and its companions in System.Windows.Data.
using System.Globalization;

namespace System.Windows.Data
{
    public enum BindingMode { OneWay = 1, OneTime = 2, TwoWay = 3 }

    public partial interface IValueConverter
    {
        object Convert(object value, Type targetType, object parameter, CultureInfo culture);
        object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture);
    }

    public abstract partial class BindingBase { }

    public partial class Binding : BindingBase
    {
        public Binding() { Mode = BindingMode.OneWay; }
        public Binding(string path) : this() { Path = new PropertyPath(path); }

        /// <summary>
        /// Only Path, Source, Mode and the converter settings are modeled; Silverlight's Binding
        /// also has ElementName, RelativeSource and validation settings, which this stub lacks.
        /// </summary>
        public PropertyPath Path { get; set; }
        public object Source { get; set; }
        public BindingMode Mode { get; set; }
        public IValueConverter Converter { get; set; }
        public object ConverterParameter { get; set; }
    }

    public static partial class BindingOperations
    {
        public static BindingExpressionBase SetBinding(DependencyObject target, DependencyProperty dp, BindingBase binding)
        {
            return target.SetBindingCore(dp, (Binding)binding);
        }
    }
}

namespace System.Windows
{
    public sealed partial class PropertyPath
    {
        public PropertyPath(string path) { Path = path; }
        public string Path { get; private set; }
    }
}
