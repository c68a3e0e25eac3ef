// Stand-in for Silverlight's System.ComponentModel.ICollectionView: the members the grid library calls.
using System.Collections;
using System.Collections.ObjectModel;
using System.Collections.Specialized;

namespace System.ComponentModel
{
    /// <summary>A sorted and grouped view over a collection.</summary>
    public interface ICollectionView : IEnumerable, INotifyCollectionChanged
    {
        /// <summary>The collection the view wraps.</summary>
        IEnumerable SourceCollection { get; }
        /// <summary>How the items are sorted.</summary>
        SortDescriptionCollection SortDescriptions { get; }
        /// <summary>How the items are grouped, one description per level.</summary>
        ObservableCollection<GroupDescription> GroupDescriptions { get; }
        /// <summary>The top-level groups, or null when the view does not group.</summary>
        ReadOnlyObservableCollection<object> Groups { get; }
    }
}
