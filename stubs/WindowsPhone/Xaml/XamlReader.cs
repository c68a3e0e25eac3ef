// Stand-in for Silverlight's System.Windows.Markup.XamlReader: builds an object tree from XAML text.
namespace System.Windows.Markup
{
    public static partial class XamlReader
    {
        public static object Load(string xaml)
        {
            return XamlLoader.Load(xaml, null, null, "XamlReader.Load");
        }
    }
}
