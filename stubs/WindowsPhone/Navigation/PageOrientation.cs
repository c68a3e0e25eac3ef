// Stand-in for Microsoft.Phone.Controls.PageOrientation: the orientation a page is shown in.
namespace Microsoft.Phone.Controls
{
    [System.Flags]
    public enum PageOrientation
    {
        None = 0,
        Portrait = 1,
        Landscape = 2,
        PortraitUp = 5,
        PortraitDown = 9,
        LandscapeLeft = 18,
        LandscapeRight = 34
    }
}
