// Stand-in for the phone toolkit's GestureListener: the gesture events the pages wire, raised by nothing unless the host does.
using System;

namespace Microsoft.Phone.Controls
{
    public partial class GestureListener
    {
        public event EventHandler<GestureEventArgs> Tap;
        public event EventHandler<FlickGestureEventArgs> Flick;
        public event EventHandler<DragDeltaGestureEventArgs> DragDelta;
        public event EventHandler<DragCompletedGestureEventArgs> DragCompleted;
        public event EventHandler<PinchGestureEventArgs> PinchDelta;
        public event EventHandler<PinchGestureEventArgs> PinchCompleted;
    }
}
