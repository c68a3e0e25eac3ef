// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Control (template, default style hook, focus, input virtuals).
using System.Windows.Input;
using System.Windows.Media;

namespace System.Windows.Controls
{
    public partial class Control : FrameworkElement
    {
        public static readonly DependencyProperty TemplateProperty = DependencyProperty.Register("Template", typeof(ControlTemplate), typeof(Control), new PropertyMetadata((d, e) => ((Control)d).TemplateChanged()));
        public static readonly DependencyProperty BackgroundProperty = DependencyProperty.Register("Background", typeof(Brush), typeof(Control), null);
        public static readonly DependencyProperty ForegroundProperty = DependencyProperty.Inherited("Foreground", typeof(Brush), typeof(Control), null);
        public static readonly DependencyProperty BorderBrushProperty = DependencyProperty.Register("BorderBrush", typeof(Brush), typeof(Control), null);
        public static readonly DependencyProperty BorderThicknessProperty = DependencyProperty.Register("BorderThickness", typeof(Thickness), typeof(Control), null);
        public static readonly DependencyProperty PaddingProperty = DependencyProperty.Register("Padding", typeof(Thickness), typeof(Control), null);
        public static readonly DependencyProperty FontFamilyProperty = DependencyProperty.Inherited("FontFamily", typeof(FontFamily), typeof(Control), null);
        public static readonly DependencyProperty FontSizeProperty = DependencyProperty.Inherited("FontSize", typeof(double), typeof(Control), 20.0);
        public static readonly DependencyProperty FontWeightProperty = DependencyProperty.Inherited("FontWeight", typeof(FontWeight), typeof(Control), FontWeights.Normal);
        public static readonly DependencyProperty FontStyleProperty = DependencyProperty.Inherited("FontStyle", typeof(FontStyle), typeof(Control), FontStyles.Normal);
        public static readonly DependencyProperty HorizontalContentAlignmentProperty = DependencyProperty.Register("HorizontalContentAlignment", typeof(HorizontalAlignment), typeof(Control), new PropertyMetadata(HorizontalAlignment.Left));
        public static readonly DependencyProperty VerticalContentAlignmentProperty = DependencyProperty.Register("VerticalContentAlignment", typeof(VerticalAlignment), typeof(Control), new PropertyMetadata(VerticalAlignment.Top));
        /// <summary>
        /// This is a plain per-control value in this stub, so a disabled parent does not disable
        /// the controls inside it. In Silverlight a control under a disabled parent is disabled
        /// too.
        /// </summary>
        public static readonly DependencyProperty IsEnabledProperty = DependencyProperty.Register("IsEnabled", typeof(bool), typeof(Control), new PropertyMetadata(true));
        public static readonly DependencyProperty IsTabStopProperty = DependencyProperty.Register("IsTabStop", typeof(bool), typeof(Control), new PropertyMetadata(true));

        static Control()
        {
            foreach (var dp in new[] { BackgroundProperty, ForegroundProperty, BorderBrushProperty, IsEnabledProperty, IsTabStopProperty })
                dp.AffectsMeasure = false;
        }

        public ControlTemplate Template { get { return (ControlTemplate)GetValue(TemplateProperty); } set { SetValue(TemplateProperty, value); } }
        public Brush Background { get { return (Brush)GetValue(BackgroundProperty); } set { SetValue(BackgroundProperty, value); } }
        public Brush Foreground { get { return (Brush)GetValue(ForegroundProperty); } set { SetValue(ForegroundProperty, value); } }
        public Brush BorderBrush { get { return (Brush)GetValue(BorderBrushProperty); } set { SetValue(BorderBrushProperty, value); } }
        public Thickness BorderThickness { get { return (Thickness)GetValue(BorderThicknessProperty); } set { SetValue(BorderThicknessProperty, value); } }
        public Thickness Padding { get { return (Thickness)GetValue(PaddingProperty); } set { SetValue(PaddingProperty, value); } }
        public FontFamily FontFamily { get { return (FontFamily)GetValue(FontFamilyProperty); } set { SetValue(FontFamilyProperty, value); } }
        public double FontSize { get { return (double)GetValue(FontSizeProperty); } set { SetValue(FontSizeProperty, value); } }
        public FontWeight FontWeight { get { return (FontWeight)GetValue(FontWeightProperty); } set { SetValue(FontWeightProperty, value); } }
        public FontStyle FontStyle { get { return (FontStyle)GetValue(FontStyleProperty); } set { SetValue(FontStyleProperty, value); } }
        public HorizontalAlignment HorizontalContentAlignment { get { return (HorizontalAlignment)GetValue(HorizontalContentAlignmentProperty); } set { SetValue(HorizontalContentAlignmentProperty, value); } }
        public VerticalAlignment VerticalContentAlignment { get { return (VerticalAlignment)GetValue(VerticalContentAlignmentProperty); } set { SetValue(VerticalContentAlignmentProperty, value); } }
        public bool IsEnabled { get { return (bool)GetValue(IsEnabledProperty); } set { SetValue(IsEnabledProperty, value); } }
        public bool IsTabStop { get { return (bool)GetValue(IsTabStopProperty); } set { SetValue(IsTabStopProperty, value); } }

        /// <summary>The key of the default style (the control's type); the host looks it up in the type's Themes/generic.xaml.</summary>
        protected object DefaultStyleKey { get; set; }

        #region template

        bool _templateApplied;
        /// <summary>The single visual child built from Template.</summary>
        internal UIElement TemplateRoot;

        /// <summary>False for controls that lay themselves out and never take a template (TextBox, ScrollViewer).</summary>
        internal virtual bool UsesTemplate { get { return true; } }

        /// <summary>Host hook: the default style of this control (TargetType equal to DefaultStyleKey) from its assembly's Themes/generic.xaml.</summary>
        partial void FindDefaultStyle(ref Style style);

        void TemplateChanged()
        {
            if (!_templateApplied) return;
            if (TemplateRoot != null)
            {
                RemoveVisualChild(TemplateRoot);
                TemplateRoot = null;
            }
            _templateApplied = false;
            InvalidateMeasure();
        }

        public bool ApplyTemplate()
        {
            if (_templateApplied) return false;
            _templateApplied = true;
            if (!UsesTemplate) return false;
            // The default style is looked up only when no Template is set, and only on the first
            // measure. A control given a Template directly therefore gets none of the style's
            // other setters, and styled values stay unset until it is measured. Silverlight
            // applies the default style either way, when the control enters the tree.
            if (Template == null)
            {
                Style style = null;
                FindDefaultStyle(ref style);
                if (style != null)
                    foreach (var s in style.EffectiveSetters())
                        if (!HasLocalValue(s.Property) && !HasStyledValue(s.Property)) SetStyledValue(s.Property, s.Value);
                _templateApplied = true;
            }
            var t = Template;
            if (t == null || t.Build == null) return false;
            OnTemplateApplying();
            var root = t.Build(this) as UIElement;
            if (root == null) return false;
            MarkTemplated(root);
            TemplateRoot = root;
            AddVisualChild(root);
            OnApplyTemplate();
            return true;
        }

        void MarkTemplated(UIElement e)
        {
            var fe = e as FrameworkElement;
            if (fe == null || fe.TemplatedParent != null) return;
            fe.TemplatedParent = this;
            foreach (var c in fe.LogicalAndVisualChildren()) MarkTemplated(c);
        }

        /// <summary>A template is about to be added as the visual child (content controls drop what they showed directly).</summary>
        internal virtual void OnTemplateApplying() { }

        protected DependencyObject GetTemplateChild(string childName)
        {
            var fe = TemplateRoot as FrameworkElement;
            return fe == null ? null : fe.FindName(childName) as DependencyObject;
        }

        internal override void BeforeMeasure()
        {
            base.BeforeMeasure();
            ApplyTemplate();
        }

        internal override bool HitsSelf { get { return Background != null || TemplateRoot == null; } }

        #endregion

        #region focus and input

        public bool Focus()
        {
            if (!IsEnabled || !IsTabStop || Visibility != Visibility.Visible) return false;
            FocusManager.SetFocused(this);
            return true;
        }

        internal override void OnMouseLeftButtonDownCore(MouseButtonEventArgs e) { OnMouseLeftButtonDown(e); }
        internal override void OnMouseLeftButtonUpCore(MouseButtonEventArgs e) { OnMouseLeftButtonUp(e); }
        internal override void OnKeyDownCore(KeyEventArgs e) { OnKeyDown(e); }
        internal override void OnTapCore(GestureEventArgs e) { OnTap(e); }

        protected virtual void OnMouseLeftButtonDown(MouseButtonEventArgs e) { }
        protected virtual void OnMouseLeftButtonUp(MouseButtonEventArgs e) { }
        protected virtual void OnKeyDown(KeyEventArgs e) { }
        protected virtual void OnTap(GestureEventArgs e) { }

        #endregion
    }
}
