// Stand-in for Microsoft.Phone.Controls.Pivot: its items, the selected index and LoadingPivotItem.
using System;
using System.Windows.Controls;

namespace Microsoft.Phone.Controls
{
    public partial class Pivot : ItemsControl
    {
        int _selectedIndex = -1;

        /// <summary>Selecting another item raises LoadingPivotItem for it, as the item is about to load.</summary>
        public int SelectedIndex
        {
            get { return _selectedIndex; }
            set
            {
                if (value == _selectedIndex) return;
                _selectedIndex = value;
                var item = value >= 0 && value < Items.Count ? Items[value] as PivotItem : null;
                var h = LoadingPivotItem;
                if (item != null && h != null) h(this, new PivotItemEventArgs(item));
            }
        }

        public event EventHandler<PivotItemEventArgs> LoadingPivotItem;
    }
}
