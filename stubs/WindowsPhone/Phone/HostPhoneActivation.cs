// Stand-in specific (no phone counterpart): the phone bringing the app back to the foreground, for tests
// (a part of the host's HostPhone and of PhoneApplicationService).
namespace Microsoft.Phone.Shell
{
    public static partial class HostPhone
    {
        /// <summary>Raises PhoneApplicationService.Activated, when the app has the service.</summary>
        public static void Activate()
        {
            if (PhoneApplicationService.Current != null)
                PhoneApplicationService.Current.OnActivated();
        }
    }

    public partial class PhoneApplicationService
    {
        internal void OnActivated()
        {
            if (Activated != null)
                Activated(this, new ActivatedEventArgs());
        }
    }
}
