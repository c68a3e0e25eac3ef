// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Image (size from Width/Height or the bitmap's pixels).
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace System.Windows.Controls
{
    public sealed partial class Image : FrameworkElement
    {
        public static readonly DependencyProperty SourceProperty = DependencyProperty.Register("Source", typeof(ImageSource), typeof(Image), null);
        public static readonly DependencyProperty StretchProperty = DependencyProperty.Register("Stretch", typeof(Stretch), typeof(Image), new PropertyMetadata(Stretch.Uniform));

        public ImageSource Source { get { return (ImageSource)GetValue(SourceProperty); } set { SetValue(SourceProperty, value); } }
        public Stretch Stretch { get { return (Stretch)GetValue(StretchProperty); } set { SetValue(StretchProperty, value); } }

        protected override Size MeasureOverride(Size availableSize)
        {
            var b = Source as BitmapSource;
            // Stretch is ignored and each side is capped on its own, so a 200x100 bitmap in
            // 100x100 gives 100x100. Silverlight's default Uniform gives 100x50.
            return b == null ? new Size() : new Size(Math.Min(b.PixelWidth, availableSize.Width), Math.Min(b.PixelHeight, availableSize.Height));
        }
    }
}
