// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: brushes (data holders, nothing is drawn).
namespace System.Windows.Media
{
    public abstract partial class Brush : DependencyObject
    {
        public static readonly DependencyProperty OpacityProperty = DependencyProperty.Register("Opacity", typeof(double), typeof(Brush), new PropertyMetadata(1.0));
        public double Opacity { get { return (double)GetValue(OpacityProperty); } set { SetValue(OpacityProperty, value); } }
        public Transform Transform { get; set; }
        public Transform RelativeTransform { get; set; }
    }

    public sealed partial class SolidColorBrush : Brush
    {
        public static readonly DependencyProperty ColorProperty = DependencyProperty.Register("Color", typeof(Color), typeof(SolidColorBrush), null);
        public SolidColorBrush() { }
        public SolidColorBrush(Color color) { Color = color; }
        public Color Color { get { return (Color)GetValue(ColorProperty); } set { SetValue(ColorProperty, value); } }
        public override string ToString() { return Color.ToString(); }
    }

    public enum BrushMappingMode { Absolute, RelativeToBoundingBox }
    public enum GradientSpreadMethod { Pad, Reflect, Repeat }
    public enum Stretch { None, Fill, Uniform, UniformToFill }
    public enum AlignmentX { Left, Center, Right }
    public enum AlignmentY { Top, Center, Bottom }

    public sealed partial class GradientStop : DependencyObject
    {
        public GradientStop() { }
        public Color Color { get; set; }
        public double Offset { get; set; }
    }

    public sealed partial class GradientStopCollection : PresentationFrameworkCollection<GradientStop> { }

    public abstract partial class GradientBrush : Brush
    {
        protected GradientBrush() { GradientStops = new GradientStopCollection(); }
        public GradientStopCollection GradientStops { get; set; }
        public BrushMappingMode MappingMode { get; set; }
        public GradientSpreadMethod SpreadMethod { get; set; }
    }

    public sealed partial class LinearGradientBrush : GradientBrush
    {
        public LinearGradientBrush() { EndPoint = new Point(1, 1); }
        public LinearGradientBrush(GradientStopCollection gradientStopCollection, double angle) : this() { GradientStops = gradientStopCollection; }
        public Point StartPoint { get; set; }
        public Point EndPoint { get; set; }
    }

    public sealed partial class RadialGradientBrush : GradientBrush
    {
        public Point Center { get; set; }
        public Point GradientOrigin { get; set; }
        public double RadiusX { get; set; }
        public double RadiusY { get; set; }
    }

    public abstract partial class TileBrush : Brush
    {
        public Stretch Stretch { get; set; }
        public AlignmentX AlignmentX { get; set; }
        public AlignmentY AlignmentY { get; set; }
    }

    public sealed partial class ImageBrush : TileBrush
    {
        public ImageSource ImageSource { get; set; }
        public event EventHandler<ExceptionRoutedEventArgs> ImageFailed;
    }

    public partial class ExceptionRoutedEventArgs : RoutedEventArgs
    {
        public Exception ErrorException { get; internal set; }
    }

    public abstract partial class ImageSource : DependencyObject { }

    public partial class FontFamily
    {
        public FontFamily(string familyName) { Source = familyName; }
        public string Source { get; private set; }
        public override bool Equals(object o) { var f = o as FontFamily; return f != null && f.Source == Source; }
        public override int GetHashCode() { return Source == null ? 0 : Source.GetHashCode(); }
        public override string ToString() { return Source; }
    }

    public abstract partial class CacheMode : DependencyObject { }
    public sealed partial class BitmapCache : CacheMode { }
    public abstract partial class Projection : DependencyObject { }

    public sealed partial class PlaneProjection : Projection
    {
        public double RotationX { get; set; }
        public double RotationY { get; set; }
        public double RotationZ { get; set; }
        public double CenterOfRotationX { get; set; }
        public double CenterOfRotationY { get; set; }
        public double GlobalOffsetX { get; set; }
        public double GlobalOffsetY { get; set; }
        public double GlobalOffsetZ { get; set; }
        public double LocalOffsetX { get; set; }
        public double LocalOffsetY { get; set; }
    }
}
