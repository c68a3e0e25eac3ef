// Stand-in for the phone toolkit's MenuItem (Microsoft.Phone.Controls): one entry of a ContextMenu, with its header.
using System.Windows.Controls;

namespace Microsoft.Phone.Controls
{
    public partial class MenuItem : ItemsControl
    {
        public object Header { get; set; }
    }
}
