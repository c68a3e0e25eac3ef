// Stand-in for Silverlight's System.Windows.Navigation.NavigationService: a page's view of its frame.
using Microsoft.Phone.Controls;

namespace System.Windows.Navigation
{
    public sealed partial class NavigationService
    {
        readonly PhoneApplicationFrame _frame;

        internal NavigationService(PhoneApplicationFrame frame)
        {
            _frame = frame;
        }

        public bool CanGoBack
        {
            get { return _frame.CanGoBack; }
        }

        public Uri CurrentSource
        {
            get { return _frame.CurrentSource; }
        }

        public bool Navigate(Uri source)
        {
            return _frame.Navigate(source);
        }

        public void GoBack()
        {
            _frame.GoBack();
        }

        public event NavigatedEventHandler Navigated
        {
            add { _frame.Navigated += value; }
            remove { _frame.Navigated -= value; }
        }

        public event NavigationFailedEventHandler NavigationFailed
        {
            add { _frame.NavigationFailed += value; }
            remove { _frame.NavigationFailed -= value; }
        }
    }
}
