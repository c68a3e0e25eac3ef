// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: FrameworkTemplate, DataTemplate, ControlTemplate.
namespace System.Windows
{
    public abstract partial class FrameworkTemplate : DependencyObject
    {
        /// <summary>Builds the template's tree; the argument is the templated parent Control, or null for DataTemplate.LoadContent(). Filled by the XAML loader (or by code).</summary>
        internal Func<DependencyObject, DependencyObject> Build;

        /// <summary>Stand-in: lets code outside the assembly (tests, hosts) give a template its tree builder.</summary>
        public static void SetBuilder(FrameworkTemplate template, Func<DependencyObject, DependencyObject> build) { template.Build = build; }
    }

    public partial class DataTemplate : FrameworkTemplate
    {
        public DependencyObject LoadContent() { return Build == null ? null : Build(null); }
    }

    public sealed partial class ControlTemplate : FrameworkTemplate
    {
        public Type TargetType { get; set; }
    }
}
