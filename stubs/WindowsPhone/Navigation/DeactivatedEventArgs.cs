// Stand-in for Microsoft.Phone.Shell.DeactivatedEventArgs: raised by the host through PhoneApplicationService.
using System;

namespace Microsoft.Phone.Shell
{
    public partial class DeactivatedEventArgs : EventArgs
    {
    }
}
