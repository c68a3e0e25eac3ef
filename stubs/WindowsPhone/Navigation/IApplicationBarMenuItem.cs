// Stand-in for Microsoft.Phone.Shell.IApplicationBarMenuItem.
using System;

namespace Microsoft.Phone.Shell
{
    public interface IApplicationBarMenuItem
    {
        string Text { get; set; }
        bool IsEnabled { get; set; }
        event EventHandler Click;
    }
}
