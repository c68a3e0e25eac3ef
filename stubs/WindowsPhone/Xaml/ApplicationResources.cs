// Stand-in for the Silverlight Application's resource loading: LoadComponent's body.
using System.Windows.Markup;

namespace System.Windows
{
    public partial class Application
    {
        // Fills component from the XAML embedded at resourceLocator ("/Assembly;component/Page.xaml").
        static partial void LoadComponentCore(object component, Uri resourceLocator)
        {
            string xaml = XamlResources.ReadText(resourceLocator, component.GetType().Assembly);
            if (xaml == null)
                throw new InvalidOperationException("No XAML resource is embedded at '" + resourceLocator + "'.");
            XamlLoader.Load(xaml, component, component.GetType().Assembly, resourceLocator.OriginalString);
            // the phone puts its theme resources beside the application's own ones
            var application = component as Application;
            if (application != null)
            {
                foreach (var entry in PhoneTheme.Resources)
                {
                    if (!application.Resources.Contains(entry.Key))
                        application.Resources.Add(entry.Key, entry.Value);
                }
            }
        }
    }
}
