// Stand-in for Microsoft.Phone.Shell.ApplicationBar: icon buttons and menu items below a page.
using System.Collections;

namespace Microsoft.Phone.Shell
{
    public partial class ApplicationBar : IApplicationBar
    {
        readonly ArrayList _buttons = new ArrayList();
        readonly ArrayList _menuItems = new ArrayList();

        public ApplicationBar()
        {
            IsVisible = true;
            IsMenuEnabled = true;
            Opacity = 1.0;
        }

        public bool IsVisible { get; set; }
        public bool IsMenuEnabled { get; set; }
        public double Opacity { get; set; }

        /// <summary>
        /// Accepts any number of buttons, unlike the phone's bar, which throws beyond four.
        /// </summary>
        public IList Buttons
        {
            get { return _buttons; }
        }

        public IList MenuItems
        {
            get { return _menuItems; }
        }
    }
}
