// Stand-in for the phone toolkit's ToggleSwitch (Microsoft.Phone.Controls): a plain checked state.
using System.Windows.Controls;

namespace Microsoft.Phone.Controls
{
    public partial class ToggleSwitch : ContentControl
    {
        public bool? IsChecked { get; set; }
    }
}
