// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: transforms and geometries.
namespace System.Windows.Media
{
    public abstract partial class GeneralTransform : DependencyObject
    {
        public Point Transform(Point point)
        {
            Point r;
            if (!TryTransform(point, out r)) throw new InvalidOperationException("Transform failed.");
            return r;
        }
        public abstract bool TryTransform(Point inPoint, out Point outPoint);
    }

    public abstract partial class Transform : GeneralTransform { }

    public sealed partial class TranslateTransform : Transform
    {
        public static readonly DependencyProperty XProperty = DependencyProperty.Register("X", typeof(double), typeof(TranslateTransform), null);
        public static readonly DependencyProperty YProperty = DependencyProperty.Register("Y", typeof(double), typeof(TranslateTransform), null);
        public double X { get { return (double)GetValue(XProperty); } set { SetValue(XProperty, value); } }
        public double Y { get { return (double)GetValue(YProperty); } set { SetValue(YProperty, value); } }
        public override bool TryTransform(Point p, out Point r) { r = new Point(p.X + X, p.Y + Y); return true; }
    }

    public sealed partial class RotateTransform : Transform
    {
        /// <summary>
        /// Angle, CenterX and CenterY are plain properties in this stub. Silverlight registers them
        /// as dependency properties, so there is no AngleProperty here to bind or animate.
        /// </summary>
        public double Angle { get; set; }
        public double CenterX { get; set; }
        public double CenterY { get; set; }
        public override bool TryTransform(Point p, out Point r)
        {
            double a = Angle * Math.PI / 180, c = Math.Cos(a), s = Math.Sin(a);
            double x = p.X - CenterX, y = p.Y - CenterY;
            r = new Point(CenterX + x * c - y * s, CenterY + x * s + y * c);
            return true;
        }
    }

    public sealed partial class TransformCollection : PresentationFrameworkCollection<Transform> { }

    public sealed partial class TransformGroup : Transform
    {
        public TransformGroup() { Children = new TransformCollection(); }
        public TransformCollection Children { get; set; }
        public override bool TryTransform(Point p, out Point r)
        {
            r = p;
            foreach (var t in Children) if (!t.TryTransform(r, out r)) return false;
            return true;
        }
    }

    public abstract partial class Geometry : DependencyObject
    {
        /// <summary>
        /// A plain property here, unlike Silverlight's Geometry.TransformProperty.
        /// </summary>
        public Transform Transform { get; set; }
    }

    public sealed partial class RectangleGeometry : Geometry
    {
        public Rect Rect { get; set; }
    }

    public sealed partial class PointCollection : PresentationFrameworkCollection<Point> { }
}
