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
        public abstract GeneralTransform Inverse { get; }
        public Rect TransformBounds(Rect rect)
        {
            var a = Transform(new Point(rect.Left, rect.Top));
            var b = Transform(new Point(rect.Right, rect.Bottom));
            return new Rect(a, b);
        }
    }

    public abstract partial class Transform : GeneralTransform { }

    public sealed partial class TranslateTransform : Transform
    {
        public static readonly DependencyProperty XProperty = DependencyProperty.Register("X", typeof(double), typeof(TranslateTransform), null);
        public static readonly DependencyProperty YProperty = DependencyProperty.Register("Y", typeof(double), typeof(TranslateTransform), null);
        public double X { get { return (double)GetValue(XProperty); } set { SetValue(XProperty, value); } }
        public double Y { get { return (double)GetValue(YProperty); } set { SetValue(YProperty, value); } }
        public override bool TryTransform(Point p, out Point r) { r = new Point(p.X + X, p.Y + Y); return true; }
        public override GeneralTransform Inverse { get { return new TranslateTransform { X = -X, Y = -Y }; } }
    }

    public sealed partial class RotateTransform : Transform
    {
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
        public override GeneralTransform Inverse { get { return new RotateTransform { Angle = -Angle, CenterX = CenterX, CenterY = CenterY }; } }
    }

    public sealed partial class ScaleTransform : Transform
    {
        public ScaleTransform() { ScaleX = 1; ScaleY = 1; }
        public double ScaleX { get; set; }
        public double ScaleY { get; set; }
        public double CenterX { get; set; }
        public double CenterY { get; set; }
        public override bool TryTransform(Point p, out Point r)
        {
            r = new Point(CenterX + (p.X - CenterX) * ScaleX, CenterY + (p.Y - CenterY) * ScaleY);
            return true;
        }
        public override GeneralTransform Inverse { get { return new ScaleTransform { ScaleX = 1 / ScaleX, ScaleY = 1 / ScaleY, CenterX = CenterX, CenterY = CenterY }; } }
    }

    public sealed partial class CompositeTransform : Transform
    {
        public CompositeTransform() { ScaleX = 1; ScaleY = 1; }
        public double TranslateX { get; set; }
        public double TranslateY { get; set; }
        public double ScaleX { get; set; }
        public double ScaleY { get; set; }
        public double Rotation { get; set; }
        public double CenterX { get; set; }
        public double CenterY { get; set; }
        public override bool TryTransform(Point p, out Point r) { r = new Point(p.X + TranslateX, p.Y + TranslateY); return true; }
        public override GeneralTransform Inverse { get { return new TranslateTransform { X = -TranslateX, Y = -TranslateY }; } }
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
        public override GeneralTransform Inverse
        {
            get
            {
                var g = new TransformGroup();
                for (int i = Children.Count - 1; i >= 0; i--) g.Children.Add((Transform)Children[i].Inverse);
                return g;
            }
        }
    }

    public abstract partial class Geometry : DependencyObject
    {
        public Transform Transform { get; set; }
    }

    public sealed partial class RectangleGeometry : Geometry
    {
        public Rect Rect { get; set; }
        public double RadiusX { get; set; }
        public double RadiusY { get; set; }
    }

    public sealed partial class EllipseGeometry : Geometry
    {
        public Point Center { get; set; }
        public double RadiusX { get; set; }
        public double RadiusY { get; set; }
    }

    public sealed partial class LineGeometry : Geometry
    {
        public Point StartPoint { get; set; }
        public Point EndPoint { get; set; }
    }

    public sealed partial class PathGeometry : Geometry { }

    public sealed partial class PointCollection : PresentationFrameworkCollection<Point> { }

    public sealed partial class DoubleCollection : PresentationFrameworkCollection<double> { }
}
