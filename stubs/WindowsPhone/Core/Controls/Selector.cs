// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Selector, ListBox, ListBoxItem, SelectionChangedEventArgs.
using System.Collections;
using System.Collections.Generic;
using System.Windows.Input;

namespace System.Windows.Controls
{
    public enum SelectionMode { Single, Multiple, Extended }

    public partial class SelectionChangedEventArgs : RoutedEventArgs
    {
        public SelectionChangedEventArgs(IList removedItems, IList addedItems) { RemovedItems = removedItems; AddedItems = addedItems; }
        public IList AddedItems { get; private set; }
        public IList RemovedItems { get; private set; }
    }

    public delegate void SelectionChangedEventHandler(object sender, SelectionChangedEventArgs e);
}

namespace System.Windows.Controls.Primitives
{
    public abstract partial class Selector : ItemsControl
    {
        public static readonly DependencyProperty SelectedIndexProperty = DependencyProperty.Register("SelectedIndex", typeof(int), typeof(Selector), new PropertyMetadata(-1, (d, e) => ((Selector)d).Select((int)e.NewValue, null, true)));
        public static readonly DependencyProperty SelectedItemProperty = DependencyProperty.Register("SelectedItem", typeof(object), typeof(Selector), new PropertyMetadata((d, e) => ((Selector)d).Select(-1, e.NewValue, false)));
        public static readonly DependencyProperty SelectedValueProperty = DependencyProperty.Register("SelectedValue", typeof(object), typeof(Selector), null);
        public static readonly DependencyProperty SelectedValuePathProperty = DependencyProperty.Register("SelectedValuePath", typeof(string), typeof(Selector), new PropertyMetadata(""));

        public int SelectedIndex { get { return (int)GetValue(SelectedIndexProperty); } set { SetValue(SelectedIndexProperty, value); } }
        public object SelectedItem { get { return GetValue(SelectedItemProperty); } set { SetValue(SelectedItemProperty, value); } }
        public object SelectedValue { get { return GetValue(SelectedValueProperty); } set { SetValue(SelectedValueProperty, value); } }
        public string SelectedValuePath { get { return (string)GetValue(SelectedValuePathProperty); } set { SetValue(SelectedValuePathProperty, value); } }

        public event SelectionChangedEventHandler SelectionChanged;

        bool _syncing;
        object _selected;

        /// <summary>Keeps SelectedIndex, SelectedItem and SelectedValue in step and raises SelectionChanged once per change.</summary>
        internal void Select(int index, object item, bool byIndex)
        {
            if (_syncing) return;
            var items = ItemList;
            if (byIndex) item = index >= 0 && index < items.Count ? items[index] : null;
            else index = item == null ? -1 : items.IndexOf(item);
            if (index < 0) item = null;
            var old = _selected;
            bool changed = !Equals(old, item) || (old == null) != (item == null);
            _selected = item;
            _syncing = true;
            try
            {
                SelectedIndex = index;
                SelectedItem = item;
                SelectedValue = ValueOf(item);
            }
            finally { _syncing = false; }
            UpdateContainers();
            if (!changed) return;
            var removed = old == null ? new List<object>() : new List<object> { old };
            var added = item == null ? new List<object>() : new List<object> { item };
            OnSelectionChanged(new SelectionChangedEventArgs(removed, added) { OriginalSource = this });
        }

        object ValueOf(object item)
        {
            var path = SelectedValuePath;
            if (item == null || string.IsNullOrEmpty(path)) return item;
            var pi = item.GetType().GetProperty(path);
            return pi == null ? null : pi.GetValue(item, null);
        }

        internal virtual void UpdateContainers() { }

        internal virtual void OnSelectionChanged(SelectionChangedEventArgs e)
        {
            var h = SelectionChanged;
            if (h != null) h(this, e);
        }

        internal override void OnItemsRegenerated()
        {
            if (_selected != null && !ItemList.Contains(_selected)) Select(-1, null, true);
            else if (_selected != null) Select(-1, _selected, false);
            else UpdateContainers();
        }

        /// <summary>A container was tapped.</summary>
        internal virtual void ContainerTapped(DependencyObject container)
        {
            int i = ItemContainerGenerator.IndexFromContainer(container);
            if (i >= 0) SelectedIndex = i;
        }
    }
}

namespace System.Windows.Controls
{
    using System.Windows.Controls.Primitives;

    public partial class ListBox : Selector
    {
        public static readonly DependencyProperty SelectionModeProperty = DependencyProperty.Register("SelectionMode", typeof(SelectionMode), typeof(ListBox), null);
        public static readonly DependencyProperty ItemContainerStyleProperty = DependencyProperty.Register("ItemContainerStyle", typeof(Style), typeof(ListBox), null);

        public ListBox() { SelectedItems = new List<object>(); }

        public SelectionMode SelectionMode { get { return (SelectionMode)GetValue(SelectionModeProperty); } set { SetValue(SelectionModeProperty, value); } }
        public Style ItemContainerStyle { get { return (Style)GetValue(ItemContainerStyleProperty); } set { SetValue(ItemContainerStyleProperty, value); } }
        public IList SelectedItems { get; private set; }

        protected override bool IsItemItsOwnContainerOverride(object item) { return item is ListBoxItem; }
        protected override DependencyObject GetContainerForItemOverride() { return new ListBoxItem(); }

        protected override void PrepareContainerForItemOverride(DependencyObject element, object item)
        {
            base.PrepareContainerForItemOverride(element, item);
            var li = element as ListBoxItem;
            if (li != null && ItemContainerStyle != null && li.Style == null) li.Style = ItemContainerStyle;
        }

        internal override UIElement WrapDirect(Panel host) { return new ScrollViewer { Content = host }; }

        internal override void UpdateContainers()
        {
            var sel = SelectedItem;
            if (SelectionMode == SelectionMode.Single)
            {
                SelectedItems.Clear();
                if (sel != null) SelectedItems.Add(sel);
            }
            for (int i = 0; i < Containers.Count; i++)
            {
                var li = Containers[i] as ListBoxItem;
                if (li != null) li.IsSelected = SelectedItems.Contains(ItemList[i]);
            }
        }

        internal override void ContainerTapped(DependencyObject container)
        {
            if (SelectionMode == SelectionMode.Single) { base.ContainerTapped(container); return; }
            int i = ItemContainerGenerator.IndexFromContainer(container);
            if (i < 0) return;
            var item = ItemList[i];
            bool add = !SelectedItems.Contains(item);
            if (add) SelectedItems.Add(item); else SelectedItems.Remove(item);
            UpdateContainers();
            OnSelectionChanged(new SelectionChangedEventArgs(add ? new List<object>() : new List<object> { item }, add ? new List<object> { item } : new List<object>()) { OriginalSource = this });
        }

        public void ScrollIntoView(object item)
        {
            var c = ItemContainerGenerator.ContainerFromItem(item) as UIElement;
            if (c == null) return;
            ScrollViewer sv = null;
            for (var p = c.VisualParent; p != null && p != this; p = p.VisualParent)
                if (p is ScrollViewer) { sv = (ScrollViewer)p; break; }
            if (sv == null) return;
            double top = c.RootOffset().Y - sv.RootOffset().Y + sv.VerticalOffset;
            if (top < sv.VerticalOffset) sv.ScrollToVerticalOffset(top);
            else if (top + c.RenderSize.Height > sv.VerticalOffset + sv.ViewportHeight)
                sv.ScrollToVerticalOffset(top + c.RenderSize.Height - sv.ViewportHeight);
        }
    }

    public partial class ListBoxItem : ContentControl
    {
        public static readonly DependencyProperty IsSelectedProperty = DependencyProperty.Register("IsSelected", typeof(bool), typeof(ListBoxItem), null);
        public bool IsSelected { get { return (bool)GetValue(IsSelectedProperty); } set { SetValue(IsSelectedProperty, value); } }

        internal override void OnTapCore(GestureEventArgs e)
        {
            base.OnTapCore(e);
            for (var p = VisualParent; p != null; p = p.VisualParent)
            {
                var s = p as Selector;
                if (s != null) { s.ContainerTapped(this); break; }
            }
        }
    }
}
