// Stand-in for the phone toolkit's PinchGestureEventArgs: the pinch's distance ratio.
namespace Microsoft.Phone.Controls
{
    public partial class PinchGestureEventArgs : GestureEventArgs
    {
        public double DistanceRatio { get; set; }
    }
}
