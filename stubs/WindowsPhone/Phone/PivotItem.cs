// Stand-in for Microsoft.Phone.Controls.PivotItem: one page of a Pivot, with its header.
using System.Windows.Controls;

namespace Microsoft.Phone.Controls
{
    public partial class PivotItem : ContentControl
    {
        public object Header { get; set; }
    }
}
