// Stand-in for Silverlight's default control styles: the Style for DefaultStyleKey in its assembly's Themes/generic.xaml.
using System.Windows.Markup;

namespace System.Windows.Controls
{
    public partial class Control
    {
        partial void FindDefaultStyle(ref Style style)
        {
            var key = DefaultStyleKey as Type;
            if (key != null)
                style = XamlResources.GenericStyle(key);
        }
    }
}
