// Stand-in for Microsoft.Phone.Controls.PivotItemEventArgs: the pivot item an event is about.
using System;

namespace Microsoft.Phone.Controls
{
    public partial class PivotItemEventArgs : EventArgs
    {
        internal PivotItemEventArgs(PivotItem item) { Item = item; }

        public PivotItem Item { get; private set; }
    }
}
