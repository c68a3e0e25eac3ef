// Stand-in for Silverlight's System.Windows.Data.CollectionViewGroup: one group of a collection view.
using System.Collections.ObjectModel;

namespace System.Windows.Data
{
    /// <summary>A group of items (or of sub-groups) in a collection view.</summary>
    public partial class CollectionViewGroup
    {
        internal readonly ObservableCollection<object> ProtectedItems = new ObservableCollection<object>();
        ReadOnlyObservableCollection<object> _items;

        internal CollectionViewGroup(object name, bool isBottomLevel)
        {
            Name = name;
            IsBottomLevel = isBottomLevel;
            _items = new ReadOnlyObservableCollection<object>(ProtectedItems);
        }

        /// <summary>The group's name: the value its items share.</summary>
        public object Name { get; private set; }
        /// <summary>True when the group holds items rather than sub-groups.</summary>
        public bool IsBottomLevel { get; private set; }
        /// <summary>The items, or the sub-groups, of the group.</summary>
        public ReadOnlyObservableCollection<object> Items { get { return _items; } }
        /// <summary>The number of data items in the group and its sub-groups.</summary>
        public int ItemCount { get; internal set; }
    }
}
