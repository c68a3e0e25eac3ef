// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Thickness, CornerRadius, GridLength, Duration.
namespace System.Windows
{
    public partial struct Thickness
    {
        public Thickness(double uniformLength) : this(uniformLength, uniformLength, uniformLength, uniformLength) { }
        public Thickness(double left, double top, double right, double bottom) { Left = left; Top = top; Right = right; Bottom = bottom; }
        public double Left { get; set; }
        public double Top { get; set; }
        public double Right { get; set; }
        public double Bottom { get; set; }
        public static bool operator ==(Thickness a, Thickness b) { return a.Left == b.Left && a.Top == b.Top && a.Right == b.Right && a.Bottom == b.Bottom; }
        public static bool operator !=(Thickness a, Thickness b) { return !(a == b); }
        public override bool Equals(object o) { return o is Thickness && this == (Thickness)o; }
        public override int GetHashCode() { return Left.GetHashCode() ^ Top.GetHashCode() ^ Right.GetHashCode() ^ Bottom.GetHashCode(); }
        public override string ToString() { return Left + "," + Top + "," + Right + "," + Bottom; }
    }

    public partial struct CornerRadius
    {
        public CornerRadius(double uniformRadius) : this(uniformRadius, uniformRadius, uniformRadius, uniformRadius) { }
        public CornerRadius(double topLeft, double topRight, double bottomRight, double bottomLeft)
        {
            TopLeft = topLeft; TopRight = topRight; BottomRight = bottomRight; BottomLeft = bottomLeft;
        }
        public double TopLeft { get; set; }
        public double TopRight { get; set; }
        public double BottomRight { get; set; }
        public double BottomLeft { get; set; }
    }

    public enum GridUnitType { Auto, Pixel, Star }

    public partial struct GridLength
    {
        public GridLength(double pixels) : this(pixels, GridUnitType.Pixel) { }
        /// <summary>
        /// Any value is stored as given, including negative numbers and NaN, unlike Silverlight,
        /// whose constructor throws ArgumentException for a negative or non-numeric value.
        /// </summary>
        public GridLength(double value, GridUnitType type) { Value = type == GridUnitType.Auto ? 1 : value; GridUnitType = type; }
        public static GridLength Auto { get { return new GridLength(1, GridUnitType.Auto); } }
        public double Value { get; private set; }
        public GridUnitType GridUnitType { get; private set; }
        public bool IsAbsolute { get { return GridUnitType == GridUnitType.Pixel; } }
        public bool IsAuto { get { return GridUnitType == GridUnitType.Auto; } }
        public bool IsStar { get { return GridUnitType == GridUnitType.Star; } }
        public static bool operator ==(GridLength a, GridLength b) { return a.Value == b.Value && a.GridUnitType == b.GridUnitType; }
        public static bool operator !=(GridLength a, GridLength b) { return !(a == b); }
        public override bool Equals(object o) { return o is GridLength && this == (GridLength)o; }
        public override int GetHashCode() { return Value.GetHashCode() ^ (int)GridUnitType; }
        public override string ToString() { return IsAuto ? "Auto" : IsStar ? Value + "*" : Value.ToString(); }
    }

    public partial struct Duration
    {
        /// <summary>
        /// No ToString override exists, so a Duration prints as its type name, unlike Silverlight,
        /// which gives "Automatic", "Forever" or the TimeSpan text.
        /// </summary>
        public Duration(TimeSpan timeSpan) { _ts = timeSpan; _kind = 1; }
        TimeSpan _ts;
        int _kind; // 0 automatic, 1 timespan, 2 forever
        public static Duration Automatic { get { return new Duration(); } }
        public static Duration Forever { get { return new Duration { _kind = 2 }; } }
        public bool HasTimeSpan { get { return _kind == 1; } }
        public TimeSpan TimeSpan
        {
            get { if (_kind != 1) throw new InvalidOperationException("Duration has no TimeSpan."); return _ts; }
        }
        public static implicit operator Duration(TimeSpan timeSpan) { return new Duration(timeSpan); }
        public static bool operator ==(Duration a, Duration b) { return a._kind == b._kind && a._ts == b._ts; }
        public static bool operator !=(Duration a, Duration b) { return !(a == b); }
        public override bool Equals(object o) { return o is Duration && this == (Duration)o; }
        public override int GetHashCode() { return _ts.GetHashCode() ^ _kind; }
    }
}
