// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: FocusManager (one focused element).
namespace System.Windows.Input
{
    public static partial class FocusManager
    {
        static UIElement _focused;

        public static object GetFocusedElement() { return _focused; }

        /// <summary>Moves focus: LostFocus on the old element, GotFocus on the new one, both bubbling.</summary>
        internal static void SetFocused(UIElement e)
        {
            if (_focused == e) return;
            var old = _focused;
            _focused = e;
            if (old != null) old.RaiseRouted(new RoutedEventArgs { OriginalSource = old }, UIElement.RaiseLostFocus);
            if (e != null) e.RaiseRouted(new RoutedEventArgs { OriginalSource = e }, UIElement.RaiseGotFocus);
        }
    }
}
