// Stand-in for Microsoft.Phone.Controls.SupportedPageOrientation: the orientations a page accepts.
namespace Microsoft.Phone.Controls
{
    public enum SupportedPageOrientation
    {
        Portrait = 1,
        Landscape = 2,
        PortraitOrLandscape = 3
    }
}
