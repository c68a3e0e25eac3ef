// Stand-in for the Coding4Fun AboutPrompt: Show reports what it was asked to show to the host.
using Microsoft.Phone.Shell;

namespace Coding4Fun.Phone.Controls
{
    public partial class AboutPrompt
    {
        public string Title { get; set; }
        public object Body { get; set; }
        public object Footer { get; set; }
        public string VersionNumber { get; set; }

        public void Show()
        {
            HostReport.Add("AboutPrompt.Show Title=" + Title + " Body=" + Body + " Footer=" + Footer + " Version=" + VersionNumber);
        }
    }
}
