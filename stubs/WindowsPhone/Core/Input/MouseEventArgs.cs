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
    }

    public partial class MouseButtonEventArgs : MouseEventArgs
    {
        public MouseButtonEventArgs() { }
        internal MouseButtonEventArgs(Point rootPoint) : base(rootPoint) { }
        public bool Handled { get { return HandledCore; } set { HandledCore = value; } }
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
}
