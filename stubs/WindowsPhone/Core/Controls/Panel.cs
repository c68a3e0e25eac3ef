// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Panel and UIElementCollection.
using System.Collections.Generic;
using System.Windows.Media;

namespace System.Windows.Controls
{
    public abstract partial class Panel : FrameworkElement
    {
        public static readonly DependencyProperty BackgroundProperty = DependencyProperty.Register("Background", typeof(Brush), typeof(Panel), null);
        static Panel() { BackgroundProperty.AffectsMeasure = false; }

        protected Panel() { Children = new UIElementCollection(this); }

        public UIElementCollection Children { get; private set; }
        public Brush Background { get { return (Brush)GetValue(BackgroundProperty); } set { SetValue(BackgroundProperty, value); } }

        internal override bool HitsSelf { get { return Background != null; } }
    }

    public sealed partial class UIElementCollection : PresentationFrameworkCollection<UIElement>
    {
        readonly FrameworkElement _owner;
        internal UIElementCollection(FrameworkElement owner) { _owner = owner; }

        internal override void OnAdding(UIElement item)
        {
            // Only this collection is checked. Silverlight also throws when the element already
            // has a different parent.
            if (Contains(item)) throw new InvalidOperationException("Element is already the child of another element.");
            _owner.AddLogicalChild(item);
            // keep visual order equal to collection order
            var v = _owner.VisualChildren;
            v.Remove(item);
        }

        internal override void OnChanged()
        {
            var v = _owner.VisualChildren;
            v.Clear();
            foreach (var c in this) v.Add(c);
            _owner.InvalidateMeasure();
        }

        internal override void OnRemoved(UIElement item) { _owner.RemoveLogicalChild(item); }
    }
}
