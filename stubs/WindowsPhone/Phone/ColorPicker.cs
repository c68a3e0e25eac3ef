// Stand-in for the Coding4Fun ColorPicker: its ColorChanged event, raised by nothing unless the host does.
using System.Windows.Controls;
using System.Windows.Media;

namespace Coding4Fun.Phone.Controls
{
    public delegate void ColorChangedEventHandler(object sender, Color color);

    public partial class ColorPicker : Control
    {
        public event ColorChangedEventHandler ColorChanged;
    }
}
