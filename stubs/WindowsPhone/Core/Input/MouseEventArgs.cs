// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: mouse and gesture event arguments.
namespace System.Windows.Input
{
    public partial class MouseEventArgs : RoutedEventArgs
    {
        /// <summary>Position in root (host) coordinates.</summary>
        internal Point RootPoint;
        public MouseEventArgs() { }
        internal MouseEventArgs(Point rootPoint) { RootPoint = rootPoint; }

        public Point GetPosition(UIElement relativeTo)
        {
            if (relativeTo == null) return RootPoint;
            var o = relativeTo.RootOffset();
            return new Point(RootPoint.X - o.X, RootPoint.Y - o.Y);
        }

        public StylusDevice StylusDevice { get { return new StylusDevice(); } }
    }

    public partial class StylusDevice
    {
        public bool Inverted { get { return false; } }
    }

    public partial class MouseButtonEventArgs : MouseEventArgs
    {
        public MouseButtonEventArgs() { }
        internal MouseButtonEventArgs(Point rootPoint) : base(rootPoint) { }
        public bool Handled { get { return HandledCore; } set { HandledCore = value; } }
        public int ClickCount { get { return 1; } }
    }

    public delegate void MouseEventHandler(object sender, MouseEventArgs e);
    public delegate void MouseButtonEventHandler(object sender, MouseButtonEventArgs e);

    /// <summary>Tap, DoubleTap and Hold arguments (Windows Phone 7.1).</summary>
    public partial class GestureEventArgs : RoutedEventArgs
    {
        internal Point RootPoint;
        public GestureEventArgs() { }
        internal GestureEventArgs(Point rootPoint) { RootPoint = rootPoint; }
        public bool Handled { get { return HandledCore; } set { HandledCore = value; } }

        public Point GetPosition(UIElement relativeTo)
        {
            if (relativeTo == null) return RootPoint;
            var o = relativeTo.RootOffset();
            return new Point(RootPoint.X - o.X, RootPoint.Y - o.Y);
        }
    }

    public sealed partial class Cursor
    {
        internal Cursor() { }
    }

    public static partial class Cursors
    {
        public static Cursor Arrow { get { return new Cursor(); } }
        public static Cursor Hand { get { return new Cursor(); } }
        public static Cursor IBeam { get { return new Cursor(); } }
        public static Cursor SizeWE { get { return new Cursor(); } }
        public static Cursor SizeNS { get { return new Cursor(); } }
        public static Cursor None { get { return new Cursor(); } }
    }
}
