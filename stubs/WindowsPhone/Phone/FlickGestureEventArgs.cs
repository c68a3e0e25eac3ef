// Stand-in for the phone toolkit's FlickGestureEventArgs.
namespace Microsoft.Phone.Controls
{
    public partial class FlickGestureEventArgs : GestureEventArgs
    {
    }
}
