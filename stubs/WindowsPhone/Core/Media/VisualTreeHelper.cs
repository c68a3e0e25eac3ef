// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: VisualTreeHelper (tree walk and hit testing).
using System.Collections.Generic;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;

namespace System.Windows.Media
{
    public static partial class VisualTreeHelper
    {
        public static DependencyObject GetParent(DependencyObject reference)
        {
            var e = reference as UIElement;
            return e == null ? null : e.VisualParent;
        }

        public static int GetChildrenCount(DependencyObject reference)
        {
            var e = reference as UIElement;
            return e == null ? 0 : e.VisualChildrenCount;
        }

        public static DependencyObject GetChild(DependencyObject reference, int childIndex)
        {
            return ((UIElement)reference).GetVisualChild(childIndex);
        }

        public static IEnumerable<Popup> GetOpenPopups() { return Popup.OpenPopups.ToArray(); }

        /// <summary>Elements of subtree under the host point, topmost and deepest first, each followed later by its ancestors.</summary>
        public static IEnumerable<UIElement> FindElementsInHostCoordinates(Point intersectingPoint, UIElement subtree)
        {
            var list = new List<UIElement>();
            if (subtree != null) Collect(subtree, intersectingPoint, list);
            return list;
        }

        public static IEnumerable<UIElement> FindElementsInHostCoordinates(Rect intersectingRect, UIElement subtree)
        {
            // Only the centre point of the rect is tested in this stub, so an element that
            // overlaps the rect but not its centre is left out. Silverlight returns every element
            // the rect intersects.
            return FindElementsInHostCoordinates(new Point(intersectingRect.X + intersectingRect.Width / 2, intersectingRect.Y + intersectingRect.Height / 2), subtree);
        }

        internal static bool Contains(UIElement e, Point p)
        {
            var o = e.RootOffset();
            var s = e.LayoutClip ?? e.RenderSize;
            return p.X >= o.X && p.Y >= o.Y && p.X < o.X + s.Width && p.Y < o.Y + s.Height;
        }

        /// <summary>Adds the hit elements of e's subtree; true when anything was hit.</summary>
        internal static bool Collect(UIElement e, Point p, List<UIElement> list)
        {
            if (e.Visibility == Visibility.Collapsed || !e.IsHitTestVisible) return false;
            bool inside = Contains(e, p);
            if (!inside && e.ClipsChildren) return false;
            bool hit = false;
            var children = e.VisualChildren;
            for (int i = children.Count - 1; i >= 0; i--)
                if (Collect(children[i], p, list)) { hit = true; break; }
            if (hit || (inside && e.HitsSelf))
            {
                list.Add(e);
                return true;
            }
            return false;
        }
    }
}
