// Stand-in for Microsoft.Phone.Shell.LaunchingEventArgs: raised by the host through PhoneApplicationService.
using System;

namespace Microsoft.Phone.Shell
{
    public partial class LaunchingEventArgs : EventArgs
    {
    }
}
