// Stand-in for Microsoft.Phone.Tasks.EmailComposeTask: Show reports what it was asked to show to the host.
using Microsoft.Phone.Shell;

namespace Microsoft.Phone.Tasks
{
    public sealed partial class EmailComposeTask
    {
        public string To { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }

        public void Show()
        {
            HostReport.Add("EmailComposeTask.Show To=" + To + " Subject=" + Subject + " Body=" + Body);
        }
    }
}
