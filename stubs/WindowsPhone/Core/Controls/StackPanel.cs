// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: StackPanel, Canvas, Orientation.
namespace System.Windows.Controls
{
    public enum Orientation { Vertical, Horizontal }

    public partial class StackPanel : Panel
    {
        public static readonly DependencyProperty OrientationProperty = DependencyProperty.Register("Orientation", typeof(Orientation), typeof(StackPanel), new PropertyMetadata(Orientation.Vertical));
        public Orientation Orientation { get { return (Orientation)GetValue(OrientationProperty); } set { SetValue(OrientationProperty, value); } }

        protected override Size MeasureOverride(Size availableSize)
        {
            bool h = Orientation == Orientation.Horizontal;
            var child = h ? new Size(double.PositiveInfinity, availableSize.Height) : new Size(availableSize.Width, double.PositiveInfinity);
            double along = 0, across = 0;
            foreach (var c in Children)
            {
                c.Measure(child);
                along += h ? c.DesiredSize.Width : c.DesiredSize.Height;
                across = Math.Max(across, h ? c.DesiredSize.Height : c.DesiredSize.Width);
            }
            return h ? new Size(along, across) : new Size(across, along);
        }

        protected override Size ArrangeOverride(Size finalSize)
        {
            bool h = Orientation == Orientation.Horizontal;
            double pos = 0;
            foreach (var c in Children)
            {
                if (h) { c.Arrange(new Rect(pos, 0, c.DesiredSize.Width, finalSize.Height)); pos += c.DesiredSize.Width; }
                else { c.Arrange(new Rect(0, pos, finalSize.Width, c.DesiredSize.Height)); pos += c.DesiredSize.Height; }
            }
            return finalSize;
        }
    }

    public partial class Canvas : Panel
    {
        protected override Size MeasureOverride(Size availableSize)
        {
            foreach (var c in Children) c.Measure(new Size(double.PositiveInfinity, double.PositiveInfinity));
            return new Size();
        }

        protected override Size ArrangeOverride(Size finalSize)
        {
            // Each child sits at 0,0 here because Canvas.Left and Canvas.Top are not read, unlike
            // Silverlight, where those attached properties position each child.
            foreach (var c in Children) c.Arrange(new Rect(0, 0, c.DesiredSize.Width, c.DesiredSize.Height));
            return finalSize;
        }
    }
}
