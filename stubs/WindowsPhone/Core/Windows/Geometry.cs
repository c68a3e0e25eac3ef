// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Point, Size, Rect.
using System.Globalization;

namespace System.Windows
{
    public partial struct Point
    {
        public Point(double x, double y) { X = x; Y = y; }
        public double X { get; set; }
        public double Y { get; set; }
        public static bool operator ==(Point a, Point b) { return a.X == b.X && a.Y == b.Y; }
        public static bool operator !=(Point a, Point b) { return !(a == b); }
        public override bool Equals(object o) { return o is Point && this == (Point)o; }
        public override int GetHashCode() { return X.GetHashCode() ^ Y.GetHashCode(); }
        public override string ToString() { return string.Format(CultureInfo.InvariantCulture, "{0},{1}", X, Y); }
    }

    public partial struct Size
    {
        public Size(double width, double height)
        {
            if (width < 0 || height < 0) throw new ArgumentException("Width and Height cannot be negative.");
            _w = width; _h = height;
        }
        double _w, _h;
        /// <summary>
        /// Both setters accept any value, negative ones included, unlike Silverlight, whose Size
        /// setters throw ArgumentException for a negative value; the negative check here is only in
        /// the constructor.
        /// </summary>
        public double Width { get { return _w; } set { _w = value; } }
        public double Height { get { return _h; } set { _h = value; } }
        public static Size Empty { get { return new Size { _w = double.NegativeInfinity, _h = double.NegativeInfinity }; } }
        public bool IsEmpty { get { return _w < 0; } }
        public static bool operator ==(Size a, Size b) { return a._w == b._w && a._h == b._h; }
        public static bool operator !=(Size a, Size b) { return !(a == b); }
        public override bool Equals(object o) { return o is Size && this == (Size)o; }
        public override int GetHashCode() { return _w.GetHashCode() ^ _h.GetHashCode(); }
        public override string ToString() { return string.Format(CultureInfo.InvariantCulture, "{0},{1}", _w, _h); }
    }

    public partial struct Rect
    {
        double _x, _y, _w, _h;
        public Rect(double x, double y, double width, double height)
        {
            if (width < 0 || height < 0) throw new ArgumentException("Width and Height cannot be negative.");
            _x = x; _y = y; _w = width; _h = height;
        }
        public Rect(Point location, Size size) : this(location.X, location.Y, size.Width, size.Height) { }
        public Rect(Point a, Point b) : this(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Abs(a.X - b.X), Math.Abs(a.Y - b.Y)) { }
        public static Rect Empty { get { return new Rect { _x = double.PositiveInfinity, _y = double.PositiveInfinity, _w = double.NegativeInfinity, _h = double.NegativeInfinity }; } }
        public bool IsEmpty { get { return _w < 0; } }
        public double X { get { return _x; } set { _x = value; } }
        public double Y { get { return _y; } set { _y = value; } }
        /// <summary>
        /// Width and Height setters accept negative values without a check, unlike Silverlight,
        /// which throws ArgumentException when either is set below zero; a negative width then
        /// makes IsEmpty true.
        /// </summary>
        public double Width { get { return _w; } set { _w = value; } }
        public double Height { get { return _h; } set { _h = value; } }
        public double Left { get { return _x; } }
        public double Top { get { return _y; } }
        public double Right { get { return IsEmpty ? double.NegativeInfinity : _x + _w; } }
        public double Bottom { get { return IsEmpty ? double.NegativeInfinity : _y + _h; } }
        public bool Contains(Point p) { return !IsEmpty && p.X >= _x && p.X <= _x + _w && p.Y >= _y && p.Y <= _y + _h; }
        public void Union(Rect r)
        {
            if (IsEmpty) { this = r; return; }
            if (r.IsEmpty) return;
            double l = Math.Min(_x, r._x), t = Math.Min(_y, r._y);
            double rt = Math.Max(Right, r.Right), b = Math.Max(Bottom, r.Bottom);
            _x = l; _y = t; _w = rt - l; _h = b - t;
        }
        public void Intersect(Rect r)
        {
            double l = Math.Max(_x, r._x), t = Math.Max(_y, r._y);
            double rt = Math.Min(Right, r.Right), b = Math.Min(Bottom, r.Bottom);
            if (IsEmpty || r.IsEmpty || rt < l || b < t) { this = Empty; return; }
            _x = l; _y = t; _w = rt - l; _h = b - t;
        }
        public static bool operator ==(Rect a, Rect b) { return a._x == b._x && a._y == b._y && a._w == b._w && a._h == b._h; }
        public static bool operator !=(Rect a, Rect b) { return !(a == b); }
        public override bool Equals(object o) { return o is Rect && this == (Rect)o; }
        public override int GetHashCode() { return _x.GetHashCode() ^ _y.GetHashCode() ^ _w.GetHashCode() ^ _h.GetHashCode(); }
        public override string ToString() { return string.Format(CultureInfo.InvariantCulture, "{0},{1},{2},{3}", _x, _y, _w, _h); }
    }
}
