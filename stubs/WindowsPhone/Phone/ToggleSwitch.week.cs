// Stand-in for the phone toolkit's ToggleSwitch (Microsoft.Phone.Controls): the header and Click event the settings page uses.
using System;
using System.Windows;

namespace Microsoft.Phone.Controls
{
    public partial class ToggleSwitch
    {
        public object Header { get; set; }

        public event EventHandler<RoutedEventArgs> Click;
    }
}
