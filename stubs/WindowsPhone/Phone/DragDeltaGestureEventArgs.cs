// Stand-in for the phone toolkit's DragDeltaGestureEventArgs.
namespace Microsoft.Phone.Controls
{
    public partial class DragDeltaGestureEventArgs : GestureEventArgs
    {
    }
}
