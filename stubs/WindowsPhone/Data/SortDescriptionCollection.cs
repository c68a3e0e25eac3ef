// Stand-in for Silverlight's System.ComponentModel.SortDescriptionCollection: a list that reports its changes.
using System.Collections.ObjectModel;
using System.Collections.Specialized;

namespace System.ComponentModel
{
    /// <summary>The sort descriptions of a collection view, in priority order.</summary>
    public partial class SortDescriptionCollection : Collection<SortDescription>, INotifyCollectionChanged
    {
        /// <summary>Raised after every change.</summary>
        public event NotifyCollectionChangedEventHandler CollectionChanged;

        protected override void InsertItem(int index, SortDescription item) { base.InsertItem(index, item); Changed(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Changed(); }
        protected override void SetItem(int index, SortDescription item) { base.SetItem(index, item); Changed(); }
        protected override void ClearItems() { base.ClearItems(); Changed(); }

        void Changed()
        {
            if (CollectionChanged != null)
                CollectionChanged(this, new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
        }
    }
}
