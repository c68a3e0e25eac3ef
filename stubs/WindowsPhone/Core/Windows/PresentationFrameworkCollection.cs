// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: PresentationFrameworkCollection<T> and the small collections built on it.
using System.Collections;
using System.Collections.Generic;
using System.Windows.Media;

namespace System.Windows
{
    public abstract partial class PresentationFrameworkCollection<T> : DependencyObject, IList<T>, IList
    {
        readonly List<T> _items = new List<T>();

        /// <summary>Stand-in hooks: an item entered or left the collection.</summary>
        internal virtual void OnAdding(T item) { }
        internal virtual void OnRemoved(T item) { }
        internal virtual void OnChanged() { }

        public int Count { get { return _items.Count; } }
        public bool IsReadOnly { get { return false; } }
        public T this[int index]
        {
            get { return _items[index]; }
            set { var old = _items[index]; _items.RemoveAt(index); OnRemoved(old); Insert(index, value); }
        }
        public void Add(T value) { Insert(_items.Count, value); }
        public void Insert(int index, T value)
        {
            if (value == null) throw new ArgumentNullException("value");
            OnAdding(value);
            _items.Insert(index, value);
            OnChanged();
        }
        public bool Remove(T value)
        {
            if (!_items.Remove(value)) return false;
            OnRemoved(value);
            OnChanged();
            return true;
        }
        public void RemoveAt(int index) { Remove(_items[index]); }
        public void Clear()
        {
            var old = _items.ToArray();
            _items.Clear();
            foreach (var i in old) OnRemoved(i);
            OnChanged();
        }
        public bool Contains(T value) { return _items.Contains(value); }
        public int IndexOf(T value) { return _items.IndexOf(value); }
        public void CopyTo(T[] array, int index) { _items.CopyTo(array, index); }
        public IEnumerator<T> GetEnumerator() { return _items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return _items.GetEnumerator(); }

        object IList.this[int index] { get { return this[index]; } set { this[index] = (T)value; } }
        bool IList.IsFixedSize { get { return false; } }
        int IList.Add(object value) { Add((T)value); return Count - 1; }
        bool IList.Contains(object value) { return value is T && Contains((T)value); }
        int IList.IndexOf(object value) { return value is T ? IndexOf((T)value) : -1; }
        void IList.Insert(int index, object value) { Insert(index, (T)value); }
        void IList.Remove(object value) { if (value is T) Remove((T)value); }
        void ICollection.CopyTo(Array array, int index) { ((ICollection)_items).CopyTo(array, index); }
        bool ICollection.IsSynchronized { get { return false; } }
        object ICollection.SyncRoot { get { return _items; } }
    }

    public sealed partial class SetterBaseCollection : PresentationFrameworkCollection<SetterBase> { }
}
