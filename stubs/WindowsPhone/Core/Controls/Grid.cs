// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Grid with pixel, auto and star rows and columns.
using System.Collections.Generic;

namespace System.Windows.Controls
{
    public partial class Grid : Panel
    {
        public static readonly DependencyProperty RowProperty = DependencyProperty.RegisterAttached("Row", typeof(int), typeof(Grid), new PropertyMetadata(0));
        public static readonly DependencyProperty ColumnProperty = DependencyProperty.RegisterAttached("Column", typeof(int), typeof(Grid), new PropertyMetadata(0));
        public static readonly DependencyProperty RowSpanProperty = DependencyProperty.RegisterAttached("RowSpan", typeof(int), typeof(Grid), new PropertyMetadata(1));
        public static readonly DependencyProperty ColumnSpanProperty = DependencyProperty.RegisterAttached("ColumnSpan", typeof(int), typeof(Grid), new PropertyMetadata(1));

        public Grid()
        {
            RowDefinitions = new RowDefinitionCollection(this);
            ColumnDefinitions = new ColumnDefinitionCollection(this);
        }

        public RowDefinitionCollection RowDefinitions { get; private set; }
        public ColumnDefinitionCollection ColumnDefinitions { get; private set; }

        public static void SetRow(FrameworkElement element, int value) { element.SetValue(RowProperty, value); }
        public static void SetColumn(FrameworkElement element, int value) { element.SetValue(ColumnProperty, value); }

        struct Def { public GridLength Len; public double Size, Offset; }

        Def[] _rows, _cols;

        static Def[] Defs(IList<GridLength> lens)
        {
            if (lens.Count == 0) return new[] { new Def { Len = new GridLength(1, GridUnitType.Star) } };
            var d = new Def[lens.Count];
            for (int i = 0; i < d.Length; i++) d[i] = new Def { Len = lens[i] };
            return d;
        }

        void Build()
        {
            var rl = new List<GridLength>();
            foreach (var r in RowDefinitions) rl.Add(r.Height);
            var cl = new List<GridLength>();
            foreach (var c in ColumnDefinitions) cl.Add(c.Width);
            _rows = Defs(rl);
            _cols = Defs(cl);
        }

        static int Clamp(int v, int n) { return Math.Max(0, Math.Min(v, n - 1)); }

        void Cell(UIElement c, out int r, out int col, out int rs, out int cs)
        {
            r = Clamp((int)c.GetValue(RowProperty), _rows.Length);
            col = Clamp((int)c.GetValue(ColumnProperty), _cols.Length);
            rs = Math.Max(1, Math.Min((int)c.GetValue(RowSpanProperty), _rows.Length - r));
            cs = Math.Max(1, Math.Min((int)c.GetValue(ColumnSpanProperty), _cols.Length - col));
        }

        /// <summary>Sizes pixel and auto definitions, then shares what is left among the stars.</summary>
        static void Resolve(Def[] defs, double available, Func<int, double> autoSize)
        {
            double used = 0, stars = 0;
            for (int i = 0; i < defs.Length; i++)
            {
                var l = defs[i].Len;
                if (l.IsAbsolute) defs[i].Size = l.Value;
                else if (l.IsAuto) defs[i].Size = autoSize(i);
                else { stars += l.Value; defs[i].Size = 0; continue; }
                defs[i].Size = Math.Max(0, defs[i].Size);
                used += defs[i].Size;
            }
            if (stars > 0)
            {
                double rest = double.IsInfinity(available) ? 0 : Math.Max(0, available - used);
                for (int i = 0; i < defs.Length; i++)
                    if (defs[i].Len.IsStar)
                    {
                        double s = double.IsInfinity(available) ? autoSize(i) : rest * defs[i].Len.Value / stars;
                        defs[i].Size = Math.Max(0, s);
                    }
            }
            double off = 0;
            for (int i = 0; i < defs.Length; i++) { defs[i].Offset = off; off += defs[i].Size; }
        }

        static double Span(Def[] d, int from, int count)
        {
            double s = 0;
            for (int i = from; i < from + count; i++) s += d[i].Size;
            return s;
        }

        protected override Size MeasureOverride(Size availableSize)
        {
            Build();
            var inf = new Size(double.PositiveInfinity, double.PositiveInfinity);
            // children measured unconstrained first to size the auto (and unconstrained star) definitions
            foreach (var c in Children) c.Measure(inf);
            Resolve(_cols, availableSize.Width, i => AutoSize(false, i));
            Resolve(_rows, availableSize.Height, i => AutoSize(true, i));
            foreach (var c in Children)
            {
                int r, col, rs, cs;
                Cell(c, out r, out col, out rs, out cs);
                double w = Span(_cols, col, cs), h = Span(_rows, r, rs);
                bool autoW = double.IsInfinity(availableSize.Width) || AllAuto(_cols, col, cs);
                bool autoH = double.IsInfinity(availableSize.Height) || AllAuto(_rows, r, rs);
                c.Measure(new Size(autoW ? double.PositiveInfinity : w, autoH ? double.PositiveInfinity : h));
            }
            // With a finite constraint, star definitions take all the remaining space. The grid
            // therefore reports the full available size as its desired size. Silverlight's Grid
            // reports a size based on what its children need.
            return new Size(Span(_cols, 0, _cols.Length), Span(_rows, 0, _rows.Length));
        }

        // the desired size of the largest child standing in auto row (or column) i alone
        double AutoSize(bool isRow, int i)
        {
            double m = 0;
            foreach (var c in Children)
            {
                int r, col, rs, cs;
                Cell(c, out r, out col, out rs, out cs);
                // Only children spanning a single definition count here, so a child spanning two
                // auto columns adds nothing to either. Silverlight's Grid spreads a spanning
                // child's size across the auto definitions it covers.
                if (isRow ? (r == i && rs == 1) : (col == i && cs == 1))
                    m = Math.Max(m, isRow ? c.DesiredSize.Height : c.DesiredSize.Width);
            }
            return m;
        }

        static bool AllAuto(Def[] d, int from, int count)
        {
            for (int i = from; i < from + count; i++) if (!d[i].Len.IsAuto) return false;
            return true;
        }

        protected override Size ArrangeOverride(Size finalSize)
        {
            Build();
            Resolve(_cols, finalSize.Width, i => AutoSize(false, i));
            Resolve(_rows, finalSize.Height, i => AutoSize(true, i));
            foreach (var c in Children)
            {
                int r, col, rs, cs;
                Cell(c, out r, out col, out rs, out cs);
                c.Arrange(new Rect(_cols[col].Offset, _rows[r].Offset, Span(_cols, col, cs), Span(_rows, r, rs)));
            }
            return finalSize;
        }
    }

    public sealed partial class RowDefinition : DependencyObject
    {
        public RowDefinition() { Height = new GridLength(1, GridUnitType.Star); }
        /// <summary>
        /// In this stub, Height is a plain property, not a dependency property. Changing it on a
        /// definition already in the collection does not invalidate the grid's measure, as it does
        /// in Silverlight.
        /// </summary>
        public GridLength Height { get; set; }
    }

    public sealed partial class ColumnDefinition : DependencyObject
    {
        public ColumnDefinition() { Width = new GridLength(1, GridUnitType.Star); }
        public GridLength Width { get; set; }
    }

    public sealed partial class RowDefinitionCollection : PresentationFrameworkCollection<RowDefinition>
    {
        readonly Grid _owner;
        internal RowDefinitionCollection(Grid owner) { _owner = owner; }
        internal override void OnChanged() { _owner.InvalidateMeasure(); }
    }

    public sealed partial class ColumnDefinitionCollection : PresentationFrameworkCollection<ColumnDefinition>
    {
        readonly Grid _owner;
        internal ColumnDefinitionCollection(Grid owner) { _owner = owner; }
        internal override void OnChanged() { _owner.InvalidateMeasure(); }
    }
}
