// Stand-in for Microsoft.Phone.Shell.IdleDetectionMode.
namespace Microsoft.Phone.Shell
{
    public enum IdleDetectionMode
    {
        Enabled,
        Disabled
    }
}
