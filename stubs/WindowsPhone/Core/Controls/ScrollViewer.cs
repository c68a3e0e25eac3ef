// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: ScrollViewer (offsets, extent, viewport; a drag scrolls it).
using System.Windows.Input;

namespace System.Windows.Controls
{
    public enum ScrollBarVisibility { Disabled, Auto, Hidden, Visible }

    public sealed partial class ScrollViewer : ContentControl
    {
        public static readonly DependencyProperty HorizontalScrollBarVisibilityProperty = DependencyProperty.RegisterAttached("HorizontalScrollBarVisibility", typeof(ScrollBarVisibility), typeof(ScrollViewer), new PropertyMetadata(ScrollBarVisibility.Disabled));
        public static readonly DependencyProperty VerticalScrollBarVisibilityProperty = DependencyProperty.RegisterAttached("VerticalScrollBarVisibility", typeof(ScrollBarVisibility), typeof(ScrollViewer), new PropertyMetadata(ScrollBarVisibility.Auto));
        public static readonly DependencyProperty HorizontalOffsetProperty = DependencyProperty.Register("HorizontalOffset", typeof(double), typeof(ScrollViewer), null);
        public static readonly DependencyProperty VerticalOffsetProperty = DependencyProperty.Register("VerticalOffset", typeof(double), typeof(ScrollViewer), null);

        public ScrollBarVisibility HorizontalScrollBarVisibility { get { return (ScrollBarVisibility)GetValue(HorizontalScrollBarVisibilityProperty); } set { SetValue(HorizontalScrollBarVisibilityProperty, value); } }
        public ScrollBarVisibility VerticalScrollBarVisibility { get { return (ScrollBarVisibility)GetValue(VerticalScrollBarVisibilityProperty); } set { SetValue(VerticalScrollBarVisibilityProperty, value); } }

        public double HorizontalOffset { get { return (double)GetValue(HorizontalOffsetProperty); } }
        public double VerticalOffset { get { return (double)GetValue(VerticalOffsetProperty); } }
        public double ExtentWidth { get; private set; }
        public double ExtentHeight { get; private set; }
        public double ViewportWidth { get; private set; }
        public double ViewportHeight { get; private set; }
        public double ScrollableWidth { get { return Math.Max(0, ExtentWidth - ViewportWidth); } }
        public double ScrollableHeight { get { return Math.Max(0, ExtentHeight - ViewportHeight); } }

        public void ScrollToHorizontalOffset(double offset)
        {
            SetValue(HorizontalOffsetProperty, Math.Max(0, Math.Min(offset, ScrollableWidth)));
            InvalidateArrange();
        }

        public void ScrollToVerticalOffset(double offset)
        {
            SetValue(VerticalOffsetProperty, Math.Max(0, Math.Min(offset, ScrollableHeight)));
            InvalidateArrange();
        }

        internal override bool UsesTemplate { get { return false; } }
        internal override bool ClipsChildren { get { return true; } }
        internal override bool HitsSelf { get { return Background != null; } }

        UIElement Child { get { return VisualChildrenCount > 0 ? GetVisualChild(0) : null; } }

        protected override Size MeasureOverride(Size availableSize)
        {
            var c = Child;
            if (c == null) return new Size();
            bool h = HorizontalScrollBarVisibility != ScrollBarVisibility.Disabled;
            bool v = VerticalScrollBarVisibility != ScrollBarVisibility.Disabled;
            c.Measure(new Size(h ? double.PositiveInfinity : availableSize.Width, v ? double.PositiveInfinity : availableSize.Height));
            return new Size(Math.Min(c.DesiredSize.Width, availableSize.Width), Math.Min(c.DesiredSize.Height, availableSize.Height));
        }

        protected override Size ArrangeOverride(Size finalSize)
        {
            var c = Child;
            ViewportWidth = finalSize.Width;
            ViewportHeight = finalSize.Height;
            if (c == null) return finalSize;
            ExtentWidth = c.DesiredSize.Width;
            ExtentHeight = c.DesiredSize.Height;
            if (HorizontalOffset > ScrollableWidth) SetValue(HorizontalOffsetProperty, ScrollableWidth);
            if (VerticalOffset > ScrollableHeight) SetValue(VerticalOffsetProperty, ScrollableHeight);
            c.Arrange(new Rect(-HorizontalOffset, -VerticalOffset, Math.Max(ExtentWidth, finalSize.Width), Math.Max(ExtentHeight, finalSize.Height)));
            return finalSize;
        }

        protected override void OnManipulationDelta(ManipulationDeltaEventArgs e)
        {
            base.OnManipulationDelta(e);
            var d = e.DeltaManipulation.Translation;
            if ((d.Y != 0 && ScrollableHeight > 0) || (d.X != 0 && ScrollableWidth > 0))
            {
                if (d.Y != 0) ScrollToVerticalOffset(VerticalOffset - d.Y);
                if (d.X != 0) ScrollToHorizontalOffset(HorizontalOffset - d.X);
                UpdateLayout();
                e.Handled = true;
            }
        }
    }
}
