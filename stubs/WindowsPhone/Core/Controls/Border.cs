// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Border.
using System.Windows.Media;

namespace System.Windows.Controls
{
    public sealed partial class Border : FrameworkElement
    {
        public static readonly DependencyProperty BackgroundProperty = DependencyProperty.Register("Background", typeof(Brush), typeof(Border), null);
        public static readonly DependencyProperty BorderBrushProperty = DependencyProperty.Register("BorderBrush", typeof(Brush), typeof(Border), null);
        public static readonly DependencyProperty BorderThicknessProperty = DependencyProperty.Register("BorderThickness", typeof(Thickness), typeof(Border), null);
        public static readonly DependencyProperty PaddingProperty = DependencyProperty.Register("Padding", typeof(Thickness), typeof(Border), null);
        public static readonly DependencyProperty CornerRadiusProperty = DependencyProperty.Register("CornerRadius", typeof(CornerRadius), typeof(Border), null);
        public static readonly DependencyProperty ChildProperty = DependencyProperty.Register("Child", typeof(UIElement), typeof(Border), new PropertyMetadata((d, e) =>
        {
            var b = (Border)d;
            b.RemoveLogicalChild(e.OldValue as UIElement);
            b.AddLogicalChild(e.NewValue as UIElement);
        }));

        static Border() { BackgroundProperty.AffectsMeasure = false; BorderBrushProperty.AffectsMeasure = false; }

        public Brush Background { get { return (Brush)GetValue(BackgroundProperty); } set { SetValue(BackgroundProperty, value); } }
        public Brush BorderBrush { get { return (Brush)GetValue(BorderBrushProperty); } set { SetValue(BorderBrushProperty, value); } }
        public Thickness BorderThickness { get { return (Thickness)GetValue(BorderThicknessProperty); } set { SetValue(BorderThicknessProperty, value); } }
        public Thickness Padding { get { return (Thickness)GetValue(PaddingProperty); } set { SetValue(PaddingProperty, value); } }
        public CornerRadius CornerRadius { get { return (CornerRadius)GetValue(CornerRadiusProperty); } set { SetValue(CornerRadiusProperty, value); } }
        public UIElement Child { get { return (UIElement)GetValue(ChildProperty); } set { SetValue(ChildProperty, value); } }

        internal override bool HitsSelf { get { return Background != null || BorderBrush != null; } }

        internal static Thickness Add(Thickness a, Thickness b) { return new Thickness(a.Left + b.Left, a.Top + b.Top, a.Right + b.Right, a.Bottom + b.Bottom); }

        /// <summary>Measures child inside the given insets (border + padding); used by Border and the controls.</summary>
        internal static Size MeasureInset(UIElement child, Size available, Thickness t)
        {
            double hw = t.Left + t.Right, hh = t.Top + t.Bottom;
            if (child == null) return new Size(hw, hh);
            child.Measure(new Size(Math.Max(0, available.Width - hw), Math.Max(0, available.Height - hh)));
            return new Size(child.DesiredSize.Width + hw, child.DesiredSize.Height + hh);
        }

        internal static void ArrangeInset(UIElement child, Size final, Thickness t)
        {
            if (child != null)
                child.Arrange(new Rect(t.Left, t.Top, Math.Max(0, final.Width - t.Left - t.Right), Math.Max(0, final.Height - t.Top - t.Bottom)));
        }

        protected override Size MeasureOverride(Size availableSize) { return MeasureInset(Child, availableSize, Add(BorderThickness, Padding)); }

        protected override Size ArrangeOverride(Size finalSize)
        {
            ArrangeInset(Child, finalSize, Add(BorderThickness, Padding));
            return finalSize;
        }
    }
}
