// Stand-in for Microsoft.Phone.Shell.ApplicationBarMenuItem: an entry of the application bar's menu.
using System;

namespace Microsoft.Phone.Shell
{
    public partial class ApplicationBarMenuItem : IApplicationBarMenuItem
    {
        public ApplicationBarMenuItem()
        {
            IsEnabled = true;
        }

        public ApplicationBarMenuItem(string text) : this()
        {
            Text = text;
        }

        public string Text { get; set; }
        public bool IsEnabled { get; set; }
        public event EventHandler Click;

        // the host's tap on the item
        internal void PerformClick()
        {
            if (IsEnabled && Click != null)
                Click(this, EventArgs.Empty);
        }
    }
}
