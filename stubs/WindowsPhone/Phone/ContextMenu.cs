// Stand-in for the phone toolkit's ContextMenu (Microsoft.Phone.Controls): a list of menu items.
using System.Windows.Controls;

namespace Microsoft.Phone.Controls
{
    public partial class ContextMenu : ItemsControl
    {
    }
}
