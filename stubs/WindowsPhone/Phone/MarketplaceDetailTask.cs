// Stand-in for Microsoft.Phone.Tasks.MarketplaceDetailTask: Show reports what it was asked to show to the host.
using Microsoft.Phone.Shell;

namespace Microsoft.Phone.Tasks
{
    public sealed partial class MarketplaceDetailTask
    {
        public MarketplaceContentType ContentType { get; set; }
        public string ContentIdentifier { get; set; }

        public void Show()
        {
            HostReport.Add("MarketplaceDetailTask.Show ContentType=" + ContentType + " ContentIdentifier=" + ContentIdentifier);
        }
    }
}
