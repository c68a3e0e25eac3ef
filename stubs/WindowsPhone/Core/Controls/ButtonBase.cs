// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: ButtonBase, Button, ToggleButton, CheckBox, RadioButton.
using System.Collections.Generic;
using System.Windows.Input;

namespace System.Windows.Controls.Primitives
{
    public abstract partial class ButtonBase : ContentControl
    {
        public static readonly DependencyProperty IsPressedProperty = DependencyProperty.Register("IsPressed", typeof(bool), typeof(ButtonBase), null);

        public bool IsPressed { get { return (bool)GetValue(IsPressedProperty); } protected internal set { SetValue(IsPressedProperty, value); } }

        public event RoutedEventHandler Click;

        protected override void OnMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonDown(e);
            if (!IsEnabled) return;
            e.Handled = true;
            IsPressed = true;
            Focus();
        }

        /// <summary>A release over the button after a press on it is a click.</summary>
        protected override void OnMouseLeftButtonUp(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonUp(e);
            bool wasPressed = IsPressed;
            IsPressed = false;
            if (!wasPressed || !IsEnabled) return;
            e.Handled = true;
            var p = e.GetPosition(this);
            if (p.X >= 0 && p.Y >= 0 && p.X <= RenderSize.Width && p.Y <= RenderSize.Height) OnClick();
        }

        /// <summary>
        /// This stub clicks only on release, and OnClick only raises Click. Silverlight's
        /// ButtonBase also has ClickMode (Press, Release, Hover) and runs the button's Command with
        /// its CommandParameter when clicked. Neither of these exists here.
        /// </summary>
        protected virtual void OnClick()
        {
            var h = Click;
            if (h != null) h(this, new RoutedEventArgs { OriginalSource = this });
        }
    }

    public partial class ToggleButton : ButtonBase
    {
        public static readonly DependencyProperty IsCheckedProperty = DependencyProperty.Register("IsChecked", typeof(bool?), typeof(ToggleButton), new PropertyMetadata(false, (d, e) => ((ToggleButton)d).CheckedChanged((bool?)e.NewValue)));
        public static readonly DependencyProperty IsThreeStateProperty = DependencyProperty.Register("IsThreeState", typeof(bool), typeof(ToggleButton), null);

        public bool? IsChecked { get { return (bool?)GetValue(IsCheckedProperty); } set { SetValue(IsCheckedProperty, value); } }
        public bool IsThreeState { get { return (bool)GetValue(IsThreeStateProperty); } set { SetValue(IsThreeStateProperty, value); } }

        public event RoutedEventHandler Checked;
        public event RoutedEventHandler Unchecked;
        public event RoutedEventHandler Indeterminate;

        void CheckedChanged(bool? value)
        {
            var e = new RoutedEventArgs { OriginalSource = this };
            if (value == true) OnChecked(e);
            else if (value == false) OnUnchecked(e);
            else OnIndeterminate(e);
        }

        protected virtual void OnChecked(RoutedEventArgs e) { var h = Checked; if (h != null) h(this, e); }
        protected virtual void OnUnchecked(RoutedEventArgs e) { var h = Unchecked; if (h != null) h(this, e); }
        protected virtual void OnIndeterminate(RoutedEventArgs e) { var h = Indeterminate; if (h != null) h(this, e); }

        protected override void OnClick()
        {
            OnToggle();
            base.OnClick();
        }

        protected internal virtual void OnToggle()
        {
            var v = IsChecked;
            IsChecked = v == true ? (IsThreeState ? (bool?)null : false) : v == null ? false : true;
        }
    }
}

namespace System.Windows.Controls
{
    using System.Windows.Controls.Primitives;

    public partial class Button : ButtonBase { }

    public partial class CheckBox : ToggleButton
    {
        /// <summary>At least the size of the phone's check box square (32x32), with or without content.</summary>
        protected override Size MeasureOverride(Size availableSize)
        {
            var s = base.MeasureOverride(availableSize);
            return new Size(Math.Max(s.Width, 32), Math.Max(s.Height, 32));
        }
    }

    public partial class RadioButton : ToggleButton
    {
        public static readonly DependencyProperty GroupNameProperty = DependencyProperty.Register("GroupName", typeof(string), typeof(RadioButton), null);
        public string GroupName { get { return (string)GetValue(GroupNameProperty); } set { SetValue(GroupNameProperty, value); } }

        protected internal override void OnToggle() { IsChecked = true; }

        /// <summary>Checking one radio button unchecks the others of its group (same GroupName in the tree, or the same parent when unnamed).</summary>
        protected override void OnChecked(RoutedEventArgs e)
        {
            var root = (UIElement)this;
            while (root.VisualParent != null) root = root.VisualParent;
            foreach (var rb in Find(root))
            {
                if (rb == this || rb.IsChecked != true) continue;
                bool same = string.IsNullOrEmpty(GroupName) ? string.IsNullOrEmpty(rb.GroupName) && rb.Parent == Parent : rb.GroupName == GroupName;
                if (same) rb.IsChecked = false;
            }
            base.OnChecked(e);
        }

        static IEnumerable<RadioButton> Find(UIElement e)
        {
            var rb = e as RadioButton;
            if (rb != null) yield return rb;
            foreach (var c in e.VisualChildren)
                foreach (var r in Find(c)) yield return r;
        }
    }
}
