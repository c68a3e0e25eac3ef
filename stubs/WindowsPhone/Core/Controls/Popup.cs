// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Popup (its child is laid out and hit first while open).
using System.Collections.Generic;

namespace System.Windows.Controls.Primitives
{
    public sealed partial class Popup : FrameworkElement
    {
        public static readonly DependencyProperty ChildProperty = DependencyProperty.Register("Child", typeof(UIElement), typeof(Popup), new PropertyMetadata((d, e) => ((Popup)d).ChildChanged(e.OldValue as UIElement, e.NewValue as UIElement)));
        public static readonly DependencyProperty IsOpenProperty = DependencyProperty.Register("IsOpen", typeof(bool), typeof(Popup), new PropertyMetadata(false, (d, e) => ((Popup)d).IsOpenChanged((bool)e.NewValue)));
        public static readonly DependencyProperty HorizontalOffsetProperty = DependencyProperty.Register("HorizontalOffset", typeof(double), typeof(Popup), null);
        public static readonly DependencyProperty VerticalOffsetProperty = DependencyProperty.Register("VerticalOffset", typeof(double), typeof(Popup), null);

        /// <summary>Open popups, in the order they opened (the last is on top).</summary>
        internal static readonly List<Popup> OpenPopups = new List<Popup>();

        public UIElement Child { get { return (UIElement)GetValue(ChildProperty); } set { SetValue(ChildProperty, value); } }
        public bool IsOpen { get { return (bool)GetValue(IsOpenProperty); } set { SetValue(IsOpenProperty, value); } }
        public double HorizontalOffset { get { return (double)GetValue(HorizontalOffsetProperty); } set { SetValue(HorizontalOffsetProperty, value); } }
        public double VerticalOffset { get { return (double)GetValue(VerticalOffsetProperty); } set { SetValue(VerticalOffsetProperty, value); } }

        public event EventHandler Opened;
        public event EventHandler Closed;

        void ChildChanged(UIElement old, UIElement nu)
        {
            if (old != null) { old.PopupHost = null; RemoveLogicalChild(old, false); }
            if (nu != null)
            {
                if (nu.PopupHost != null && nu.PopupHost != this) throw new InvalidOperationException("Element is already the child of another element.");
                AddLogicalChild(nu, false);
                nu.PopupHost = this;
                if (IsOpen) LayoutChild();
            }
        }

        void IsOpenChanged(bool open)
        {
            OpenPopups.Remove(this);
            if (open)
            {
                OpenPopups.Add(this);
                LayoutChild();
                var h = Opened;
                if (h != null) h(this, EventArgs.Empty);
            }
            else
            {
                var h = Closed;
                if (h != null) h(this, EventArgs.Empty);
            }
        }

        /// <summary>The child takes its desired size, at the popup's offsets.</summary>
        void LayoutChild()
        {
            var c = Child;
            if (c == null) return;
            var inf = new Size(double.PositiveInfinity, double.PositiveInfinity);
            if (c.MeasureDirty || !c.Measured) c.Measure(inf);
            c.Arrange(new Rect(0, 0, c.DesiredSize.Width, c.DesiredSize.Height));
        }

        internal static void LayoutOpenPopups()
        {
            foreach (var p in OpenPopups.ToArray()) p.LayoutChild();
        }

        internal override IEnumerable<UIElement> LogicalAndVisualChildren()
        {
            foreach (var c in VisualChildren) yield return c;
            if (Child != null) yield return Child;
        }

        internal override bool HitsSelf { get { return false; } }

        protected override Size MeasureOverride(Size availableSize) { return new Size(); }
    }
}
