// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: ContentControl, ContentPresenter, UserControl.
using System.Collections.Generic;

namespace System.Windows.Controls
{
    public partial class ContentControl : Control
    {
        public static readonly DependencyProperty ContentProperty = DependencyProperty.Register("Content", typeof(object), typeof(ContentControl), new PropertyMetadata((d, e) => ((ContentControl)d).ContentChangedCore(e.OldValue, e.NewValue)));
        public static readonly DependencyProperty ContentTemplateProperty = DependencyProperty.Register("ContentTemplate", typeof(DataTemplate), typeof(ContentControl), new PropertyMetadata((d, e) => ((ContentControl)d).Present()));

        public object Content { get { return GetValue(ContentProperty); } set { SetValue(ContentProperty, value); } }
        public DataTemplate ContentTemplate { get { return (DataTemplate)GetValue(ContentTemplateProperty); } set { SetValue(ContentTemplateProperty, value); } }

        /// <summary>What shows the content when there is no template (the content element, a TextBlock or a loaded ContentTemplate).</summary>
        UIElement _direct;
        /// <summary>The ContentPresenter of the applied template that shows the content.</summary>
        internal ContentPresenter Presenter;

        void ContentChangedCore(object oldContent, object newContent)
        {
            var old = oldContent as UIElement;
            if (old != null)
            {
                if (old.VisualParent != null) old.VisualParent.RemoveVisualChild(old);
                if (old == _direct) _direct = null;
                RemoveLogicalChild(old, false);
            }
            var nu = newContent as UIElement;
            if (nu != null) AddLogicalChild(nu, false);
            Present();
        }

        void Present()
        {
            if (TemplateRoot != null) { if (Presenter != null) Presenter.Present(); return; }
            _direct = ContentPresenter.Show(this, Content, ContentTemplate, _direct);
        }

        internal override void OnTemplateApplying()
        {
            if (_direct != null) RemoveVisualChild(_direct);
            _direct = null;
        }

        internal override IEnumerable<UIElement> LogicalAndVisualChildren()
        {
            foreach (var c in VisualChildren) yield return c;
            var u = Content as UIElement;
            if (u != null && u.VisualParent == null) yield return u;
        }
    }

    public partial class ContentPresenter : FrameworkElement
    {
        public static readonly DependencyProperty ContentProperty = DependencyProperty.Register("Content", typeof(object), typeof(ContentPresenter), new PropertyMetadata((d, e) => ((ContentPresenter)d).Present()));
        public static readonly DependencyProperty ContentTemplateProperty = DependencyProperty.Register("ContentTemplate", typeof(DataTemplate), typeof(ContentPresenter), new PropertyMetadata((d, e) => ((ContentPresenter)d).Present()));

        public object Content { get { return GetValue(ContentProperty); } set { SetValue(ContentProperty, value); } }
        public DataTemplate ContentTemplate { get { return (DataTemplate)GetValue(ContentTemplateProperty); } set { SetValue(ContentTemplateProperty, value); } }

        UIElement _shown;
        bool _presented;

        ContentControl Owner { get { return TemplatedParent as ContentControl; } }

        internal void Present()
        {
            var owner = Owner;
            bool own = HasLocalValue(ContentProperty) || owner == null;
            object content = own ? Content : owner.Content;
            var template = HasLocalValue(ContentTemplateProperty) || owner == null ? ContentTemplate : owner.ContentTemplate;
            if (owner != null && !own) owner.Presenter = this;
            _presented = true;
            _shown = Show(this, content, template, _shown);
        }

        internal override void BeforeMeasure()
        {
            base.BeforeMeasure();
            if (!_presented) Present();
        }

        internal override bool HitsSelf { get { return false; } }

        /// <summary>Replaces current (a visual child of host) by the visual for content: the element itself, the loaded template with DataContext = content, or a TextBlock with its text.</summary>
        internal static UIElement Show(FrameworkElement host, object content, DataTemplate template, UIElement current)
        {
            if (current != null && current.VisualParent == host) host.RemoveVisualChild(current);
            var v = content as UIElement;
            if (v == null && (content != null || template != null))
            {
                if (template != null)
                {
                    v = template.LoadContent() as UIElement;
                    var fe = v as FrameworkElement;
                    if (fe != null) fe.DataContext = content;
                }
                else v = new TextBlock { Text = content.ToString() };
            }
            if (v != null)
            {
                if (v.VisualParent != null && v.VisualParent != host) v.VisualParent.RemoveVisualChild(v);
                if (v.VisualParent == null) host.AddVisualChild(v);
            }
            return v;
        }
    }

    public partial class UserControl : Control
    {
        public static readonly DependencyProperty ContentProperty = DependencyProperty.Register("Content", typeof(UIElement), typeof(UserControl), new PropertyMetadata((d, e) =>
        {
            var u = (UserControl)d;
            u.RemoveLogicalChild(e.OldValue as UIElement);
            u.AddLogicalChild(e.NewValue as UIElement);
        }));

        public UIElement Content { get { return (UIElement)GetValue(ContentProperty); } set { SetValue(ContentProperty, value); } }

        internal override bool UsesTemplate { get { return false; } }
        internal override bool HitsSelf { get { return Background != null; } }
    }
}
