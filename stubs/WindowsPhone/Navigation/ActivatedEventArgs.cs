// Stand-in for Microsoft.Phone.Shell.ActivatedEventArgs: raised by the host through PhoneApplicationService.
using System;

namespace Microsoft.Phone.Shell
{
    public partial class ActivatedEventArgs : EventArgs
    {
    }
}
