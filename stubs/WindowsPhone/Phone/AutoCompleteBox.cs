// Stand-in for the phone toolkit's AutoCompleteBox: plain properties and events that nothing raises unless the host does.
using System.Collections;
using System.Windows;
using System.Windows.Controls;

namespace Microsoft.Phone.Controls
{
    public partial class AutoCompleteBox : Control
    {
        public IEnumerable ItemsSource { get; set; }
        public string Text { get; set; }
        public object SelectedItem { get; set; }
        public AutoCompleteFilterMode FilterMode { get; set; }
        public int MinimumPrefixLength { get; set; }

        public event RoutedPropertyChangedEventHandler<bool> DropDownClosed;
        public event SelectionChangedEventHandler SelectionChanged;
    }
}
