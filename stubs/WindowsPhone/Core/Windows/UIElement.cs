// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: UIElement (visual tree, layout entry points, input events).
using System.Collections.Generic;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media;

namespace System.Windows
{
    public partial class UIElement : DependencyObject
    {
        public static readonly DependencyProperty VisibilityProperty = DependencyProperty.Register("Visibility", typeof(Visibility), typeof(UIElement), new PropertyMetadata(Visibility.Visible));
        public static readonly DependencyProperty OpacityProperty = DependencyProperty.Register("Opacity", typeof(double), typeof(UIElement), new PropertyMetadata(1.0));
        public static readonly DependencyProperty IsHitTestVisibleProperty = DependencyProperty.Register("IsHitTestVisible", typeof(bool), typeof(UIElement), new PropertyMetadata(true));
        public static readonly DependencyProperty ClipProperty = DependencyProperty.Register("Clip", typeof(Geometry), typeof(UIElement), null);
        public static readonly DependencyProperty RenderTransformProperty = DependencyProperty.Register("RenderTransform", typeof(Transform), typeof(UIElement), null);

        static UIElement()
        {
            foreach (var dp in new[] { OpacityProperty, IsHitTestVisibleProperty, ClipProperty, RenderTransformProperty })
                dp.AffectsMeasure = false;
        }

        public Visibility Visibility { get { return (Visibility)GetValue(VisibilityProperty); } set { SetValue(VisibilityProperty, value); } }
        public double Opacity { get { return (double)GetValue(OpacityProperty); } set { SetValue(OpacityProperty, value); } }
        public bool IsHitTestVisible { get { return (bool)GetValue(IsHitTestVisibleProperty); } set { SetValue(IsHitTestVisibleProperty, value); } }
        public Geometry Clip { get { return (Geometry)GetValue(ClipProperty); } set { SetValue(ClipProperty, value); } }
        public Transform RenderTransform { get { return (Transform)GetValue(RenderTransformProperty); } set { SetValue(RenderTransformProperty, value); } }

        #region visual tree

        internal UIElement VisualParent;
        readonly List<UIElement> _visualChildren = new List<UIElement>();

        internal int VisualChildrenCount { get { return _visualChildren.Count; } }
        internal UIElement GetVisualChild(int index) { return _visualChildren[index]; }
        internal IList<UIElement> VisualChildren { get { return _visualChildren; } }

        internal void AddVisualChild(UIElement child) { InsertVisualChild(_visualChildren.Count, child); }

        internal void InsertVisualChild(int index, UIElement child)
        {
            if (child == null) return;
            if (child.VisualParent != null && child.VisualParent != this)
                throw new InvalidOperationException("Element is already the child of another element.");
            child.VisualParent = this;
            _visualChildren.Insert(index, child);
            child.OnAttached();
            InvalidateMeasure();
        }

        internal void RemoveVisualChild(UIElement child)
        {
            if (child == null || !_visualChildren.Remove(child)) return;
            child.VisualParent = null;
            child.OnDetached();
            InvalidateMeasure();
        }

        /// <summary>The element became (or stopped being) part of a parent: inherited values may have changed.</summary>
        internal virtual void OnAttached() { }
        internal virtual void OnDetached() { }

        #endregion

        #region layout

        internal bool MeasureDirty = true, ArrangeDirty = true, Measured;
        internal Size PreviousAvailable;
        internal Rect PreviousFinalRect;
        bool _arranged;
        /// <summary>Top-left of the element in its visual parent's coordinates, set by Arrange.</summary>
        internal Point VisualOffset;

        public Size DesiredSize { get; internal set; }
        public Size RenderSize { get; internal set; }

        public void Measure(Size availableSize)
        {
            BeforeMeasure();
            if (!MeasureDirty && Measured && PreviousAvailable == availableSize) return;
            PreviousAvailable = availableSize;
            Measured = true;
            MeasureDirty = false;
            ArrangeDirty = true;
            DesiredSize = Visibility == Visibility.Collapsed ? new Size() : MeasureCore(availableSize);
        }

        public void Arrange(Rect finalRect)
        {
            if (MeasureDirty || !Measured) Measure(Measured ? PreviousAvailable : new Size(finalRect.Width, finalRect.Height));
            if (!ArrangeDirty && _arranged && PreviousFinalRect == finalRect) return;
            PreviousFinalRect = finalRect;
            ArrangeDirty = false;
            _arranged = true;
            if (Visibility == Visibility.Collapsed)
            {
                RenderSize = new Size();
                VisualOffset = new Point(finalRect.X, finalRect.Y);
                return;
            }
            ArrangeCore(finalRect);
        }

        internal virtual void BeforeMeasure() { }
        /// <summary>Hit testing: the element itself can be hit (not only its children).</summary>
        internal virtual bool HitsSelf { get { return true; } }
        /// <summary>Hit testing: the part of an element larger than its layout slot that lies in the slot (null when it fits).</summary>
        internal Size? LayoutClip;
        /// <summary>Hit testing: children outside the element's bounds cannot be hit.</summary>
        internal virtual bool ClipsChildren { get { return Clip != null || LayoutClip != null; } }
        internal virtual Size MeasureCore(Size availableSize) { return new Size(); }
        internal virtual void ArrangeCore(Rect finalRect)
        {
            VisualOffset = new Point(finalRect.X, finalRect.Y);
            RenderSize = new Size(finalRect.Width, finalRect.Height);
        }

        /// <summary>
        /// Only flags are set on this element and its ancestors, and no layout pass is queued:
        /// layout runs when UpdateLayout or LayoutRoot is called, unlike Silverlight, which lays
        /// the tree out again on its own after an invalidation.
        /// </summary>
        public void InvalidateMeasure()
        {
            for (var e = this; e != null; e = e.VisualParent)
            {
                e.MeasureDirty = true;
                e.ArrangeDirty = true;
            }
        }

        public void InvalidateArrange()
        {
            for (var e = this; e != null; e = e.VisualParent) e.ArrangeDirty = true;
        }

        /// <summary>Runs a synchronous layout pass from the top of this element's tree, with the root's last size.</summary>
        public void UpdateLayout()
        {
            var root = this;
            while (root.VisualParent != null) root = root.VisualParent;
            LayoutRoot(root);
            Popup.LayoutOpenPopups();
        }

        static bool _inLayout;

        internal static void LayoutRoot(UIElement root)
        {
            // UpdateLayout called from inside a layout pass (an override) returns at once
            if (_inLayout) return;
            _inLayout = true;
            try { LayoutPasses(root); }
            finally { _inLayout = false; }
        }

        static void LayoutPasses(UIElement root)
        {
            // A pass repeats while the root is still dirty, at most five times, and then stops
            // without error, unlike Silverlight, which throws InvalidOperationException when
            // layout does not settle.
            for (int pass = 0; pass < 5 && (root.MeasureDirty || root.ArrangeDirty || !root._arranged); pass++)
            {
                // the application's root visual gets the phone screen when nobody laid it out yet
                bool screen = Application.Current != null && Application.Current.RootVisual == root;
                // An application root visual that was never measured gets a fixed portrait 480×800
                // screen, whatever the page orientation; any other never-measured root gets
                // unlimited space and is then arranged at its desired size.
                var avail = root.Measured ? root.PreviousAvailable : screen ? new Size(480, 800) : new Size(double.PositiveInfinity, double.PositiveInfinity);
                root.Measure(avail);
                var rect = root._arranged ? root.PreviousFinalRect : screen ? new Rect(0, 0, 480, 800) : new Rect(0, 0, root.DesiredSize.Width, root.DesiredSize.Height);
                root.Arrange(rect);
            }
        }

        internal override void OnPropertyChangedCore(DependencyPropertyChangedEventArgs e)
        {
            if (e.Property.AffectsMeasure) InvalidateMeasure();
        }

        /// <summary>Top-left of the element in root (host) coordinates, from the arranged offsets.</summary>
        internal Point RootOffset()
        {
            double x = 0, y = 0;
            for (var e = this; e != null; e = e.VisualParent)
            {
                x += e.VisualOffset.X; y += e.VisualOffset.Y;
                // Only TranslateTransform offsets are added, so scale, rotate or other transforms
                // are ignored in RootOffset and TransformToVisual, unlike Silverlight, which
                // applies the full render transform.
                var tt = e.RenderTransform as TranslateTransform;
                if (tt != null) { x += tt.X; y += tt.Y; }
                if (e.VisualParent == null)
                {
                    var host = e.PopupHost;
                    if (host != null)
                    {
                        var p = host.RootOffset();
                        x += p.X + host.HorizontalOffset; y += p.Y + host.VerticalOffset;
                    }
                }
            }
            return new Point(x, y);
        }

        /// <summary>The popup showing this element as its child, if any.</summary>
        internal Popup PopupHost;

        public GeneralTransform TransformToVisual(UIElement visual)
        {
            var a = RootOffset();
            var b = visual == null ? new Point() : visual.RootOffset();
            return new TranslateTransform { X = a.X - b.X, Y = a.Y - b.Y };
        }

        #endregion

        #region input

        public event MouseButtonEventHandler MouseLeftButtonDown;
        public event MouseButtonEventHandler MouseLeftButtonUp;
        public event MouseEventHandler MouseEnter;
        public event MouseEventHandler MouseLeave;
        public event KeyEventHandler KeyDown;
        public event KeyEventHandler KeyUp;
        public event RoutedEventHandler GotFocus;
        public event RoutedEventHandler LostFocus;
        public event EventHandler<GestureEventArgs> Tap;
        public event EventHandler<GestureEventArgs> DoubleTap;
        public event EventHandler<GestureEventArgs> Hold;
        public event EventHandler<ManipulationStartedEventArgs> ManipulationStarted;
        public event EventHandler<ManipulationDeltaEventArgs> ManipulationDelta;
        public event EventHandler<ManipulationCompletedEventArgs> ManipulationCompleted;

        /// <summary>Raises a routed event on this element and then on each visual ancestor until handled.</summary>
        internal void RaiseRouted(RoutedEventArgs e, Action<UIElement, RoutedEventArgs> raise)
        {
            if (e.OriginalSource == null) e.OriginalSource = this;
            for (var el = this; el != null; el = el.VisualParent ?? el.PopupHost)
            {
                raise(el, e);
                if (e.HandledCore) break;
            }
        }

        internal static void RaiseMouseLeftButtonDown(UIElement e, RoutedEventArgs a) { e.OnMouseLeftButtonDownCore((MouseButtonEventArgs)a); if (!a.HandledCore) e.MouseLeftButtonDown?.Invoke(e, (MouseButtonEventArgs)a); }
        internal static void RaiseMouseLeftButtonUp(UIElement e, RoutedEventArgs a) { e.OnMouseLeftButtonUpCore((MouseButtonEventArgs)a); if (!a.HandledCore) e.MouseLeftButtonUp?.Invoke(e, (MouseButtonEventArgs)a); }
        internal void RaiseMouseEnter(MouseEventArgs a) { MouseEnter?.Invoke(this, a); }
        internal void RaiseMouseLeave(MouseEventArgs a) { MouseLeave?.Invoke(this, a); }
        internal static void RaiseKeyDown(UIElement e, RoutedEventArgs a) { e.OnKeyDownCore((KeyEventArgs)a); if (!a.HandledCore) e.KeyDown?.Invoke(e, (KeyEventArgs)a); }
        internal static void RaiseKeyUp(UIElement e, RoutedEventArgs a) { if (!a.HandledCore) e.KeyUp?.Invoke(e, (KeyEventArgs)a); }
        internal static void RaiseGotFocus(UIElement e, RoutedEventArgs a) { e.GotFocus?.Invoke(e, a); }
        internal static void RaiseLostFocus(UIElement e, RoutedEventArgs a) { e.LostFocus?.Invoke(e, a); }
        internal static void RaiseTap(UIElement e, RoutedEventArgs a) { e.OnTapCore((GestureEventArgs)a); if (!a.HandledCore) e.Tap?.Invoke(e, (GestureEventArgs)a); }
        internal static void RaiseDoubleTap(UIElement e, RoutedEventArgs a) { e.DoubleTap?.Invoke(e, (GestureEventArgs)a); }
        internal static void RaiseManipulationStarted(UIElement e, RoutedEventArgs a) { if (!a.HandledCore) e.ManipulationStarted?.Invoke(e, (ManipulationStartedEventArgs)a); }
        internal static void RaiseManipulationDelta(UIElement e, RoutedEventArgs a) { if (!a.HandledCore) e.ManipulationDelta?.Invoke(e, (ManipulationDeltaEventArgs)a); }
        internal static void RaiseManipulationCompleted(UIElement e, RoutedEventArgs a) { if (!a.HandledCore) e.ManipulationCompleted?.Invoke(e, (ManipulationCompletedEventArgs)a); }

        // class handlers (Control forwards them to its protected virtuals)
        internal virtual void OnMouseLeftButtonDownCore(MouseButtonEventArgs e) { }
        internal virtual void OnMouseLeftButtonUpCore(MouseButtonEventArgs e) { }
        internal virtual void OnKeyDownCore(KeyEventArgs e) { }
        internal virtual void OnTapCore(GestureEventArgs e) { }

        #endregion
    }
}
