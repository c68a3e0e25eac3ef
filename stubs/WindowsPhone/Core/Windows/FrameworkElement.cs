// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: FrameworkElement (sizing, layout, DataContext, binding, styles, names).
using System.Collections.Generic;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Markup;

namespace System.Windows
{
    public partial class FrameworkElement : UIElement
    {
        public static readonly DependencyProperty DataContextProperty = DependencyProperty.Inherited("DataContext", typeof(object), typeof(FrameworkElement), null);
        public static readonly DependencyProperty NameProperty = DependencyProperty.Register("Name", typeof(string), typeof(FrameworkElement), new PropertyMetadata(""));
        public static readonly DependencyProperty TagProperty = DependencyProperty.Register("Tag", typeof(object), typeof(FrameworkElement), null);
        public static readonly DependencyProperty WidthProperty = DependencyProperty.Register("Width", typeof(double), typeof(FrameworkElement), new PropertyMetadata(double.NaN));
        public static readonly DependencyProperty HeightProperty = DependencyProperty.Register("Height", typeof(double), typeof(FrameworkElement), new PropertyMetadata(double.NaN));
        public static readonly DependencyProperty MinWidthProperty = DependencyProperty.Register("MinWidth", typeof(double), typeof(FrameworkElement), new PropertyMetadata(0.0));
        public static readonly DependencyProperty MinHeightProperty = DependencyProperty.Register("MinHeight", typeof(double), typeof(FrameworkElement), new PropertyMetadata(0.0));
        public static readonly DependencyProperty MaxWidthProperty = DependencyProperty.Register("MaxWidth", typeof(double), typeof(FrameworkElement), new PropertyMetadata(double.PositiveInfinity));
        public static readonly DependencyProperty MaxHeightProperty = DependencyProperty.Register("MaxHeight", typeof(double), typeof(FrameworkElement), new PropertyMetadata(double.PositiveInfinity));
        public static readonly DependencyProperty MarginProperty = DependencyProperty.Register("Margin", typeof(Thickness), typeof(FrameworkElement), null);
        public static readonly DependencyProperty HorizontalAlignmentProperty = DependencyProperty.Register("HorizontalAlignment", typeof(HorizontalAlignment), typeof(FrameworkElement), new PropertyMetadata(HorizontalAlignment.Stretch));
        public static readonly DependencyProperty VerticalAlignmentProperty = DependencyProperty.Register("VerticalAlignment", typeof(VerticalAlignment), typeof(FrameworkElement), new PropertyMetadata(VerticalAlignment.Stretch));
        public static readonly DependencyProperty StyleProperty = DependencyProperty.Register("Style", typeof(Style), typeof(FrameworkElement), new PropertyMetadata((d, e) => ((FrameworkElement)d).ApplyStyle((Style)e.NewValue)));
        public static readonly DependencyProperty LanguageProperty = DependencyProperty.Inherited("Language", typeof(XmlLanguage), typeof(FrameworkElement), XmlLanguage.GetLanguage("en-US"));
        /// <summary>
        /// The ActualWidth and ActualHeight getters read RenderSize rather than these two
        /// properties, whose own default is 0, so GetValue on them or a binding to them does not
        /// follow layout as it does in Silverlight.
        /// </summary>
        public static readonly DependencyProperty ActualWidthProperty = DependencyProperty.Register("ActualWidth", typeof(double), typeof(FrameworkElement), null);
        public static readonly DependencyProperty ActualHeightProperty = DependencyProperty.Register("ActualHeight", typeof(double), typeof(FrameworkElement), null);

        static FrameworkElement()
        {
            foreach (var dp in new[] { DataContextProperty, NameProperty, TagProperty, LanguageProperty })
                dp.AffectsMeasure = false;
        }

        public object DataContext { get { return GetValue(DataContextProperty); } set { SetValue(DataContextProperty, value); } }
        public string Name { get { return (string)GetValue(NameProperty); } set { SetValue(NameProperty, value); } }
        public object Tag { get { return GetValue(TagProperty); } set { SetValue(TagProperty, value); } }
        public double Width { get { return (double)GetValue(WidthProperty); } set { SetValue(WidthProperty, value); } }
        public double Height { get { return (double)GetValue(HeightProperty); } set { SetValue(HeightProperty, value); } }
        public double MinWidth { get { return (double)GetValue(MinWidthProperty); } set { SetValue(MinWidthProperty, value); } }
        public double MinHeight { get { return (double)GetValue(MinHeightProperty); } set { SetValue(MinHeightProperty, value); } }
        public double MaxWidth { get { return (double)GetValue(MaxWidthProperty); } set { SetValue(MaxWidthProperty, value); } }
        public double MaxHeight { get { return (double)GetValue(MaxHeightProperty); } set { SetValue(MaxHeightProperty, value); } }
        public Thickness Margin { get { return (Thickness)GetValue(MarginProperty); } set { SetValue(MarginProperty, value); } }
        public HorizontalAlignment HorizontalAlignment { get { return (HorizontalAlignment)GetValue(HorizontalAlignmentProperty); } set { SetValue(HorizontalAlignmentProperty, value); } }
        public VerticalAlignment VerticalAlignment { get { return (VerticalAlignment)GetValue(VerticalAlignmentProperty); } set { SetValue(VerticalAlignmentProperty, value); } }
        public Style Style { get { return (Style)GetValue(StyleProperty); } set { SetValue(StyleProperty, value); } }
        public XmlLanguage Language { get { return (XmlLanguage)GetValue(LanguageProperty); } set { SetValue(LanguageProperty, value); } }
        public double ActualWidth { get { return RenderSize.Width; } }
        public double ActualHeight { get { return RenderSize.Height; } }

        ResourceDictionary _resources;
        public ResourceDictionary Resources
        {
            get { return _resources ?? (_resources = new ResourceDictionary()); }
            set { _resources = value; }
        }
        internal bool HasResources { get { return _resources != null; } }

        public event RoutedEventHandler Loaded;

        #region tree

        DependencyObject _logicalParent;

        /// <summary>The logical parent: the panel, border, content control or popup that holds this element.</summary>
        public DependencyObject Parent { get { return _logicalParent; } }

        /// <summary>Stand-in: the control whose template built this element (set by Control when it builds its template).</summary>
        internal DependencyObject TemplatedParent;

        internal override DependencyObject InheritanceParent
        {
            get { return (DependencyObject)VisualParent ?? _logicalParent; }
        }

        /// <summary>Makes child a logical and visual child of this element.</summary>
        internal void AddLogicalChild(UIElement child, bool visual = true)
        {
            if (child == null) return;
            var fe = child as FrameworkElement;
            if (fe != null)
            {
                if (fe._logicalParent != null && fe._logicalParent != this)
                    throw new InvalidOperationException("Element is already the child of another element.");
                fe._logicalParent = this;
            }
            if (visual) AddVisualChild(child);
            else child.OnAttached();
        }

        internal void RemoveLogicalChild(UIElement child, bool visual = true)
        {
            if (child == null) return;
            var fe = child as FrameworkElement;
            if (fe != null && fe._logicalParent == this) fe._logicalParent = null;
            if (visual) RemoveVisualChild(child);
            else child.OnDetached();
        }

        internal override void OnAttached() { ContextChanged(); }
        internal override void OnDetached()
        {
            ContextChanged();
            _loaded = false;
        }

        /// <summary>The inherited DataContext may have changed: re-evaluate bindings here and below.</summary>
        internal void ContextChanged()
        {
            RefreshContextBindings();
            foreach (var c in LogicalAndVisualChildren())
            {
                var fe = c as FrameworkElement;
                if (fe != null && (!fe.HasLocalValue(DataContextProperty) || fe.GetBindingExpressionCore(DataContextProperty) != null)) fe.ContextChanged();
            }
        }

        /// <summary>Visual children plus children that are only logical (a popup's child).</summary>
        internal virtual IEnumerable<UIElement> LogicalAndVisualChildren() { return VisualChildren; }

        internal override void OnPropertyChangedCore(DependencyPropertyChangedEventArgs e)
        {
            base.OnPropertyChangedCore(e);
            if (e.Property == DataContextProperty)
                foreach (var c in LogicalAndVisualChildren())
                {
                    var fe = c as FrameworkElement;
                    if (fe != null && (!fe.HasLocalValue(DataContextProperty) || fe.GetBindingExpressionCore(DataContextProperty) != null)) fe.ContextChanged();
                }
        }

        /// <summary>
        /// Searches this element and then its subtree depth-first for the first element whose Name
        /// matches, template parts included; Silverlight looks the name up in the XAML namescope
        /// instead, so there elements named inside a template or named only from code are not
        /// found, while names elsewhere in the same page, such as siblings, are found there but not
        /// here.
        /// </summary>
        public object FindName(string name)
        {
            if (string.IsNullOrEmpty(name)) return null;
            return FindNameIn(this, name);
        }

        static object FindNameIn(FrameworkElement e, string name)
        {
            if (e.Name == name) return e;
            foreach (var c in e.LogicalAndVisualChildren())
            {
                var fe = c as FrameworkElement;
                if (fe == null) continue;
                var r = FindNameIn(fe, name);
                if (r != null) return r;
            }
            return null;
        }

        #endregion

        #region style

        Style _appliedStyle;

        void ApplyStyle(Style style)
        {
            if (_appliedStyle != null) ClearStyledValues();
            _appliedStyle = style;
            if (style == null) return;
            style.IsSealed = true;
            foreach (var s in style.EffectiveSetters()) SetStyledValue(s.Property, s.Value);
        }

        #endregion

        #region binding

        public BindingExpressionBase SetBinding(DependencyProperty dp, Binding binding)
        {
            return SetBindingCore(dp, binding);
        }

        public BindingExpression GetBindingExpression(DependencyProperty dp)
        {
            return GetBindingExpressionCore(dp);
        }

        #endregion

        #region layout

        bool _loaded;

        internal override void BeforeMeasure()
        {
            // Loaded is raised here, the first time the element is measured after it was created
            // or reattached, so measuring an element that is not under the root visual also raises
            // it; Silverlight raises Loaded only once the element joins the live tree.
            if (_loaded) return;
            _loaded = true;
            var h = Loaded;
            if (h != null) h(this, new RoutedEventArgs { OriginalSource = this });
        }

        void Bounds(out double minW, out double maxW, out double minH, out double maxH)
        {
            minW = MinWidth; maxW = MaxWidth; minH = MinHeight; maxH = MaxHeight;
            double w = Width, h = Height;
            if (!double.IsNaN(w)) { maxW = Math.Max(Math.Min(w, maxW), minW); minW = maxW; }
            if (!double.IsNaN(h)) { maxH = Math.Max(Math.Min(h, maxH), minH); minH = maxH; }
        }

        Size _unclipped;

        internal override Size MeasureCore(Size availableSize)
        {
            var m = Margin;
            double minW, maxW, minH, maxH;
            Bounds(out minW, out maxW, out minH, out maxH);
            double w = Math.Max(0, availableSize.Width - m.Left - m.Right);
            double h = Math.Max(0, availableSize.Height - m.Top - m.Bottom);
            w = Math.Max(minW, Math.Min(w, maxW));
            h = Math.Max(minH, Math.Min(h, maxH));
            var d = MeasureOverride(new Size(w, h));
            double dw = Math.Max(minW, Math.Min(Sane(d.Width), maxW));
            double dh = Math.Max(minH, Math.Min(Sane(d.Height), maxH));
            _unclipped = new Size(dw, dh);
            dw = Math.Max(0, Math.Min(dw + m.Left + m.Right, availableSize.Width));
            dh = Math.Max(0, Math.Min(dh + m.Top + m.Bottom, availableSize.Height));
            return new Size(dw, dh);
        }

        static double Sane(double v) { return double.IsNaN(v) || double.IsInfinity(v) ? 0 : v; }

        internal override void ArrangeCore(Rect finalRect)
        {
            var m = Margin;
            double minW, maxW, minH, maxH;
            Bounds(out minW, out maxW, out minH, out maxH);
            double aw = Math.Max(0, finalRect.Width - m.Left - m.Right);
            double ah = Math.Max(0, finalRect.Height - m.Top - m.Bottom);
            var ha = HorizontalAlignment;
            var va = VerticalAlignment;
            double w = ha == HorizontalAlignment.Stretch && double.IsNaN(Width) ? Math.Max(aw, _unclipped.Width) : _unclipped.Width;
            double h = va == VerticalAlignment.Stretch && double.IsNaN(Height) ? Math.Max(ah, _unclipped.Height) : _unclipped.Height;
            w = Math.Max(minW, Math.Min(w, maxW));
            h = Math.Max(minH, Math.Min(h, maxH));
            var r = ArrangeOverride(new Size(w, h));
            double rw = Math.Max(minW, Math.Min(Sane(r.Width), maxW));
            double rh = Math.Max(minH, Math.Min(Sane(r.Height), maxH));
            double ox = ha == HorizontalAlignment.Left ? 0 : ha == HorizontalAlignment.Right ? aw - rw : (aw - rw) / 2;
            double oy = va == VerticalAlignment.Top ? 0 : va == VerticalAlignment.Bottom ? ah - rh : (ah - rh) / 2;
            VisualOffset = new Point(finalRect.X + m.Left + Math.Max(0, ox), finalRect.Y + m.Top + Math.Max(0, oy));
            RenderSize = new Size(rw, rh);
            LayoutClip = rw > aw || rh > ah ? new Size(Math.Min(rw, aw), Math.Min(rh, ah)) : (Size?)null;
        }

        /// <summary>Default: measures the visual children (a template root) and takes the largest.</summary>
        protected virtual Size MeasureOverride(Size availableSize)
        {
            double w = 0, h = 0;
            foreach (var c in VisualChildren)
            {
                c.Measure(availableSize);
                w = Math.Max(w, c.DesiredSize.Width);
                h = Math.Max(h, c.DesiredSize.Height);
            }
            return new Size(w, h);
        }

        /// <summary>Default: every visual child fills the final size.</summary>
        protected virtual Size ArrangeOverride(Size finalSize)
        {
            foreach (var c in VisualChildren) c.Arrange(new Rect(0, 0, finalSize.Width, finalSize.Height));
            return finalSize;
        }

        #endregion

        public virtual void OnApplyTemplate() { }
    }
}
