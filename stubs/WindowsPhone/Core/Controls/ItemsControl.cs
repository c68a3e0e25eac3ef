// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: ItemsControl, ItemsPresenter, ItemCollection, ItemContainerGenerator.
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Windows.Controls.Primitives;

namespace System.Windows.Controls
{
    public partial class ItemsControl : Control
    {
        public static readonly DependencyProperty ItemsSourceProperty = DependencyProperty.Register("ItemsSource", typeof(IEnumerable), typeof(ItemsControl), new PropertyMetadata((d, e) => ((ItemsControl)d).ItemsSourceChanged((IEnumerable)e.OldValue, (IEnumerable)e.NewValue)));
        public static readonly DependencyProperty ItemTemplateProperty = DependencyProperty.Register("ItemTemplate", typeof(DataTemplate), typeof(ItemsControl), new PropertyMetadata((d, e) => ((ItemsControl)d).Regenerate()));

        public ItemsControl()
        {
            Items = new ItemCollection(this);
            ItemContainerGenerator = new ItemContainerGenerator(this);
        }

        public ItemCollection Items { get; private set; }
        public ItemContainerGenerator ItemContainerGenerator { get; private set; }
        public IEnumerable ItemsSource { get { return (IEnumerable)GetValue(ItemsSourceProperty); } set { SetValue(ItemsSourceProperty, value); } }
        public DataTemplate ItemTemplate { get { return (DataTemplate)GetValue(ItemTemplateProperty); } set { SetValue(ItemTemplateProperty, value); } }

        #region items

        INotifyCollectionChanged _observed;
        readonly List<object> _itemList = new List<object>();
        readonly List<DependencyObject> _containers = new List<DependencyObject>();

        /// <summary>The items shown: ItemsSource when set, else Items.</summary>
        internal IList<object> ItemList { get { return _itemList; } }
        internal IList<DependencyObject> Containers { get { return _containers; } }

        void ItemsSourceChanged(IEnumerable oldValue, IEnumerable newValue)
        {
            if (_observed != null) _observed.CollectionChanged -= SourceCollectionChanged;
            _observed = newValue as INotifyCollectionChanged;
            if (_observed != null) _observed.CollectionChanged += SourceCollectionChanged;
            Regenerate();
        }

        void SourceCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // Every change to the source discards and rebuilds all containers, so any container
            // fetched earlier is stale afterwards. Silverlight keeps the existing containers when
            // items are added or removed.
            Regenerate();
            OnItemsChanged(e);
        }

        internal void ItemsCollectionChanged()
        {
            Regenerate();
            // Changes to Items are always reported as Reset here. Silverlight reports the actual
            // Add, Remove or Replace.
            OnItemsChanged(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
        }

        protected virtual void OnItemsChanged(NotifyCollectionChangedEventArgs e) { }

        /// <summary>Rebuilds one container per item in the items panel.</summary>
        internal void Regenerate()
        {
            var host = ItemsHost;
            foreach (var c in _containers)
            {
                var ce = c as UIElement;
                if (ce != null) host.Children.Remove(ce);
                var item = ItemFromContainer(c);
                if (c != item) ClearContainerForItemOverride(c, item);
            }
            _containers.Clear();
            _itemList.Clear();
            var src = ItemsSource;
            // When ItemsSource is set, Items is ignored without error. Silverlight throws if Items
            // is not empty when ItemsSource is used, or if Items is changed while ItemsSource is
            // set.
            if (src != null) foreach (var i in src) _itemList.Add(i);
            else foreach (var i in Items) _itemList.Add(i);
            foreach (var item in _itemList)
            {
                var c = IsItemItsOwnContainerOverride(item) ? (DependencyObject)item : GetContainerForItemOverride();
                _containers.Add(c);
                PrepareContainerForItemOverride(c, item);
                var ce = c as UIElement;
                if (ce != null) host.Children.Add(ce);
            }
            OnItemsRegenerated();
        }

        internal virtual void OnItemsRegenerated() { }

        internal object ItemFromContainer(DependencyObject c)
        {
            int i = _containers.IndexOf(c);
            return i < 0 || i >= _itemList.Count ? null : _itemList[i];
        }

        protected virtual bool IsItemItsOwnContainerOverride(object item) { return item is UIElement; }

        protected virtual DependencyObject GetContainerForItemOverride() { return new ContentPresenter(); }

        protected virtual void PrepareContainerForItemOverride(DependencyObject element, object item)
        {
            if (element == item) return;
            var fe = element as FrameworkElement;
            if (fe != null) fe.DataContext = item;
            var cc = element as ContentControl;
            if (cc != null) { cc.ContentTemplate = ItemTemplate; cc.Content = item; }
            var cp = element as ContentPresenter;
            if (cp != null) { cp.ContentTemplate = ItemTemplate; cp.Content = item; }
        }

        protected virtual void ClearContainerForItemOverride(DependencyObject element, object item) { }

        #endregion

        #region panel

        Panel _host;
        /// <summary>The ScrollViewer or panel shown directly when no template supplies an ItemsPresenter.</summary>
        UIElement _direct;

        internal Panel ItemsHost
        {
            get
            {
                if (_host != null) return _host;
                // This is always a StackPanel, because the stub has no ItemsPanel property.
                // Silverlight uses ItemsPanel to choose the panel, with a StackPanel as its
                // default.
                _host = new StackPanel();
                if (TemplateRoot == null) ShowDirect();
                return _host;
            }
        }

        /// <summary>How the panel is shown without a template (ListBox wraps it in a ScrollViewer).</summary>
        internal virtual UIElement WrapDirect(Panel host) { return host; }

        void ShowDirect()
        {
            _direct = WrapDirect(_host);
            AddVisualChild(_direct);
        }

        internal override void OnTemplateApplying()
        {
            var wrapper = _direct as ContentControl;
            if (wrapper != null) wrapper.Content = null;
            if (_direct != null) RemoveVisualChild(_direct);
            if (_host != null && _host.VisualParent != null) _host.VisualParent.RemoveVisualChild(_host);
            _direct = null;
        }

        internal override void BeforeMeasure()
        {
            base.BeforeMeasure();
            if (ItemsHost.VisualParent == null && TemplateRoot == null) ShowDirect();
        }

        #endregion
    }

    public sealed partial class ItemsPresenter : FrameworkElement
    {
        internal override void BeforeMeasure()
        {
            base.BeforeMeasure();
            var owner = TemplatedParent as ItemsControl;
            if (owner == null) return;
            var host = owner.ItemsHost;
            if (host.VisualParent == null) AddVisualChild(host);
        }

        internal override bool HitsSelf { get { return false; } }
    }

    public sealed partial class ItemCollection : PresentationFrameworkCollection<object>
    {
        readonly ItemsControl _owner;
        internal ItemCollection(ItemsControl owner) { _owner = owner; }
        internal override void OnChanged() { _owner.ItemsCollectionChanged(); }
    }

    public sealed partial class ItemContainerGenerator
    {
        readonly ItemsControl _owner;
        internal ItemContainerGenerator(ItemsControl owner) { _owner = owner; }

        public DependencyObject ContainerFromIndex(int index)
        {
            return index >= 0 && index < _owner.Containers.Count ? _owner.Containers[index] : null;
        }

        public DependencyObject ContainerFromItem(object item)
        {
            int i = _owner.ItemList.IndexOf(item);
            return ContainerFromIndex(i);
        }

        public int IndexFromContainer(DependencyObject container) { return _owner.Containers.IndexOf(container); }

        public object ItemFromContainer(DependencyObject container) { return _owner.ItemFromContainer(container) ?? DependencyProperty.UnsetValue; }
    }
}
