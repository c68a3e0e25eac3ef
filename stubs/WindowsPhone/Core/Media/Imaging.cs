// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: bitmap sources (sizes only, no pixels are decoded).
using System.IO;

namespace System.Windows.Media.Imaging
{
    public abstract partial class BitmapSource : ImageSource
    {
        public int PixelWidth { get; protected set; }
        public int PixelHeight { get; protected set; }
        public void SetSource(Stream streamSource) { }
    }

    public sealed partial class BitmapImage : BitmapSource
    {
        public BitmapImage() { }
        public BitmapImage(Uri uriSource) { }
    }

    public sealed partial class WriteableBitmap : BitmapSource
    {
        public WriteableBitmap(int pixelWidth, int pixelHeight)
        {
            PixelWidth = pixelWidth; PixelHeight = pixelHeight;
            Pixels = new int[pixelWidth * pixelHeight];
        }
        public WriteableBitmap(BitmapSource source) : this(source == null ? 0 : source.PixelWidth, source == null ? 0 : source.PixelHeight) { }
        public WriteableBitmap(UIElement element, Transform transform)
            : this((int)element.RenderSize.Width, (int)element.RenderSize.Height) { }
        public int[] Pixels { get; private set; }
        /// <summary>Stand-in: records that the element was rendered; nothing is drawn.</summary>
        public void Render(UIElement element, Transform transform) { }
        public void Invalidate() { }
    }
}
