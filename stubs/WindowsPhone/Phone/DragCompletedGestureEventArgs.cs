// Stand-in for the phone toolkit's DragCompletedGestureEventArgs: the drag's direction.
using System.Windows.Controls;

namespace Microsoft.Phone.Controls
{
    public partial class DragCompletedGestureEventArgs : GestureEventArgs
    {
        public Orientation Direction { get; set; }
    }
}
