// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: BindingExpression (the binding engine).
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;

namespace System.Windows.Data
{
    public abstract partial class BindingExpressionBase { }

    public sealed partial class BindingExpression : BindingExpressionBase
    {
        readonly DependencyObject _target;
        readonly DependencyProperty _dp;
        readonly List<Action> _unhook = new List<Action>();
        bool _updatingTarget, _updatingSource, _attached;
        object _leaf;          // object holding the last path segment
        string _leafName;      // last path segment

        internal BindingExpression(Binding binding, DependencyObject target, DependencyProperty dp)
        {
            ParentBinding = binding;
            _target = target;
            _dp = dp;
        }

        public Binding ParentBinding { get; private set; }
        /// <summary>The source object the path starts from.</summary>
        public object DataItem { get; private set; }

        internal void Attach() { _attached = true; Refresh(); }

        internal void Detach()
        {
            _attached = false;
            Unhook();
        }

        internal void ContextChanged()
        {
            var b = ParentBinding;
            if (_attached && b.Source == null) Refresh();
        }

        void Unhook()
        {
            foreach (var u in _unhook) u();
            _unhook.Clear();
        }

        CultureInfo Culture
        {
            get
            {
                var fe = _target as FrameworkElement;
                try { return fe != null && fe.Language != null ? new CultureInfo(fe.Language.IetfLanguageTag) : CultureInfo.CurrentCulture; }
                catch (CultureNotFoundException) { return CultureInfo.CurrentCulture; }
            }
        }

        object ResolveSource()
        {
            var b = ParentBinding;
            if (b.Source != null) return b.Source;
            var fe = _target as FrameworkElement;
            if (_dp == FrameworkElement.DataContextProperty)
            {
                var p = _target.InheritanceParent;
                return p == null ? null : p.GetValue(FrameworkElement.DataContextProperty);
            }
            return _target.InheritanceParent == null && fe == null ? null : _target.GetValue(FrameworkElement.DataContextProperty);
        }

        /// <summary>
        /// Paths are split only at dots, so parenthesized attached-property steps and bracketed
        /// indexers are taken as plain property names, unlike Silverlight's PropertyPath syntax,
        /// which parses both.
        /// </summary>
        static string[] Segments(string path)
        {
            var list = new List<string>();
            if (string.IsNullOrEmpty(path) || path == ".") return list.ToArray();
            int start = 0;
            for (int i = 0; i <= path.Length; i++)
            {
                char c = i < path.Length ? path[i] : '.';
                if (c == '.')
                {
                    if (i > start) list.Add(path.Substring(start, i - start).Trim());
                    start = i + 1;
                }
            }
            return list.ToArray();
        }

        /// <summary>Evaluates the path from the source, listening to every step, and pushes the result to the target.</summary>
        internal void Refresh()
        {
            Unhook();
            object source = ResolveSource();
            DataItem = source;
            bool resolved;
            object value = Walk(source, ParentBinding.Mode != BindingMode.OneTime, out resolved);
            if (!resolved) value = _dp.GetDefault(_target.GetType());
            else value = ToTarget(value);
            _updatingTarget = true;
            try { _target.SetValueCore(_dp, value); }
            finally { _updatingTarget = false; }
        }

        object Walk(object obj, bool listen, out bool resolved)
        {
            var segs = Segments(ParentBinding.Path == null ? null : ParentBinding.Path.Path);
            _leaf = null; _leafName = null;
            resolved = true;
            if (segs.Length == 0) return obj;
            for (int i = 0; i < segs.Length; i++)
            {
                if (obj == null) { resolved = false; return null; }
                if (listen) Listen(obj, segs[i]);
                _leaf = obj; _leafName = segs[i];
                bool ok;
                obj = Read(obj, segs[i], out ok);
                if (!ok) { resolved = false; return null; }
            }
            return obj;
        }

        void Listen(object obj, string seg)
        {
            var npc = obj as INotifyPropertyChanged;
            if (npc != null)
            {
                PropertyChangedEventHandler h = (s, e) =>
                {
                    if (!_updatingSource && (string.IsNullOrEmpty(e.PropertyName) || e.PropertyName == seg)) Refresh();
                };
                npc.PropertyChanged += h;
                _unhook.Add(() => npc.PropertyChanged -= h);
            }
            var d = obj as DependencyObject;
            if (d != null && d != _target)
            {
                DependencyPropertyChangedEventHandler h = (s, e) =>
                {
                    if (!_updatingSource && e.Property.Name == seg) Refresh();
                };
                d.AnyPropertyChanged += h;
                _unhook.Add(() => d.AnyPropertyChanged -= h);
            }
        }

        static DependencyProperty FindDp(object obj, string seg)
        {
            var d = obj as DependencyObject;
            if (d == null) return null;
            return DependencyProperty.Find(d.GetType(), seg);
        }

        static object Read(object obj, string seg, out bool ok)
        {
            ok = true;
            var dp = FindDp(obj, seg);
            if (dp != null) return ((DependencyObject)obj).GetValue(dp);
            var pi = obj.GetType().GetProperty(seg, BindingFlags.Public | BindingFlags.Instance | BindingFlags.FlattenHierarchy);
            // An indexed property leaves the binding unresolved here, whereas Silverlight binding
            // paths can pass an index to such a property.
            if (pi == null || pi.GetIndexParameters().Length > 0) { ok = false; return null; }
            return pi.GetValue(obj, null);
        }

        object ToTarget(object value)
        {
            var b = ParentBinding;
            if (b.Converter != null) value = b.Converter.Convert(value, _dp.PropertyType, b.ConverterParameter, Culture);
            if (value == DependencyProperty.UnsetValue) return _dp.GetDefault(_target.GetType());
            return Coerce(value, _dp.PropertyType, Culture, _dp.GetDefault(_target.GetType()));
        }

        internal static object Coerce(object value, Type type, CultureInfo culture, object fallback)
        {
            if (value == null || type == typeof(object) || type.IsInstanceOfType(value)) return value;
            var t = Nullable.GetUnderlyingType(type) ?? type;
            if (t.IsInstanceOfType(value)) return value;
            try
            {
                if (t == typeof(string)) return Convert.ToString(value, culture);
                if (t.IsEnum) return value is string ? Enum.Parse(t, (string)value, true) : Enum.ToObject(t, value);
                if (value is string && string.IsNullOrEmpty((string)value) && t != type) return null;
                if (value is IConvertible && typeof(IConvertible).IsAssignableFrom(t)) return Convert.ChangeType(value, t, culture);
                var tc = TypeDescriptor.GetConverter(t);
                if (tc != null && tc.CanConvertFrom(value.GetType())) return tc.ConvertFrom(null, culture, value);
            }
            catch (Exception) { }
            return fallback;
        }

        /// <summary>The target property changed by a local set: a TwoWay binding writes back.</summary>
        internal void TargetChanged()
        {
            if (_updatingTarget) return;
            UpdateSource();
        }

        public void UpdateSource()
        {
            if (!_attached || ParentBinding.Mode != BindingMode.TwoWay) return;
            object value = _target.GetValue(_dp);
            var b = ParentBinding;
            _updatingSource = true;
            try
            {
                if (_leaf == null)
                {
                    bool resolved;
                    Walk(DataItem, false, out resolved);
                    if (_leaf == null) return;
                }
                var dp = FindDp(_leaf, _leafName);
                var pi = dp == null ? _leaf.GetType().GetProperty(_leafName, BindingFlags.Public | BindingFlags.Instance | BindingFlags.FlattenHierarchy) : null;
                Type type = dp != null ? dp.PropertyType : pi != null ? pi.PropertyType : typeof(object);
                if (b.Converter != null) value = b.Converter.ConvertBack(value, type, b.ConverterParameter, Culture);
                if (value == DependencyProperty.UnsetValue) return;
                var current = dp != null ? ((DependencyObject)_leaf).GetValue(dp) : pi != null && pi.CanRead ? pi.GetValue(_leaf, null) : null;
                value = Coerce(value, type, Culture, current);
                if (dp != null) ((DependencyObject)_leaf).SetValue(dp, value);
                else if (pi != null && pi.CanWrite) pi.SetValue(_leaf, value, null);
            }
            catch (Exception) { }
            finally { _updatingSource = false; }
        }
    }
}
