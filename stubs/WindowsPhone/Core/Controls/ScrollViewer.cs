// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: ScrollViewer (vertical offset, extent, viewport).
namespace System.Windows.Controls
{
    public sealed partial class ScrollViewer : ContentControl
    {
        public static readonly DependencyProperty VerticalOffsetProperty = DependencyProperty.Register("VerticalOffset", typeof(double), typeof(ScrollViewer), null);

        public double VerticalOffset { get { return (double)GetValue(VerticalOffsetProperty); } }
        public double ExtentHeight { get; private set; }
        public double ViewportHeight { get; private set; }
        public double ScrollableHeight { get { return Math.Max(0, ExtentHeight - ViewportHeight); } }

        public void ScrollToVerticalOffset(double offset)
        {
            SetValue(VerticalOffsetProperty, Math.Max(0, Math.Min(offset, ScrollableHeight)));
            InvalidateArrange();
        }

        /// <summary>
        /// No template is applied here, so there are no scroll bars and no presenter part, unlike
        /// Silverlight's ScrollViewer, which builds both from its control template.
        /// </summary>
        internal override bool UsesTemplate { get { return false; } }
        internal override bool ClipsChildren { get { return true; } }
        internal override bool HitsSelf { get { return Background != null; } }

        UIElement Child { get { return VisualChildrenCount > 0 ? GetVisualChild(0) : null; } }

        protected override Size MeasureOverride(Size availableSize)
        {
            var c = Child;
            if (c == null) return new Size();
            c.Measure(new Size(availableSize.Width, double.PositiveInfinity));
            return new Size(Math.Min(c.DesiredSize.Width, availableSize.Width), Math.Min(c.DesiredSize.Height, availableSize.Height));
        }

        protected override Size ArrangeOverride(Size finalSize)
        {
            var c = Child;
            ViewportHeight = finalSize.Height;
            if (c == null) return finalSize;
            ExtentHeight = c.DesiredSize.Height;
            if (VerticalOffset > ScrollableHeight) SetValue(VerticalOffsetProperty, ScrollableHeight);
            c.Arrange(new Rect(0, -VerticalOffset, Math.Max(c.DesiredSize.Width, finalSize.Width), Math.Max(ExtentHeight, finalSize.Height)));
            return finalSize;
        }
    }
}
