// Stand-in for Microsoft.Phone.Shell.ApplicationBarIconButton: an icon button of the application bar.
using System;

namespace Microsoft.Phone.Shell
{
    public partial class ApplicationBarIconButton : ApplicationBarMenuItem
    {
        public ApplicationBarIconButton()
        {
        }

        public ApplicationBarIconButton(Uri iconUri)
        {
            IconUri = iconUri;
        }

        public Uri IconUri { get; set; }
    }
}
