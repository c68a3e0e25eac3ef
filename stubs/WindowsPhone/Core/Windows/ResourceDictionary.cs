// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: ResourceDictionary.
using System.Collections;
using System.Collections.Generic;

namespace System.Windows
{
    public partial class ResourceDictionary : DependencyObject, IDictionary<object, object>, IDictionary
    {
        readonly Dictionary<object, object> _items = new Dictionary<object, object>();
        PresentationFrameworkCollection<ResourceDictionary> _merged;

        /// <summary>
        /// Source is only stored here and no entries are loaded from it, unlike Silverlight, which
        /// fills the dictionary from the XAML at that Uri when Source is set.
        /// </summary>
        public Uri Source { get; set; }

        public PresentationFrameworkCollection<ResourceDictionary> MergedDictionaries
        {
            get { return _merged ?? (_merged = new MergedCollection()); }
        }

        sealed class MergedCollection : PresentationFrameworkCollection<ResourceDictionary> { }

        /// <summary>Own entries first, then the merged dictionaries, the last merged first.</summary>
        public object this[object key]
        {
            get
            {
                object v;
                if (_items.TryGetValue(key, out v)) return v;
                if (_merged != null)
                    for (int i = _merged.Count - 1; i >= 0; i--)
                        if (_merged[i].Contains(key)) return _merged[i][key];
                return null;
            }
            set { _items[key] = value; }
        }

        public bool Contains(object key)
        {
            if (_items.ContainsKey(key)) return true;
            if (_merged != null) foreach (var m in _merged) if (m.Contains(key)) return true;
            return false;
        }

        public int Count { get { return _items.Count; } }
        public bool IsReadOnly { get { return false; } }
        public void Add(object key, object value) { _items.Add(key, value); }
        public bool Remove(object key) { return _items.Remove(key); }
        public void Clear() { _items.Clear(); }
        public ICollection<object> Keys { get { return _items.Keys; } }
        public ICollection<object> Values { get { return _items.Values; } }
        public bool ContainsKey(object key) { return Contains(key); }
        public bool TryGetValue(object key, out object value)
        {
            value = this[key];
            return Contains(key);
        }
        public void Add(KeyValuePair<object, object> item) { _items.Add(item.Key, item.Value); }
        public bool Contains(KeyValuePair<object, object> item) { return ((ICollection<KeyValuePair<object, object>>)_items).Contains(item); }
        public void CopyTo(KeyValuePair<object, object>[] array, int index) { ((ICollection<KeyValuePair<object, object>>)_items).CopyTo(array, index); }
        public bool Remove(KeyValuePair<object, object> item) { return ((ICollection<KeyValuePair<object, object>>)_items).Remove(item); }
        public IEnumerator<KeyValuePair<object, object>> GetEnumerator() { return _items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return _items.GetEnumerator(); }

        bool IDictionary.Contains(object key) { return Contains(key); }
        IDictionaryEnumerator IDictionary.GetEnumerator() { return _items.GetEnumerator(); }
        bool IDictionary.IsFixedSize { get { return false; } }
        ICollection IDictionary.Keys { get { return _items.Keys; } }
        ICollection IDictionary.Values { get { return _items.Values; } }
        void IDictionary.Remove(object key) { _items.Remove(key); }
        void ICollection.CopyTo(Array array, int index) { ((ICollection)_items).CopyTo(array, index); }
        bool ICollection.IsSynchronized { get { return false; } }
        object ICollection.SyncRoot { get { return _items; } }
    }
}
