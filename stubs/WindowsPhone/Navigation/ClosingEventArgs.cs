// Stand-in for Microsoft.Phone.Shell.ClosingEventArgs: raised by the host through PhoneApplicationService.
using System;

namespace Microsoft.Phone.Shell
{
    public partial class ClosingEventArgs : EventArgs
    {
    }
}
