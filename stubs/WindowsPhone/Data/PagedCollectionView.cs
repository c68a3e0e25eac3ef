// Stand-in for Silverlight's System.Windows.Data.PagedCollectionView: a view that really sorts, groups, edits and follows its source.
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Globalization;

namespace System.Windows.Data
{
    /// <summary>A sorted, grouped and editable view over any collection.</summary>
    public sealed partial class PagedCollectionView : ICollectionView, IEditableCollectionView
    {
        IEnumerable _source;
        List<object> _view = new List<object>();
        SortDescriptionCollection _sorts = new SortDescriptionCollection();
        ObservableCollection<GroupDescription> _groupDescs = new ObservableCollection<GroupDescription>();
        ObservableCollection<object> _groups = new ObservableCollection<object>();
        ReadOnlyObservableCollection<object> _roGroups;

        /// <summary>Creates a view over the source, following its collection changes.</summary>
        public PagedCollectionView(IEnumerable source)
        {
            if (source == null) throw new ArgumentNullException("source");
            _source = source;
            _roGroups = new ReadOnlyObservableCollection<object>(_groups);
            var ncc = source as INotifyCollectionChanged;
            if (ncc != null) ncc.CollectionChanged += Source_CollectionChanged;
            _sorts.CollectionChanged += (s, e) => Refresh();
            _groupDescs.CollectionChanged += (s, e) => Refresh();
            Build();
        }

        /// <summary>Raised when the view's items change.</summary>
        public event NotifyCollectionChangedEventHandler CollectionChanged;

        /// <summary>The collection the view wraps.</summary>
        public IEnumerable SourceCollection { get { return _source; } }
        /// <summary>How the items are sorted; a change re-sorts the view.</summary>
        public SortDescriptionCollection SortDescriptions { get { return _sorts; } }
        /// <summary>How the items are grouped; a change re-groups the view.</summary>
        public ObservableCollection<GroupDescription> GroupDescriptions { get { return _groupDescs; } }
        /// <summary>The top-level groups, or null when there are no group descriptions.</summary>
        public ReadOnlyObservableCollection<object> Groups { get { return _groupDescs.Count > 0 ? _roGroups : null; } }

        /// <summary>Enumerates the items in view order (group by group when grouped).</summary>
        public IEnumerator GetEnumerator()
        {
            return _view.GetEnumerator();
        }

        /// <summary>Rebuilds the view from the source and raises a Reset.</summary>
        public void Refresh()
        {
            Build();
            Raise(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
        }

        #region editing

        /// <summary>The item being edited, or null.</summary>
        public object CurrentEditItem { get; private set; }
        /// <summary>Whether an item is being edited.</summary>
        public bool IsEditingItem { get { return CurrentEditItem != null; } }
        /// <summary>True when the item being edited can undo its changes (it is an IEditableObject).</summary>
        public bool CanCancelEdit { get { return CurrentEditItem is IEditableObject; } }

        /// <summary>Commits any edit in progress, then begins editing the item.</summary>
        public void EditItem(object item)
        {
            if (IsEditingItem) CommitEdit();
            CurrentEditItem = item;
            var eo = item as IEditableObject;
            if (eo != null) eo.BeginEdit();
        }
        /// <summary>Ends the edit and keeps the changes; the item moves to its sorted place.</summary>
        public void CommitEdit()
        {
            var eo = CurrentEditItem as IEditableObject;
            CurrentEditItem = null;
            if (eo != null) eo.EndEdit();
            if (_sorts.Count > 0 || _groupDescs.Count > 0) Refresh();
        }
        /// <summary>Ends the edit and undoes the changes.</summary>
        public void CancelEdit()
        {
            var eo = CurrentEditItem as IEditableObject;
            if (eo == null) throw new InvalidOperationException("The item being edited cannot cancel its changes.");
            CurrentEditItem = null;
            eo.CancelEdit();
        }
        #endregion

        #region implementation

        void Source_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // unsorted, ungrouped views keep the source's order, so a single add or remove can be passed on as is
            Build();
            bool plain = _sorts.Count == 0 && _groupDescs.Count == 0;
            if (plain && e.Action == NotifyCollectionChangedAction.Add && e.NewItems.Count == 1 && e.NewStartingIndex > -1)
                Raise(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, e.NewItems[0], e.NewStartingIndex));
            else if (plain && e.Action == NotifyCollectionChangedAction.Remove && e.OldItems.Count == 1 && e.OldStartingIndex > -1)
                Raise(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, e.OldItems[0], e.OldStartingIndex));
            else
                Raise(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
        }

        void Raise(NotifyCollectionChangedEventArgs e)
        {
            if (CollectionChanged != null) CollectionChanged(this, e);
        }

        // sort the source items (stably), then group them level by level in order of first appearance
        void Build()
        {
            var items = new List<object>();
            foreach (var item in _source) items.Add(item);
            if (_sorts.Count > 0)
            {
                var keyed = new List<KeyValuePair<int, object>>();
                for (int i = 0; i < items.Count; i++) keyed.Add(new KeyValuePair<int, object>(i, items[i]));
                keyed.Sort((a, b) =>
                {
                    foreach (var sd in _sorts)
                    {
                        int cmp = Comparer.Default.Compare(GetValue(a.Value, sd.PropertyName), GetValue(b.Value, sd.PropertyName));
                        if (cmp != 0) return sd.Direction == ListSortDirection.Ascending ? cmp : -cmp;
                    }
                    return a.Key.CompareTo(b.Key);
                });
                items.Clear();
                foreach (var kv in keyed) items.Add(kv.Value);
            }

            _groups.Clear();
            _view.Clear();
            if (_groupDescs.Count == 0)
            {
                _view.AddRange(items);
                return;
            }
            foreach (var g in MakeGroups(items, 0)) _groups.Add(g);
            foreach (CollectionViewGroup g in _groups) AddLeaves(g);
        }

        List<CollectionViewGroup> MakeGroups(List<object> items, int level)
        {
            var desc = _groupDescs[level];
            bool bottom = level == _groupDescs.Count - 1;
            var groups = new List<CollectionViewGroup>();
            var members = new List<List<object>>();
            foreach (var item in items)
            {
                var name = desc.GroupNameFromItem(item, level, CultureInfo.CurrentCulture);
                int i = groups.FindIndex(g => Equals(g.Name, name));
                if (i < 0)
                {
                    groups.Add(new CollectionViewGroup(name, bottom));
                    members.Add(new List<object>());
                    i = groups.Count - 1;
                }
                members[i].Add(item);
            }
            for (int i = 0; i < groups.Count; i++)
            {
                groups[i].ItemCount = members[i].Count;
                if (bottom)
                    foreach (var item in members[i]) groups[i].ProtectedItems.Add(item);
                else
                    foreach (var sub in MakeGroups(members[i], level + 1)) groups[i].ProtectedItems.Add(sub);
            }
            return groups;
        }

        void AddLeaves(CollectionViewGroup g)
        {
            foreach (var o in g.Items)
            {
                if (g.IsBottomLevel) _view.Add(o);
                else AddLeaves((CollectionViewGroup)o);
            }
        }

        static object GetValue(object item, string path)
        {
            if (item == null || string.IsNullOrEmpty(path)) return item;
            var pi = item.GetType().GetProperty(path);
            return pi != null ? pi.GetValue(item, null) : null;
        }
        #endregion
    }
}
