// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: DependencyProperty and its metadata.
using System.Collections.Generic;

namespace System.Windows
{
    public delegate void PropertyChangedCallback(DependencyObject d, DependencyPropertyChangedEventArgs e);

    public partial class PropertyMetadata
    {
        public PropertyMetadata(object defaultValue) { DefaultValue = defaultValue; }
        public PropertyMetadata(PropertyChangedCallback propertyChangedCallback) { PropertyChangedCallback = propertyChangedCallback; }
        public PropertyMetadata(object defaultValue, PropertyChangedCallback propertyChangedCallback)
        {
            DefaultValue = defaultValue;
            PropertyChangedCallback = propertyChangedCallback;
        }
        public object DefaultValue { get; private set; }
        public PropertyChangedCallback PropertyChangedCallback { get; private set; }
    }

    public partial struct DependencyPropertyChangedEventArgs
    {
        internal DependencyPropertyChangedEventArgs(DependencyProperty property, object oldValue, object newValue)
        {
            Property = property; OldValue = oldValue; NewValue = newValue;
        }
        public DependencyProperty Property { get; private set; }
        public object OldValue { get; private set; }
        public object NewValue { get; private set; }
    }

    public delegate void DependencyPropertyChangedEventHandler(object sender, DependencyPropertyChangedEventArgs e);

    public sealed partial class DependencyProperty
    {
        public static readonly object UnsetValue = new object();
        static readonly List<KeyValuePair<Type, DependencyProperty>> _all = new List<KeyValuePair<Type, DependencyProperty>>();

        DependencyProperty() { }

        /// <summary>Name, value type and owner type given at registration (stand-in: also used by the XAML loader).</summary>
        public string Name { get; private set; }
        /// <summary>
        /// Silverlight's DependencyProperty exposes no public Name, PropertyType, OwnerType or
        /// IsAttached; these exist only in this stub.
        /// </summary>
        public Type PropertyType { get; private set; }
        public Type OwnerType { get; private set; }
        public bool IsAttached { get; private set; }
        internal PropertyMetadata Metadata;
        /// <summary>Value flows down the tree (DataContext, font and foreground).</summary>
        internal bool Inherits;
        /// <summary>A change of the value invalidates the owner's measure.</summary>
        internal bool AffectsMeasure = true;

        public static DependencyProperty Register(string name, Type propertyType, Type ownerType, PropertyMetadata typeMetadata)
        {
            return Add(name, propertyType, ownerType, typeMetadata, false);
        }

        public static DependencyProperty RegisterAttached(string name, Type propertyType, Type ownerType, PropertyMetadata defaultMetadata)
        {
            return Add(name, propertyType, ownerType, defaultMetadata, true);
        }

        static DependencyProperty Add(string name, Type propertyType, Type ownerType, PropertyMetadata md, bool attached)
        {
            var dp = new DependencyProperty { Name = name, PropertyType = propertyType, OwnerType = ownerType, Metadata = md, IsAttached = attached };
            lock (_all) _all.Add(new KeyValuePair<Type, DependencyProperty>(ownerType, dp));
            return dp;
        }

        internal static DependencyProperty Inherited(string name, Type propertyType, Type ownerType, object def)
        {
            var dp = Register(name, propertyType, ownerType, new PropertyMetadata(def));
            dp.Inherits = true;
            return dp;
        }

        /// <summary>Stand-in lookup (for the XAML loader): the property registered under name by ownerType or one of its bases.</summary>
        public static DependencyProperty Find(Type ownerType, string name)
        {
            for (var t = ownerType; t != null; t = t.BaseType)
            {
                System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(t.TypeHandle);
                lock (_all)
                    foreach (var p in _all)
                        if (p.Key == t && p.Value.Name == name) return p.Value;
            }
            return null;
        }

        /// <summary>Makes this property findable under another owner type too (shared font and foreground properties).</summary>
        internal DependencyProperty AddOwner(Type ownerType)
        {
            lock (_all) _all.Add(new KeyValuePair<Type, DependencyProperty>(ownerType, this));
            return this;
        }

        internal object GetDefault(Type forType)
        {
            if (Metadata != null && Metadata.DefaultValue != null) return Metadata.DefaultValue;
            return PropertyType.IsValueType && Nullable.GetUnderlyingType(PropertyType) == null ? Activator.CreateInstance(PropertyType) : null;
        }

        public override string ToString() { return OwnerType.Name + "." + Name; }
    }
}
