// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: shapes (size from Width/Height or their geometry; nothing is drawn).
using System.Windows.Media;

namespace System.Windows.Shapes
{
    public abstract partial class Shape : FrameworkElement
    {
        public static readonly DependencyProperty FillProperty = DependencyProperty.Register("Fill", typeof(Brush), typeof(Shape), null);
        public static readonly DependencyProperty StrokeProperty = DependencyProperty.Register("Stroke", typeof(Brush), typeof(Shape), null);
        public static readonly DependencyProperty StrokeThicknessProperty = DependencyProperty.Register("StrokeThickness", typeof(double), typeof(Shape), new PropertyMetadata(1.0));
        public static readonly DependencyProperty StretchProperty = DependencyProperty.Register("Stretch", typeof(Stretch), typeof(Shape), null);

        static Shape() { FillProperty.AffectsMeasure = false; StrokeProperty.AffectsMeasure = false; }

        public Brush Fill { get { return (Brush)GetValue(FillProperty); } set { SetValue(FillProperty, value); } }
        public Brush Stroke { get { return (Brush)GetValue(StrokeProperty); } set { SetValue(StrokeProperty, value); } }
        public double StrokeThickness { get { return (double)GetValue(StrokeThicknessProperty); } set { SetValue(StrokeThicknessProperty, value); } }
        public Stretch Stretch { get { return (Stretch)GetValue(StretchProperty); } set { SetValue(StretchProperty, value); } }

        internal override bool HitsSelf { get { return Fill != null || Stroke != null; } }

        /// <summary>
        /// Every shape here desires zero size from its content, so only Width, Height and the min
        /// and max bounds size it; Silverlight measures the shape's geometry and stroke.
        /// </summary>
        protected override Size MeasureOverride(Size availableSize) { return new Size(); }
        protected override Size ArrangeOverride(Size finalSize) { return finalSize; }
    }

    public sealed partial class Rectangle : Shape { }

    public sealed partial class Ellipse : Shape { }

    public sealed partial class Line : Shape
    {
        /// <summary>
        /// These are plain properties in this stub, so a change neither notifies nor remeasures; in
        /// Silverlight X1 through Y2 are dependency properties.
        /// </summary>
        public double X1 { get; set; }
        public double Y1 { get; set; }
        public double X2 { get; set; }
        public double Y2 { get; set; }

        protected override Size MeasureOverride(Size availableSize)
        {
            return new Size(Math.Max(X1, X2), Math.Max(Y1, Y2));
        }
    }

    public sealed partial class Polygon : Shape
    {
        public Polygon() { Points = new PointCollection(); }
        public PointCollection Points { get; set; }
    }

    public sealed partial class Path : Shape
    {
        public Geometry Data { get; set; }
    }
}
