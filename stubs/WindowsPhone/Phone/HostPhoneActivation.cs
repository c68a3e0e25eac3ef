// Stand-in specific (no phone counterpart): the phone sending the app to the background and bringing it back
// to the foreground, for the host and tests (a part of the host's HostPhone and of PhoneApplicationService).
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

        /// <summary>Raises PhoneApplicationService.Deactivated, when the app has the service.</summary>
        public static void Deactivate()
        {
            if (PhoneApplicationService.Current != null)
                PhoneApplicationService.Current.OnDeactivated();
        }
    }

    public partial class PhoneApplicationService
    {
        internal void OnActivated()
        {
            if (Activated != null)
                Activated(this, new ActivatedEventArgs());
        }

        internal void OnDeactivated()
        {
            if (Deactivated != null)
                Deactivated(this, new DeactivatedEventArgs());
        }
    }
}
