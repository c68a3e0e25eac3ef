// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Application base.
using System.Collections.Generic;

namespace System.Windows
{
    public partial class Application
    {
        public Application()
        {
            Current = this;
            Resources = new ResourceDictionary();
            ApplicationLifetimeObjects = new List<object>();
            Host = new SilverlightHost();
        }

        public static Application Current { get; private set; }

        public ResourceDictionary Resources { get; set; }
        public UIElement RootVisual { get; set; }
        public IList<object> ApplicationLifetimeObjects { get; private set; }
        public SilverlightHost Host { get; private set; }

        public event EventHandler<ApplicationUnhandledExceptionEventArgs> UnhandledException;

        /// <summary>Stand-in: the host reports an exception that escaped the app; true when a handler marked it handled.</summary>
        public bool RaiseUnhandledException(Exception ex)
        {
            var h = UnhandledException;
            if (h == null) return false;
            var e = new ApplicationUnhandledExceptionEventArgs(ex, false);
            h(this, e);
            return e.Handled;
        }

        public static void LoadComponent(object component, Uri resourceLocator)
        {
            // Without a LoadComponentCore body this does nothing; Silverlight loads the XAML at
            // resourceLocator into component.
            LoadComponentCore(component, resourceLocator);
        }

        static partial void LoadComponentCore(object component, Uri resourceLocator);
    }

    public partial class SilverlightHost
    {
        public SilverlightHost() { Settings = new Settings(); Content = new Content(); }
        public Settings Settings { get; private set; }
        public Content Content { get; private set; }
    }

    public partial class Settings
    {
        /// <summary>
        /// Stored only in this stub; Silverlight shows the counter or overlays when these are set.
        /// </summary>
        public bool EnableFrameRateCounter { get; set; }
        public bool EnableRedrawRegions { get; set; }
        public bool EnableCacheVisualization { get; set; }
    }

    public partial class Content
    {
        public double ActualWidth { get { return 480; } }
        public double ActualHeight { get { return 800; } }
        public double ScaleFactor { get { return 100; } }
    }
}
