// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Selector, ListBox, ListBoxItem, SelectionChangedEventArgs.
using System.Collections;
using System.Collections.Generic;
using System.Windows.Input;

namespace System.Windows.Controls
{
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
        /// <summary>
        /// This stub registers no callback for SelectedValue, so setting it selects nothing, unlike
        /// Silverlight, where setting it selects the item whose value matches.
        /// </summary>
        public static readonly DependencyProperty SelectedValueProperty = DependencyProperty.Register("SelectedValue", typeof(object), typeof(Selector), null);

        public int SelectedIndex { get { return (int)GetValue(SelectedIndexProperty); } set { SetValue(SelectedIndexProperty, value); } }
        public object SelectedItem { get { return GetValue(SelectedItemProperty); } set { SetValue(SelectedItemProperty, value); } }
        public object SelectedValue { get { return GetValue(SelectedValueProperty); } set { SetValue(SelectedValueProperty, value); } }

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
                // SelectedValue here is always the item itself, with no SelectedValuePath, unlike
                // Silverlight, where SelectedValuePath can name a property of the item to supply
                // the value.
                SelectedValue = item;
            }
            finally { _syncing = false; }
            if (!changed) return;
            var removed = old == null ? new List<object>() : new List<object> { old };
            var added = item == null ? new List<object>() : new List<object> { item };
            OnSelectionChanged(new SelectionChangedEventArgs(removed, added) { OriginalSource = this });
        }

        internal virtual void OnSelectionChanged(SelectionChangedEventArgs e)
        {
            var h = SelectionChanged;
            if (h != null) h(this, e);
        }

        internal override void OnItemsRegenerated()
        {
            if (_selected != null && !ItemList.Contains(_selected)) Select(-1, null, true);
            else if (_selected != null) Select(-1, _selected, false);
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
        protected override bool IsItemItsOwnContainerOverride(object item) { return item is ListBoxItem; }
        protected override DependencyObject GetContainerForItemOverride() { return new ListBoxItem(); }

        internal override UIElement WrapDirect(Panel host) { return new ScrollViewer { Content = host }; }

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
