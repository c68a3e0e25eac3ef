// Stand-in for the phone toolkit's GestureEventArgs (Microsoft.Phone.Controls), the base of its gesture arguments.
using System;

namespace Microsoft.Phone.Controls
{
    public partial class GestureEventArgs : EventArgs
    {
    }
}
