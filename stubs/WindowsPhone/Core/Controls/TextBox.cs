// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: TextBox (text, selection, TextChanged; lays itself out).
using System.Windows.Input;
using System.Windows.Media;

namespace System.Windows.Controls
{
    public partial class TextChangedEventArgs : RoutedEventArgs { }

    public delegate void TextChangedEventHandler(object sender, TextChangedEventArgs e);

    public partial class ValidationErrorEventArgs : RoutedEventArgs { }

    public partial class TextBox : Control
    {
        public static readonly DependencyProperty TextProperty = DependencyProperty.Register("Text", typeof(string), typeof(TextBox), new PropertyMetadata("", (d, e) => ((TextBox)d).TextChangedCore()));
        public static readonly DependencyProperty TextWrappingProperty = DependencyProperty.Register("TextWrapping", typeof(TextWrapping), typeof(TextBox), null);
        public static readonly DependencyProperty TextAlignmentProperty = DependencyProperty.Register("TextAlignment", typeof(TextAlignment), typeof(TextBox), new PropertyMetadata(TextAlignment.Left));
        public static readonly DependencyProperty IsReadOnlyProperty = DependencyProperty.Register("IsReadOnly", typeof(bool), typeof(TextBox), null);
        public static readonly DependencyProperty SelectionForegroundProperty = DependencyProperty.Register("SelectionForeground", typeof(Brush), typeof(TextBox), null);
        public static readonly DependencyProperty SelectionBackgroundProperty = DependencyProperty.Register("SelectionBackground", typeof(Brush), typeof(TextBox), null);

        public string Text { get { return (string)GetValue(TextProperty) ?? ""; } set { SetValue(TextProperty, value ?? ""); } }
        public TextWrapping TextWrapping { get { return (TextWrapping)GetValue(TextWrappingProperty); } set { SetValue(TextWrappingProperty, value); } }
        public TextAlignment TextAlignment { get { return (TextAlignment)GetValue(TextAlignmentProperty); } set { SetValue(TextAlignmentProperty, value); } }
        public bool IsReadOnly { get { return (bool)GetValue(IsReadOnlyProperty); } set { SetValue(IsReadOnlyProperty, value); } }
        public Brush SelectionForeground { get { return (Brush)GetValue(SelectionForegroundProperty); } set { SetValue(SelectionForegroundProperty, value); } }
        public Brush SelectionBackground { get { return (Brush)GetValue(SelectionBackgroundProperty); } set { SetValue(SelectionBackgroundProperty, value); } }

        int _start, _length;

        public int SelectionStart
        {
            get { return _start; }
            set { _start = Math.Max(0, Math.Min(value, Text.Length)); _length = Math.Min(_length, Text.Length - _start); }
        }

        public int SelectionLength
        {
            get { return _length; }
            set { _length = Math.Max(0, Math.Min(value, Text.Length - _start)); }
        }

        public event TextChangedEventHandler TextChanged;
        public event RoutedEventHandler SelectionChanged;

        public void Select(int start, int length)
        {
            SelectionStart = start;
            SelectionLength = length;
            var h = SelectionChanged;
            if (h != null) h(this, new RoutedEventArgs { OriginalSource = this });
        }

        public void SelectAll() { Select(0, Text.Length); }

        /// <summary>Replaces the selection by text (typing) and puts the caret after it.</summary>
        internal void Replace(string text)
        {
            var t = Text;
            int s = Math.Min(_start, t.Length), l = Math.Min(_length, t.Length - s);
            Text = t.Substring(0, s) + text + t.Substring(s + l);
            _start = s + text.Length;
            _length = 0;
        }

        void TextChangedCore()
        {
            if (_start > Text.Length) _start = Text.Length;
            _length = Math.Min(_length, Text.Length - _start);
            var h = TextChanged;
            if (h != null) h(this, new TextChangedEventArgs { OriginalSource = this });
        }

        /// <summary>
        /// The box lays itself out without a template, so there is no border or content part,
        /// unlike Silverlight's TextBox, which builds both from its control template.
        /// </summary>
        internal override bool UsesTemplate { get { return false; } }
        internal override bool HitsSelf { get { return true; } }

        protected override Size MeasureOverride(Size availableSize)
        {
            var inset = Border.Add(BorderThickness, Padding);
            // An empty text is measured as one space, so the box keeps the height of one line; as
            // in TextBlock, the font face, weight and style do not change the size.
            var s = TextMetrics.Measure(Text.Length == 0 ? " " : Text, FontSize, 0, TextWrapping == TextWrapping.Wrap, availableSize.Width - inset.Left - inset.Right);
            return new Size(s.Width + inset.Left + inset.Right, s.Height + inset.Top + inset.Bottom);
        }

        protected override Size ArrangeOverride(Size finalSize) { return finalSize; }
    }
}
