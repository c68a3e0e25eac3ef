// Stand-in for Microsoft.Phone.PictureDecoder: nothing is drawn, so a decoded picture is an empty bitmap.
using System.IO;
using System.Windows.Media.Imaging;

namespace Microsoft.Phone
{
    public static partial class PictureDecoder
    {
        public static WriteableBitmap DecodeJpeg(Stream source)
        {
            return new WriteableBitmap(0, 0);
        }
    }
}
