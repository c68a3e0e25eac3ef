// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: the touch and keyboard input the host (or a test) feeds in.
using System.Collections.Generic;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;

namespace System.Windows.Input
{
    /// <summary>Stand-in only: raises the input events a finger or key would, on the element under the point, bubbling.</summary>
    public static class HostInput
    {
        static List<UIElement> _over = new List<UIElement>();

        /// <summary>Topmost visible, hit-test-visible element containing p (root coordinates); open popups come first.</summary>
        public static UIElement HitTest(UIElement root, Point p)
        {
            var list = new List<UIElement>();
            for (int i = Popup.OpenPopups.Count - 1; i >= 0; i--)
            {
                var c = Popup.OpenPopups[i].Child;
                if (c != null && VisualTreeHelper.Collect(c, p, list)) return list[0];
            }
            if (root != null && VisualTreeHelper.Collect(root, p, list)) return list[0];
            return null;
        }

        static UIElement Hit(UIElement root, double x, double y, out Point p)
        {
            p = new Point(x, y);
            var e = HitTest(root, p);
            Hover(e, p);
            return e;
        }

        /// <summary>MouseEnter/MouseLeave for the elements the finger came over or left.</summary>
        static void Hover(UIElement e, Point p)
        {
            var now = new List<UIElement>();
            for (var x = e; x != null; x = x.VisualParent ?? x.PopupHost) now.Add(x);
            foreach (var old in _over) if (!now.Contains(old)) old.RaiseMouseLeave(new MouseEventArgs(p) { OriginalSource = old });
            foreach (var n in now) if (!_over.Contains(n)) n.RaiseMouseEnter(new MouseEventArgs(p) { OriginalSource = e });
            _over = now;
        }

        static void Down(UIElement e, Point p)
        {
            e.RaiseRouted(new MouseButtonEventArgs(p), UIElement.RaiseMouseLeftButtonDown);
            for (var x = e; x != null; x = x.VisualParent ?? x.PopupHost)
            {
                var c = x as Control;
                if (c != null && c.IsEnabled && c.IsTabStop) { c.Focus(); break; }
            }
        }

        static void Up(UIElement e, Point p) { e.RaiseRouted(new MouseButtonEventArgs(p), UIElement.RaiseMouseLeftButtonUp); }

        public static void Tap(UIElement root, double x, double y)
        {
            Point p;
            var e = Hit(root, x, y, out p);
            if (e == null) return;
            Down(e, p);
            Up(e, p);
            e.RaiseRouted(new GestureEventArgs(p), UIElement.RaiseTap);
        }

        /// <summary>A tap, then a second press and release ending in DoubleTap.</summary>
        public static void DoubleTap(UIElement root, double x, double y)
        {
            Tap(root, x, y);
            Point p;
            var e = Hit(root, x, y, out p);
            if (e == null) return;
            Down(e, p);
            Up(e, p);
            e.RaiseRouted(new GestureEventArgs(p), UIElement.RaiseDoubleTap);
        }

        /// <summary>A finger's drag: four moves over 0.4 s of the clock (timers run in between).</summary>
        public static void Drag(UIElement root, double x, double y, double dx, double dy)
        {
            Manipulate(root, x, y, dx, dy, 4, null);
        }

        /// <summary>A short manipulation whose completion is inertial with the given velocity.</summary>
        public static void Flick(UIElement root, double x, double y, double vx, double vy)
        {
            Manipulate(root, x, y, vx * 0.05, vy * 0.05, 1, new Point(vx, vy));
        }

        static void Manipulate(UIElement root, double x, double y, double dx, double dy, int steps, Point? velocity)
        {
            Point p;
            var e = Hit(root, x, y, out p);
            if (e == null) return;
            var origin = e.RootOffset();
            Func<Point, Point> local = q => new Point(q.X - origin.X, q.Y - origin.Y);
            Down(e, p);
            // the manipulation keeps the route it had at touch down, even if e leaves the tree meanwhile
            var route = new List<UIElement>();
            for (var u = e; u != null; u = u.VisualParent ?? u.PopupHost) route.Add(u);
            Action<RoutedEventArgs, Action<UIElement, RoutedEventArgs>> raise = (a, r) =>
            {
                a.OriginalSource = e;
                foreach (var u in route) { r(u, a); if (a.HandledCore) break; }
            };
            raise(new ManipulationStartedEventArgs { ManipulationContainer = e, ManipulationOrigin = local(p) }, UIElement.RaiseManipulationStarted);
            double cx = 0, cy = 0;
            for (int i = 1; i <= steps; i++)
            {
                double sx = dx / steps, sy = dy / steps;
                cx += sx; cy += sy;
                var at = new Point(x + cx, y + cy);
                raise(new ManipulationDeltaEventArgs
                {
                    ManipulationContainer = e,
                    ManipulationOrigin = local(at),
                    DeltaManipulation = new ManipulationDelta { Translation = new Point(sx, sy), Scale = new Point(1, 1) },
                    CumulativeManipulation = new ManipulationDelta { Translation = new Point(cx, cy), Scale = new Point(1, 1) },
                    Velocities = new ManipulationVelocities { LinearVelocity = velocity ?? new Point() }
                }, UIElement.RaiseManipulationDelta);
                if (velocity == null) Threading.HostClock.Advance(TimeSpan.FromMilliseconds(100));
            }
            var end = new Point(x + dx, y + dy);
            raise(new ManipulationCompletedEventArgs
            {
                ManipulationContainer = e,
                ManipulationOrigin = local(end),
                TotalManipulation = new ManipulationDelta { Translation = new Point(dx, dy), Scale = new Point(1, 1) },
                FinalVelocities = new ManipulationVelocities { LinearVelocity = velocity ?? new Point() },
                IsInertial = velocity != null
            }, UIElement.RaiseManipulationCompleted);
            Up(e, end);
        }

        static UIElement KeyTarget()
        {
            var f = FocusManager.GetFocusedElement() as UIElement;
            if (f != null) return f;
            var app = Application.Current;
            return app == null ? null : app.RootVisual;
        }

        /// <summary>KeyDown then KeyUp on the focused element (else the root visual).</summary>
        public static void Key(Key key)
        {
            var t = KeyTarget();
            if (t == null) return;
            t.RaiseRouted(new KeyEventArgs(key, (int)key), UIElement.RaiseKeyDown);
            t.RaiseRouted(new KeyEventArgs(key, (int)key), UIElement.RaiseKeyUp);
        }

        static Key KeyOf(char c)
        {
            char u = char.ToUpperInvariant(c);
            if (u >= 'A' && u <= 'Z') return Input.Key.A + (u - 'A');
            if (c >= '0' && c <= '9') return Input.Key.D0 + (c - '0');
            if (c == ' ') return Input.Key.Space;
            if (c == '\n') return Input.Key.Enter;
            return Input.Key.Unknown;
        }

        /// <summary>Types text into the focused TextBox: per character KeyDown, the character inserted (TextChanged), KeyUp.</summary>
        public static void Type(string text)
        {
            var t = KeyTarget();
            if (t == null || text == null) return;
            foreach (char c in text)
            {
                var k = KeyOf(c);
                var down = new KeyEventArgs(k, c);
                t.RaiseRouted(down, UIElement.RaiseKeyDown);
                var tb = FocusManager.GetFocusedElement() as TextBox;
                if (!down.Handled && tb != null && !tb.IsReadOnly && c != '\n') tb.Replace(c.ToString());
                t.RaiseRouted(new KeyEventArgs(k, c), UIElement.RaiseKeyUp);
            }
        }
    }
}
