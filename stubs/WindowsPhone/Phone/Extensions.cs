// Stand-in for the phone's WriteableBitmap extensions (System.Windows.Media.Imaging.Extensions): nothing is drawn,
// so SaveJpeg writes no bytes.
using System.IO;

namespace System.Windows.Media.Imaging
{
    public static partial class Extensions
    {
        public static void SaveJpeg(this WriteableBitmap bitmap, Stream targetStream, int targetWidth, int targetHeight, int orientation, int quality)
        {
        }
    }
}
