using System.Collections.Generic;
using System.Linq;
using System.Windows.Media.Animation;
using System.Reflection;
using System.Windows;
using System.Windows.Media;
using System.Windows.Shapes;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Input;
using C1.Phone;
using System.IO.IsolatedStorage;
using System.Windows.Threading;

namespace C1.Util
{
    /// <summary>
    /// Contains static properties and methods with general purposes.
    /// </summary>
    public static class Util
    {
        // empty thickness (for performance)
        static Thickness _tEmpty = new Thickness(0);
        /// <summary>
        /// Gets a thinkness of zero size and called empty (for performance.)
        /// </summary>
        public static Thickness ThicknessEmpty
        {
            get { return _tEmpty; }
        }

        // transparent brush (for performance)
        static Brush _brTransp = new SolidColorBrush(Colors.Transparent);
        /// <summary>
        /// Gets a transparent brush (for performance.)
        /// </summary>
        public static Brush TransparentBrush
        {
            get { return _brTransp; }
        }

        // opaque brush (for performance)
        static Brush _brOpaque = new SolidColorBrush(Color.FromArgb(0x80, 0x00, 0x00, 0x00));

        /// <summary>
        /// Create a Polygon with the specified values and Brush.
        /// </summary>
        /// <param name="values">Specified points of the Polygon.</param>
        /// <param name="brush">The brush of the Polygon.</param>
        /// <returns>The Polygon object of the result.</returns>
        public static Polygon CreatePolygon(Brush brush, params double[] values)
        {
            var p = new Polygon();
            p.VerticalAlignment = VerticalAlignment.Center;
            p.Margin = new Thickness(4, 0, 0, 0);
            p.Fill = brush != null ? brush : _brOpaque;
            p.Points = new PointCollection();
            // Values are read as x,y pairs; an odd trailing value is ignored. For example,
            // (0,0,8,4,0,8) gives three points.
            for (int i = 0; i < values.Length - 1; i += 2)
            {
                p.Points.Add(new Point(values[i], values[i + 1]));
            }
            return p;
        }

        /// <summary>
        /// Get the UIElement of the specified DependencyObject.
        /// </summary>
        /// <param name="obj">The specified DependencyObject.</param>
        /// <returns>The UIElement of the DependencyObject  </returns>
        public static UIElement GetRootVisual(DependencyObject obj)
        {
            // Each step takes the parent of obj, which the body has just set to the current node,
            // so the loop climbs one level at a time until the parent is null.
            for (DependencyObject p = obj; p != null; p = VisualTreeHelper.GetParent(obj))
            {
                obj = p;
            }
            return obj as UIElement;
        }


        /// <summary>
        /// Gets a Point using the C1GestureEventArgs and specified UIElement.
        /// </summary>
        /// <param name="e">The C1GestureEventArgs .</param>
        /// <param name="element">The UIElement of the result .</param>
        /// <returns>The result Point</returns>
        public static Point GetPosition(C1GestureEventArgs e, UIElement element)
        {
            var pos = e.GetPosition(null);
            var ui = GetRootVisual(element);
            // A collapsed root is skipped and the position is returned as given. A failed
            // transform is also swallowed, leaving the position unchanged.
            if (ui != null && ui.Visibility != Visibility.Collapsed)
            {
                try
                {
                    pos = ui.TransformToVisual(element).Transform(pos);
                }
                catch
                {
                }
            }
            return pos;
        }
        // get all descendants of the passed type
        /// <summary>
        /// Get the IEnumerable<T> of the specifid DependencyObject
        /// </summary>
        /// <typeparam name="T">The specifid type.</typeparam>
        /// <param name="e">The specifid DependencyObject.</param>
        /// <returns>The result IEnumerable<T></returns>
        public static IEnumerable<T> GetChildrenOfType<T>(DependencyObject e)
            where T : DependencyObject
        {
            if (e != null)
            {
                // The walk is depth-first and pre-order: each child is yielded before its own
                // descendants. It is lazy, so the tree is read while it is being enumerated.
                for (int i = 0; i < VisualTreeHelper.GetChildrenCount(e); i++)
                {
                    var child = VisualTreeHelper.GetChild(e, i);
                    if (child != null && child is T)
                    {
                        yield return child as T;
                    }
                    foreach (var grandChild in GetChildrenOfType<T>(child))
                    {
                        yield return grandChild;
                    }
                }
            }
        }
        /// <summary>
        ///  Get the first children type of the spcified Framework,if have not, return T default.
        /// </summary>
        /// <typeparam name="T">The specified type.</typeparam>
        /// <param name="e">The specified Element.</param>
        /// <returns>First children of the spectified type.</returns>
        public static T GetFirstChildOfType<T>(FrameworkElement e)
            where T : DependencyObject
        {
            // Returns after the first match, so only the part of the tree before that match is
            // walked.
            foreach (var child in GetChildrenOfType<T>(e))
            {
                return child;
            }
            return null;
        }
        // get Parent of the passed type.
        public static T GetParentOfType<T>(DependencyObject e)
            where T : DependencyObject
        {
            // climb tree to find a parent of the specified type.
            while (e != null)
            {
                // The start element itself is never tested; only its ancestors are.
                e = VisualTreeHelper.GetParent(e);
                if (e is T) return e as T;
            }
            return null;
        }
        /// <summary>
        /// Gets a value whether contains focus.
        /// </summary>
        /// <param name="e">The FrameworkElement .</param>
        /// <returns>True or false value whether contains focus.</returns>
        public static bool ContainsFocus(FrameworkElement e)
        {
            var f = FocusManager.GetFocusedElement() as FrameworkElement;
            while (f != null && f != e)
            {
                // A focused element hosted in a popup counts as inside e, even though the popup's
                // visual tree does not reach e.
                if (ParentIsPopup(f)) return true;
                f = VisualTreeHelper.GetParent(f) as FrameworkElement;
            }
            // Also true when e is itself the focused element, and false when nothing has focus.
            return f == e;
        }
        /// <summary>
        /// Gets a value whether parent is popup.
        /// </summary>
        /// <param name="e">The FrameworkElement .</param>
        /// <returns>True or false value whether parent is popup.</returns>
        static bool ParentIsPopup(FrameworkElement e)
        {
            for (var p = e; p != null; p = p.Parent as FrameworkElement)
            {
                if (p is Popup) return true;
            }
            return false;
        }
        /// <summary>
        ///  Gets the closest live BindingExpression going from an element down
        ///  Note that the binding instance returned may belong to a child of the original
        ///  element.For example,a child textbox may have a binding to a source value that's
        ///  set by a parent control.When we find the binding,we return it and also set the
        ///  child to the control the actually had the binding set,which could indeed be the original one.
        /// </summary>
        /// <param name="e">The FrameworkElement .</param>
        /// <param name="child">The child FramworkElement of the result.</param>
        /// <param name="dp">The DependencyProperty of the result.</param>
        /// <returns>The result BindingExpression.</returns>
        static public BindingExpression GetBindingExpression(FrameworkElement e, out FrameworkElement child, out DependencyProperty dp)
        {
            //reset variables
            child = null;
            dp = null;

            // look for a valid two-way binding, then any binding
            foreach (bool oneWay in new bool[] { true, false })
            {
                // look for descendant or child with dependency object with binding
                foreach (FrameworkElement ch in Util.GetChildrenOfType<FrameworkElement>(e))
                {
                    //both of them use static resource
                    foreach (FieldInfo fi in ch.GetType().GetFields(BindingFlags.Public | BindingFlags.Static | BindingFlags.FlattenHierarchy))
                    {
                        // get property with public static field
                        DependencyProperty prp = fi.GetValue(null) as DependencyProperty;
                        if (prp != null)
                        {
                            // if this property has a valid binding
                            BindingExpression b = ch.GetBindingExpression(prp);
                            if (b != null)
                            {
                                if (oneWay == false || b.ParentBinding.Mode == BindingMode.TwoWay)
                                {
                                    child = ch;
                                    dp = prp;
                                    return b;
                                }
                            }
                        }
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Updates the source of the closest live binding by element going down.
        /// </summary>
        /// <param name="e">The specified FrameworkElement.</param>
        /// <returns>True or false value whether Gets the closest live BindingSource by element going down.</returns>
        static public bool UpdateBindingSource(FrameworkElement e)
        {
            FrameworkElement child;
            DependencyProperty dp;
            var exp = GetBindingExpression(e, out child, out dp);
            if (exp != null)
            {
                exp.UpdateSource();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Gets the value from the bindings.
        /// </summary>
        /// <param name="e">The specified FrameworkElement.</param>
        /// <returns>The value from the bindings.</returns>
        static public object GetValueFromBindings(FrameworkElement e)
        {
            FrameworkElement child;
            DependencyProperty dp;
            BindingExpression b = GetBindingExpression(e, out child, out dp);
            // Reads the current target value from the element that owns the binding, not from its
            // source.
            return b != null ? child.GetValue(dp) : null;
        }

        // cancel bindings on all children.
        /// <summary>
        /// Cancels bindings on all children.
        /// </summary>
        /// <param name="e">The specified FrameworkElement.</param>
        static public void CancelBindings(FrameworkElement e)
        {
            // visit all elements, looking for bindings
            foreach (FrameworkElement ch in Util.GetChildrenOfType<FrameworkElement>(e))
            {
                // look for static properties with the type DependencyProperty
                foreach (FieldInfo fi in ch.GetType().GetFields(BindingFlags.Public | BindingFlags.Static | BindingFlags.FlattenHierarchy))
                {
                    DependencyProperty prp = fi.GetValue(null) as DependencyProperty;
                    if (prp != null && ch.GetBindingExpression(prp) != null)
                    {
                        // ClearValue removes the binding together with any local value on that
                        // property.
                        ch.ClearValue(prp);
                    }
                }
            }
        }
        /// <summary>
        /// Set the popup's Offset.
        /// </summary>
        /// <param name="popup">The specified popup.</param>
        /// <param name="e">The specified FrameworkElement.</param>
        static public void PositionPopup(Popup popup, FrameworkElement e)
        {
            var root = GetRootVisual(e);
            var xfrm = e.TransformToVisual(root);

            var pt = xfrm.Transform(new Point(0, 0));
            // pt is the element's top-left corner and pt2 is just below it, the default popup
            // position.
            var pt2 = pt; pt2.Y += e.ActualHeight;
            // If the popup would spill past the bottom of the root, it opens above the element
            // when there is room. Otherwise MaxHeight is cut to the space left below. For example,
            // with a root height of 800, top 500, height 40 and MaxHeight 300: 540+300 is more
            // than 800, and since 500 is more than 300 the popup goes to Y 200.
            if (pt2.Y + e.MaxHeight > root.RenderSize.Height)
            {
                if (pt.Y > e.MaxHeight)
                {
                    pt2.Y = pt.Y - e.MaxHeight;
                }
                else
                {
                    e.MaxHeight = root.RenderSize.Height - pt2.Y;
                }
            }

            popup.HorizontalOffset = pt2.X;
            popup.VerticalOffset = pt2.Y;
        }
    }
}
