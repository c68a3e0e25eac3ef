// Stand-in specific (no phone counterpart): what the phone does to an app, for the host program and tests.
using System;
using System.IO;
using System.Reflection;
using System.Windows;
using System.Xml.Linq;
using Microsoft.Phone.Controls;

namespace Microsoft.Phone.Shell
{
    public static partial class HostPhone
    {
        /// <summary>The frame the app created last, which the phone navigates.</summary>
        public static PhoneApplicationFrame Frame
        {
            get { return PhoneApplicationFrame.Current; }
        }

        /// <summary>The page the frame shows, or null.</summary>
        public static PhoneApplicationPage Page
        {
            get { return Frame == null ? null : Frame.CurrentPage; }
        }

        /// <summary>The start page of the app's embedded WMAppManifest.xml (its DefaultTask), or null.</summary>
        public static Uri StartPage(Assembly app)
        {
            foreach (string name in app.GetManifestResourceNames())
            {
                if (!name.EndsWith("WMAppManifest.xml", StringComparison.OrdinalIgnoreCase))
                    continue;
                using (Stream stream = app.GetManifestResourceStream(name))
                {
                    foreach (XElement task in XDocument.Load(stream).Descendants())
                    {
                        if (task.Name.LocalName == "DefaultTask" && task.Attribute("NavigationPage") != null)
                            return new Uri("/" + task.Attribute("NavigationPage").Value.TrimStart('/'), UriKind.Relative);
                    }
                }
            }
            return null;
        }

        /// <summary>Raises PhoneApplicationService.Launching, when the app has the service.</summary>
        public static void Launch()
        {
            if (PhoneApplicationService.Current != null)
                PhoneApplicationService.Current.OnLaunching();
        }

        /// <summary>Raises PhoneApplicationService.Closing, when the app has the service.</summary>
        public static void Close()
        {
            if (PhoneApplicationService.Current != null)
                PhoneApplicationService.Current.OnClosing();
        }

        /// <summary>The back key: the page may cancel it, else the frame goes back. False when the app
        /// has no page to go back to and so closes (Closing is raised).</summary>
        public static bool Back()
        {
            if (Frame != null && Frame.BackKey())
                return true;
            Close();
            return false;
        }

        /// <summary>Taps the application bar's icon button at index (0-based); false when there is none.</summary>
        public static bool TapAppBarButton(int index)
        {
            return Tap(Page == null || Page.ApplicationBar == null ? null : Page.ApplicationBar.Buttons, index);
        }

        /// <summary>Taps the application bar's menu item at index (0-based); false when there is none.</summary>
        public static bool TapAppBarMenuItem(int index)
        {
            return Tap(Page == null || Page.ApplicationBar == null ? null : Page.ApplicationBar.MenuItems, index);
        }

        static bool Tap(System.Collections.IList items, int index)
        {
            if (items == null || index < 0 || index >= items.Count)
                return false;
            var item = items[index] as ApplicationBarMenuItem;
            if (item == null)
                return false;
            item.PerformClick();
            return true;
        }
    }
}
