// Stand-in for Microsoft.Phone.Tasks.BingMapsTask: Show reports what it was asked to show to the host.
using Microsoft.Phone.Shell;

namespace Microsoft.Phone.Tasks
{
    public sealed partial class BingMapsTask
    {
        public string SearchTerm { get; set; }
        public double ZoomLevel { get; set; }

        public void Show()
        {
            HostReport.Add("BingMapsTask.Show SearchTerm=" + SearchTerm + " ZoomLevel=" + ZoomLevel);
        }
    }
}
