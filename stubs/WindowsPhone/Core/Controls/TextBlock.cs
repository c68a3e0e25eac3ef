// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: TextBlock, with text measured by a fixed cell per character.
using System.Collections.Generic;
using System.Text;
using System.Windows.Documents;
using System.Windows.Media;

namespace System.Windows.Controls
{
    public sealed partial class TextBlock : FrameworkElement
    {
        public static readonly DependencyProperty TextProperty = DependencyProperty.Register("Text", typeof(string), typeof(TextBlock), new PropertyMetadata("", (d, e) => ((TextBlock)d).TextSet((string)e.NewValue)));
        public static readonly DependencyProperty FontSizeProperty = Control.FontSizeProperty.AddOwner(typeof(TextBlock));
        public static readonly DependencyProperty FontFamilyProperty = Control.FontFamilyProperty.AddOwner(typeof(TextBlock));
        public static readonly DependencyProperty FontWeightProperty = Control.FontWeightProperty.AddOwner(typeof(TextBlock));
        public static readonly DependencyProperty FontStyleProperty = Control.FontStyleProperty.AddOwner(typeof(TextBlock));
        public static readonly DependencyProperty ForegroundProperty = Control.ForegroundProperty.AddOwner(typeof(TextBlock));
        public static readonly DependencyProperty TextWrappingProperty = DependencyProperty.Register("TextWrapping", typeof(TextWrapping), typeof(TextBlock), null);
        public static readonly DependencyProperty TextTrimmingProperty = DependencyProperty.Register("TextTrimming", typeof(TextTrimming), typeof(TextBlock), null);
        public static readonly DependencyProperty TextAlignmentProperty = DependencyProperty.Register("TextAlignment", typeof(TextAlignment), typeof(TextBlock), new PropertyMetadata(TextAlignment.Left));
        public static readonly DependencyProperty LineHeightProperty = DependencyProperty.Register("LineHeight", typeof(double), typeof(TextBlock), null);
        public static readonly DependencyProperty PaddingProperty = DependencyProperty.Register("Padding", typeof(Thickness), typeof(TextBlock), null);

        public TextBlock() { Inlines = new InlineCollection(this); }

        public string Text { get { return (string)GetValue(TextProperty); } set { SetValue(TextProperty, value ?? ""); } }
        public double FontSize { get { return (double)GetValue(FontSizeProperty); } set { SetValue(FontSizeProperty, value); } }
        public FontFamily FontFamily { get { return (FontFamily)GetValue(FontFamilyProperty); } set { SetValue(FontFamilyProperty, value); } }
        public FontWeight FontWeight { get { return (FontWeight)GetValue(FontWeightProperty); } set { SetValue(FontWeightProperty, value); } }
        public FontStyle FontStyle { get { return (FontStyle)GetValue(FontStyleProperty); } set { SetValue(FontStyleProperty, value); } }
        public Brush Foreground { get { return (Brush)GetValue(ForegroundProperty); } set { SetValue(ForegroundProperty, value); } }
        public TextWrapping TextWrapping { get { return (TextWrapping)GetValue(TextWrappingProperty); } set { SetValue(TextWrappingProperty, value); } }
        public TextTrimming TextTrimming { get { return (TextTrimming)GetValue(TextTrimmingProperty); } set { SetValue(TextTrimmingProperty, value); } }
        public TextAlignment TextAlignment { get { return (TextAlignment)GetValue(TextAlignmentProperty); } set { SetValue(TextAlignmentProperty, value); } }
        public double LineHeight { get { return (double)GetValue(LineHeightProperty); } set { SetValue(LineHeightProperty, value); } }
        public Thickness Padding { get { return (Thickness)GetValue(PaddingProperty); } set { SetValue(PaddingProperty, value); } }
        public InlineCollection Inlines { get; private set; }

        bool _fromInlines;

        /// <summary>Text set directly replaces the inlines by one Run.</summary>
        void TextSet(string text)
        {
            if (_fromInlines) return;
            _fromInlines = true;
            try { Inlines.Clear(); if (!string.IsNullOrEmpty(text)) Inlines.Add(new Run { Text = text }); }
            finally { _fromInlines = false; }
        }

        /// <summary>The inlines changed: Text becomes their concatenation.</summary>
        internal void InlinesChanged()
        {
            if (_fromInlines) return;
            var sb = new StringBuilder();
            foreach (var i in Inlines)
            {
                var r = i as Run;
                if (r != null) sb.Append(r.Text);
            }
            _fromInlines = true;
            try { Text = sb.ToString(); }
            finally { _fromInlines = false; }
        }

        protected override Size MeasureOverride(Size availableSize)
        {
            var p = Padding;
            // Only FontSize, LineHeight, wrapping and Padding affect the size here; FontFamily,
            // FontWeight, FontStyle and TextTrimming are ignored, unlike Silverlight, which
            // measures the actual glyphs of the font.
            var s = TextMetrics.Measure(Text, FontSize, LineHeight, TextWrapping == TextWrapping.Wrap, availableSize.Width - p.Left - p.Right);
            return new Size(s.Width + p.Left + p.Right, s.Height + p.Top + p.Bottom);
        }

        protected override Size ArrangeOverride(Size finalSize) { return finalSize; }
    }

    /// <summary>Stand-in text metrics: each character is FontSize * 0.6 wide, each line FontSize * 1.33 high (or LineHeight when set).</summary>
    public static class TextMetrics
    {
        public const double CharWidth = 0.6, LineHeightFactor = 1.33;

        /// <summary>The lines the text breaks into (at newlines, and at spaces to fit width when wrapping).</summary>
        public static IList<string> Lines(string text, double fontSize, bool wrap, double width)
        {
            var lines = new List<string>();
            double cell = fontSize * CharWidth;
            int max = wrap && !double.IsInfinity(width) && cell > 0 ? Math.Max(1, (int)Math.Floor(width / cell + 1e-9)) : int.MaxValue;
            foreach (var raw in (text ?? "").Replace("\r\n", "\n").Split('\n'))
            {
                var line = raw;
                while (line.Length > max)
                {
                    int cut = line.LastIndexOf(' ', max);
                    if (cut <= 0) cut = max;
                    lines.Add(line.Substring(0, cut).TrimEnd());
                    line = line.Substring(cut).TrimStart();
                }
                lines.Add(line);
            }
            return lines;
        }

        public static Size Measure(string text, double fontSize, double lineHeight, bool wrap, double width)
        {
            var lines = Lines(text, fontSize, wrap, width);
            int longest = 0;
            foreach (var l in lines) longest = Math.Max(longest, l.Length);
            double lh = lineHeight > 0 ? lineHeight : fontSize * LineHeightFactor;
            return new Size(longest * fontSize * CharWidth, lines.Count * lh);
        }
    }
}

namespace System.Windows.Documents
{
    using System.Windows.Controls;

    public abstract partial class TextElement : DependencyObject
    {
        public static readonly DependencyProperty FontSizeProperty = Control.FontSizeProperty.AddOwner(typeof(TextElement));
        public static readonly DependencyProperty FontFamilyProperty = Control.FontFamilyProperty.AddOwner(typeof(TextElement));
        public static readonly DependencyProperty FontWeightProperty = Control.FontWeightProperty.AddOwner(typeof(TextElement));
        public static readonly DependencyProperty FontStyleProperty = Control.FontStyleProperty.AddOwner(typeof(TextElement));
        public static readonly DependencyProperty ForegroundProperty = Control.ForegroundProperty.AddOwner(typeof(TextElement));

        public double FontSize { get { return (double)GetValue(FontSizeProperty); } set { SetValue(FontSizeProperty, value); } }
        public FontFamily FontFamily { get { return (FontFamily)GetValue(FontFamilyProperty); } set { SetValue(FontFamilyProperty, value); } }
        public FontWeight FontWeight { get { return (FontWeight)GetValue(FontWeightProperty); } set { SetValue(FontWeightProperty, value); } }
        public FontStyle FontStyle { get { return (FontStyle)GetValue(FontStyleProperty); } set { SetValue(FontStyleProperty, value); } }
        public Brush Foreground { get { return (Brush)GetValue(ForegroundProperty); } set { SetValue(ForegroundProperty, value); } }
    }

    public abstract partial class Inline : TextElement
    {
        internal TextBlock Owner;
    }

    public sealed partial class Run : Inline
    {
        public static readonly DependencyProperty TextProperty = DependencyProperty.Register("Text", typeof(string), typeof(Run), new PropertyMetadata("", (d, e) => { var o = ((Run)d).Owner; if (o != null) o.InlinesChanged(); }));
        public string Text { get { return (string)GetValue(TextProperty); } set { SetValue(TextProperty, value); } }
    }

    public sealed partial class InlineCollection : PresentationFrameworkCollection<Inline>
    {
        readonly TextBlock _owner;
        internal InlineCollection(TextBlock owner) { _owner = owner; }
        internal override void OnAdding(Inline item) { item.Owner = _owner; }
        internal override void OnRemoved(Inline item) { item.Owner = null; }
        internal override void OnChanged() { _owner.InlinesChanged(); }
    }
}
