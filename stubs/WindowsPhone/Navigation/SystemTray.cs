// Stand-in for Microsoft.Phone.Shell.SystemTray: the phone's status bar, set visible per page.
using System;
using System.Windows;
using Microsoft.Phone.Controls;

namespace Microsoft.Phone.Shell
{
    public partial class SystemTray : DependencyObject
    {
        public static readonly DependencyProperty IsVisibleProperty =
            DependencyProperty.RegisterAttached("IsVisible", typeof(bool), typeof(SystemTray), new PropertyMetadata(true));

        // the tray of the page the frame shows
        public static bool IsVisible
        {
            get { return GetIsVisible(CurrentPage()); }
            set { SetIsVisible(CurrentPage(), value); }
        }

        static PhoneApplicationPage CurrentPage()
        {
            PhoneApplicationFrame frame = PhoneApplicationFrame.Current;
            if (frame == null || frame.CurrentPage == null)
                throw new InvalidOperationException("No page is shown.");
            return frame.CurrentPage;
        }

        public static bool GetIsVisible(DependencyObject element)
        {
            return (bool)element.GetValue(IsVisibleProperty);
        }

        public static void SetIsVisible(DependencyObject element, bool isVisible)
        {
            element.SetValue(IsVisibleProperty, isVisible);
        }
    }
}
