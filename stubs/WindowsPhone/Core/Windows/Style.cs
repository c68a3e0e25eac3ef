// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Style, Setter.
using System.Collections.Generic;

namespace System.Windows
{
    public sealed partial class Style : DependencyObject
    {
        public Style() { Setters = new SetterBaseCollection(); }
        public Style(Type targetType) : this() { TargetType = targetType; }
        public Type TargetType { get; set; }
        public Style BasedOn { get; set; }
        public SetterBaseCollection Setters { get; private set; }
        public bool IsSealed { get; internal set; }
        /// <summary>
        /// Seal only raises the flag, so TargetType, BasedOn and the setters stay changeable
        /// afterwards, unlike Silverlight, where sealing locks them and later changes throw.
        /// </summary>
        public void Seal() { IsSealed = true; }

        /// <summary>Setters of BasedOn first, then this style's (later ones win).</summary>
        internal IEnumerable<Setter> EffectiveSetters()
        {
            if (BasedOn != null)
                foreach (var s in BasedOn.EffectiveSetters()) yield return s;
            foreach (var sb in Setters)
            {
                var s = sb as Setter;
                if (s != null && s.Property != null) yield return s;
            }
        }
    }

    public abstract partial class SetterBase : DependencyObject
    {
        public bool IsSealed { get; internal set; }
    }

    public sealed partial class Setter : SetterBase
    {
        public Setter() { }
        public Setter(DependencyProperty property, object value) { Property = property; Value = value; }
        public DependencyProperty Property { get; set; }
        public object Value { get; set; }
    }
}
