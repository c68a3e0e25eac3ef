// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: DependencyObject (value store, bindings, inheritance).
using System.Collections.Generic;
using System.Windows.Data;
using System.Windows.Threading;

namespace System.Windows
{
    public partial class DependencyObject
    {
        readonly Dictionary<DependencyProperty, object> _local = new Dictionary<DependencyProperty, object>();
        Dictionary<DependencyProperty, object> _styled;
        Dictionary<DependencyProperty, BindingExpression> _bindings;

        /// <summary>Raised after any property of this object changed its effective value (stand-in: feeds bindings).</summary>
        internal event DependencyPropertyChangedEventHandler AnyPropertyChanged;

        public Dispatcher Dispatcher { get { return Dispatcher.Current; } }

        /// <summary>
        /// Always true here; Silverlight returns false when called off the object's UI thread.
        /// </summary>
        public bool CheckAccess() { return true; }

        /// <summary>The object values inherit from (the tree parent for elements).</summary>
        internal virtual DependencyObject InheritanceParent { get { return null; } }

        public object GetValue(DependencyProperty dp)
        {
            object v;
            if (_local.TryGetValue(dp, out v)) return v;
            if (_styled != null && _styled.TryGetValue(dp, out v)) return v;
            if (dp.Inherits)
                for (var p = InheritanceParent; p != null; p = p.InheritanceParent)
                {
                    if (p._local.TryGetValue(dp, out v)) return v;
                    if (p._styled != null && p._styled.TryGetValue(dp, out v)) return v;
                }
            return dp.GetDefault(GetType());
        }

        public object ReadLocalValue(DependencyProperty dp)
        {
            object v;
            // For a bound property this gives the current value, not the BindingExpression that
            // Silverlight's ReadLocalValue returns.
            return _local.TryGetValue(dp, out v) ? v : DependencyProperty.UnsetValue;
        }

        internal bool HasLocalValue(DependencyProperty dp) { return _local.ContainsKey(dp); }

        public void SetValue(DependencyProperty dp, object value)
        {
            BindingExpression be;
            if (_bindings != null && _bindings.TryGetValue(dp, out be))
            {
                if (be.ParentBinding.Mode == BindingMode.TwoWay)
                {
                    SetValueCore(dp, value);
                    be.TargetChanged();
                    return;
                }
                _bindings.Remove(dp);
                be.Detach();
            }
            SetValueCore(dp, value);
        }

        /// <summary>Sets the local value without touching a binding on the property.</summary>
        internal void SetValueCore(DependencyProperty dp, object value)
        {
            if (value is BindingExpression) throw new ArgumentException("use SetBinding");
            var old = GetValue(dp);
            // The value is stored with no check against PropertyType, so a value of the wrong type
            // is accepted; Silverlight rejects it.
            _local[dp] = value;
            Changed(dp, old, value);
        }

        public void ClearValue(DependencyProperty dp)
        {
            BindingExpression be;
            if (_bindings != null && _bindings.TryGetValue(dp, out be))
            {
                _bindings.Remove(dp);
                be.Detach();
            }
            if (!_local.ContainsKey(dp)) return;
            var old = GetValue(dp);
            _local.Remove(dp);
            Changed(dp, old, GetValue(dp));
        }

        /// <summary>Style layer: below local values, above inherited and default values.</summary>
        internal void SetStyledValue(DependencyProperty dp, object value)
        {
            var old = GetValue(dp);
            if (_styled == null) _styled = new Dictionary<DependencyProperty, object>();
            if (value == DependencyProperty.UnsetValue) _styled.Remove(dp); else _styled[dp] = value;
            Changed(dp, old, GetValue(dp));
        }

        internal bool HasStyledValue(DependencyProperty dp) { return _styled != null && _styled.ContainsKey(dp); }

        internal void ClearStyledValues()
        {
            if (_styled == null) return;
            foreach (var dp in new List<DependencyProperty>(_styled.Keys)) SetStyledValue(dp, DependencyProperty.UnsetValue);
        }

        void Changed(DependencyProperty dp, object old, object value)
        {
            if (Equals(old, value)) return;
            var e = new DependencyPropertyChangedEventArgs(dp, old, value);
            OnPropertyChangedCore(e);
            if (dp.Metadata != null && dp.Metadata.PropertyChangedCallback != null) dp.Metadata.PropertyChangedCallback(this, e);
            var h = AnyPropertyChanged;
            if (h != null) h(this, e);
        }

        /// <summary>Stand-in hook for the framework classes: runs before the property's changed callback.</summary>
        internal virtual void OnPropertyChangedCore(DependencyPropertyChangedEventArgs e) { }

        internal BindingExpression SetBindingCore(DependencyProperty dp, Binding binding)
        {
            if (_bindings == null) _bindings = new Dictionary<DependencyProperty, BindingExpression>();
            BindingExpression old;
            if (_bindings.TryGetValue(dp, out old)) old.Detach();
            var be = new BindingExpression(binding, this, dp);
            _bindings[dp] = be;
            be.Attach();
            return be;
        }

        internal BindingExpression GetBindingExpressionCore(DependencyProperty dp)
        {
            BindingExpression be;
            return _bindings != null && _bindings.TryGetValue(dp, out be) ? be : null;
        }

        /// <summary>Re-evaluates the bindings that read the DataContext (after the inherited context changed).</summary>
        internal void RefreshContextBindings()
        {
            if (_bindings == null) return;
            foreach (var be in new List<BindingExpression>(_bindings.Values)) be.ContextChanged();
        }
    }
}
