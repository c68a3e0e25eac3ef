using System;
using System.Windows;
using Microsoft.Phone.Controls;

namespace C1.Example
{
    /// <summary>
    /// The example application: one frame that shows <see cref="MainPage"/>.
    /// </summary>
    public partial class App : Application
    {
        /// <summary>
        /// Loads App.xaml and creates the frame the phone navigates to the start page.
        /// </summary>
        public App()
        {
            LoadComponent(this, new Uri("/C1.Example;component/App.xaml", UriKind.Relative));
            RootFrame = new PhoneApplicationFrame();
            RootVisual = RootFrame;
        }

        /// <summary>
        /// Gets the frame that shows the application's page.
        /// </summary>
        public PhoneApplicationFrame RootFrame { get; private set; }
    }
}
