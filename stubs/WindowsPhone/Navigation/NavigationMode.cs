// Stand-in for Silverlight's System.Windows.Navigation.NavigationMode: how a page was reached.
namespace System.Windows.Navigation
{
    public enum NavigationMode
    {
        New,
        Back,
        Forward,
        Refresh,
        Reset
    }
}
