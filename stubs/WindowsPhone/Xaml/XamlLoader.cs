// Stand-in for the Silverlight XAML parser: builds objects from XAML (Application.LoadComponent, templates,
// Themes/generic.xaml).
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Media;
using System.Xml;
using System.Xml.Linq;

namespace System.Windows.Markup
{
    internal sealed class XamlLoader
    {
        const string PresentationNs = "http://schemas.microsoft.com/winfx/2006/xaml/presentation";
        const string XNs = "http://schemas.microsoft.com/winfx/2006/xaml";
        // design-time namespaces whose attributes and elements are skipped
        static readonly string[] IgnoredNs = { "http://schemas.openxmlformats.org/markup-compatibility/2006", "http://schemas.microsoft.com/expression/blend/2008" };
        // the CLR namespaces of the presentation xmlns, all in this stand-in assembly
        static readonly string[] PresentationClrNs = { "System.Windows", "System.Windows.Controls", "System.Windows.Controls.Primitives",
            "System.Windows.Shapes", "System.Windows.Media", "System.Windows.Media.Animation", "System.Windows.Media.Imaging",
            "System.Windows.Data", "System.Windows.Documents", "System.Windows.Input" };
        // content properties by the type that declares them
        static readonly Dictionary<Type, string> ContentProperties = new Dictionary<Type, string>
        {
            { typeof(Panel), "Children" }, { typeof(ContentControl), "Content" }, { typeof(ContentPresenter), "Content" },
            { typeof(UserControl), "Content" }, { typeof(Border), "Child" }, { typeof(System.Windows.Controls.Primitives.Popup), "Child" },
            { typeof(ItemsControl), "Items" }, { typeof(TextBlock), "Text" }, { typeof(Style), "Setters" },
            { typeof(Microsoft.Phone.Shell.ApplicationBar), "Buttons" }
        };
        static readonly Dictionary<string, Type> TypeCache = new Dictionary<string, Type>();

        readonly object _component;             // handles the events named in the XAML (LoadComponent), or null
        readonly Assembly _local;               // the assembly of "clr-namespace:X" without an assembly
        readonly DependencyObject _templatedParent;
        readonly List<object> _scopes;          // objects under construction (and a template's outer ones), outermost first
        readonly string _source;

        XamlLoader(object component, Assembly local, DependencyObject templatedParent, IEnumerable<object> outerScopes, string source)
        {
            _component = component;
            _local = local;
            _templatedParent = templatedParent;
            _scopes = outerScopes == null ? new List<object>() : new List<object>(outerScopes);
            _source = source;
        }

        /// <summary>Builds the object tree of xaml; the root fills component when it is given.</summary>
        internal static object Load(string xaml, object component, Assembly local, string source)
        {
            XDocument doc;
            try
            {
                doc = XDocument.Parse(xaml, LoadOptions.SetLineInfo);
            }
            catch (XmlException ex)
            {
                // Malformed XML surfaces as an InvalidOperationException prefixed with the source
                // name, where Silverlight raises XamlParseException.
                throw new InvalidOperationException(source + ": " + ex.Message, ex);
            }
            return new XamlLoader(component, local, null, null, source).Create(doc.Root, component);
        }

        /// <summary>The x:Class of the root element, or null.</summary>
        internal static string ReadClassName(string xaml)
        {
            XAttribute a = XDocument.Parse(xaml).Root.Attribute(XName.Get("Class", XNs));
            return a == null ? null : a.Value;
        }

        #region elements

        object Create(XElement e, object existing)
        {
            Type type = ResolveType(e.Name, e);
            object obj = existing;
            if (obj != null && !type.IsInstanceOfType(obj))
                throw Error(e, "the root " + type.Name + " does not fit " + obj.GetType().FullName);
            if (obj == null)
            {
                if (type == typeof(string) || type.IsValueType || type.GetConstructor(Type.EmptyTypes) == null)
                    return ConvertText(type, null, Text(e), e);
                if (typeof(FrameworkTemplate).IsAssignableFrom(type))
                    return CreateTemplate(type, e);
                if (type == typeof(Setter))
                    return CreateSetter(e);
                obj = Activator.CreateInstance(type);
            }
            _scopes.Add(obj);
            try
            {
                foreach (XAttribute a in e.Attributes())
                    SetAttribute(obj, a, e);
                foreach (XElement c in e.Elements())
                {
                    // The skipped namespaces are a fixed pair and mc:Ignorable is never read.
                    // Elements or attributes from any other namespace that mc:Ignorable lists fail
                    // to load here, whereas Silverlight skips every namespace that mc:Ignorable
                    // names.
                    if (IgnoredNs.Contains(c.Name.NamespaceName))
                        continue;
                    if (c.Name.LocalName.Contains('.'))
                        SetPropertyElement(obj, c);
                    else
                        AddContent(obj, Create(c, null), c);
                }
                string text = Text(e);
                if (text.Length > 0 && !e.HasElements)
                    SetMember(obj, ContentProperty(obj.GetType(), e), text, e);
            }
            finally
            {
                _scopes.RemoveAt(_scopes.Count - 1);
            }
            return obj;
        }

        // The template keeps its content element and builds it anew for each use.
        object CreateTemplate(Type type, XElement e)
        {
            var template = (FrameworkTemplate)Activator.CreateInstance(type);
            foreach (XAttribute a in e.Attributes())
                SetAttribute(template, a, e);
            XElement content = e.Elements().FirstOrDefault(c => !c.Name.LocalName.Contains('.'));
            if (content != null)
            {
                object component = _component;
                Assembly local = _local;
                string source = _source;
                var scopes = new List<object>(_scopes);
                template.Build = parent => (DependencyObject)new XamlLoader(component, local, parent, scopes, source).Create(content, null);
            }
            return template;
        }

        // A setter's property is a dependency property of the enclosing style's target type (or "Owner.Name").
        object CreateSetter(XElement e)
        {
            var style = _scopes.LastOrDefault(s => s is Style) as Style;
            XAttribute property = e.Attribute("Property");
            if (property == null)
                throw Error(e, "Setter without Property");
            DependencyProperty dp = ResolveProperty(style == null ? null : style.TargetType, property.Value, e);
            object value = null;
            XAttribute valueAttribute = e.Attribute("Value");
            XElement valueElement = e.Elements().FirstOrDefault(c => c.Name.LocalName == "Setter.Value");
            if (valueAttribute != null)
                value = IsMarkup(valueAttribute.Value) ? ProvideValue(valueAttribute.Value, e) : ConvertText(dp.PropertyType, null, valueAttribute.Value, e);
            else if (valueElement != null)
                value = valueElement.HasElements ? Create(valueElement.Elements().First(), null) : ConvertText(dp.PropertyType, null, Text(valueElement), e);
            return new Setter(dp, value);
        }

        void SetPropertyElement(object obj, XElement c)
        {
            string local = c.Name.LocalName;
            int dot = local.IndexOf('.');
            Type owner = ResolveType(XName.Get(local.Substring(0, dot), c.Name.NamespaceName), c);
            string name = local.Substring(dot + 1);
            PropertyInfo p = owner.IsInstanceOfType(obj) ? FindProperty(obj.GetType(), name) : null;
            List<XElement> children = c.Elements().Where(x => !IgnoredNs.Contains(x.Name.NamespaceName)).ToList();
            if (p == null)
            {
                object value = children.Count == 0 ? (object)Text(c) : Create(children[0], null);
                SetAttached(obj, owner, name, value, c);
                return;
            }
            if (children.Count == 0)
            {
                SetMember(obj, p.Name, Text(c), c);
                return;
            }
            foreach (XElement child in children)
                AssignChild(obj, p, Create(child, null), child);
        }

        void AddContent(object obj, object child, XElement c)
        {
            var dictionary = obj as ResourceDictionary;
            if (dictionary != null)
            {
                AddResource(dictionary, child, c);
                return;
            }
            var list = obj as IList;
            if (list != null)
            {
                list.Add(child);
                return;
            }
            AssignChild(obj, FindProperty(obj.GetType(), ContentProperty(obj.GetType(), c)), child, c);
        }

        // Sets the property to the child, or adds the child to the collection or dictionary the property holds.
        void AssignChild(object obj, PropertyInfo p, object child, XElement c)
        {
            object current = p.CanRead ? p.GetValue(obj) : null;
            if (current is ResourceDictionary && !(child is ResourceDictionary))
            {
                AddResource((ResourceDictionary)current, child, c);
                return;
            }
            if (p.CanWrite && p.GetSetMethod() != null && (child == null || p.PropertyType.IsInstanceOfType(child)))
            {
                p.SetValue(obj, child);
                return;
            }
            var list = current as IList;
            if (list != null)
            {
                list.Add(child);
                return;
            }
            MethodInfo add = current == null ? null : current.GetType().GetMethods().FirstOrDefault(m => m.Name == "Add" && m.GetParameters().Length == 1
                && m.GetParameters()[0].ParameterType.IsInstanceOfType(child));
            if (add == null)
                throw Error(c, "cannot put a " + (child == null ? "null" : child.GetType().Name) + " into " + obj.GetType().Name + "." + p.Name);
            add.Invoke(current, new[] { child });
        }

        void AddResource(ResourceDictionary dictionary, object value, XElement c)
        {
            XAttribute keyAttribute = c.Attribute(XName.Get("Key", XNs));
            object key = keyAttribute != null ? keyAttribute.Value : value is Style ? ((Style)value).TargetType : null;
            if (key == null)
                throw Error(c, "a resource needs an x:Key");
            if (dictionary.Contains(key))
                throw Error(c, "the resource key '" + key + "' is used twice");
            dictionary.Add(key, value);
        }

        /// <summary>
        /// The fixed table is checked before any ContentPropertyAttribute, so a TextBlock's content
        /// goes to Text. Silverlight's TextBlock takes Inlines as its content, so child elements
        /// such as Run or LineBreak load there but throw here, because AssignChild can neither
        /// assign them to a string property nor add them to it.
        /// </summary>
        static string ContentProperty(Type type, XElement c)
        {
            for (Type t = type; t != null; t = t.BaseType)
            {
                string name;
                if (ContentProperties.TryGetValue(t, out name))
                    return name;
                object attribute = t.GetCustomAttributes(false).FirstOrDefault(a => a.GetType().Name == "ContentPropertyAttribute");
                if (attribute != null)
                    return (string)attribute.GetType().GetProperty("Name").GetValue(attribute);
            }
            throw new InvalidOperationException(Where(c) + type.Name + " takes no content");
        }

        // the element's text with the white space collapsed
        static string Text(XElement e)
        {
            string text = string.Concat(e.Nodes().OfType<XText>().Select(t => t.Value));
            return string.Join(" ", text.Split(new[] { ' ', '\t', '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries));
        }

        #endregion

        #region members

        void SetAttribute(object obj, XAttribute a, XElement e)
        {
            if (a.IsNamespaceDeclaration)
                return;
            string ns = a.Name.NamespaceName;
            string local = a.Name.LocalName;
            if (ns == XNs)
            {
                // objects without a Name (application bar items) keep none
                if (local == "Name" && FindProperty(obj.GetType(), "Name") != null)
                    SetMember(obj, "Name", a.Value, e);
                return;
            }
            if (IgnoredNs.Contains(ns))
                return;
            int dot = local.IndexOf('.');
            if (dot < 0)
            {
                SetMember(obj, local, a.Value, e);
                return;
            }
            XNamespace ownerNs = ns.Length == 0 ? e.GetDefaultNamespace() : XNamespace.Get(ns);
            Type owner = ResolveType(ownerNs + local.Substring(0, dot), e);
            string name = local.Substring(dot + 1);
            if (owner.IsInstanceOfType(obj) && FindProperty(obj.GetType(), name) != null)
                SetMember(obj, name, a.Value, e);
            else
                SetAttached(obj, owner, name, IsMarkup(a.Value) ? ProvideValue(a.Value, e) : a.Value, e);
        }

        // A property or event of obj given as text: markup extensions, conversions, handlers.
        void SetMember(object obj, string name, string text, XElement e)
        {
            Type type = obj.GetType();
            PropertyInfo p = FindProperty(type, name);
            if (p == null)
            {
                EventInfo ev = type.GetEvent(name);
                if (ev != null)
                {
                    WireEvent(obj, ev, text, e);
                    return;
                }
            }
            try
            {
                object value = IsMarkup(text) ? ProvideValue(text, e) : text;
                var binding = value as Binding;
                if (binding != null && !(p != null && p.PropertyType.IsInstanceOfType(binding)))
                {
                    DependencyProperty dp = DependencyProperty.Find(type, name);
                    if (dp == null)
                        throw Error(e, type.Name + "." + name + " is no dependency property and cannot be bound");
                    BindingOperations.SetBinding((DependencyObject)obj, dp, binding);
                    return;
                }
                if (p != null && p.CanWrite && p.GetSetMethod() != null)
                {
                    p.SetValue(obj, Coerce(value, p.PropertyType, p, e));
                    return;
                }
                DependencyProperty property = obj is DependencyObject ? DependencyProperty.Find(type, name) : null;
                if (property == null)
                    throw Error(e, type.Name + " has no settable member " + name);
                ((DependencyObject)obj).SetValue(property, Coerce(value, property.PropertyType, null, e));
            }
            catch (TargetInvocationException ex)
            {
                throw Error(e, type.Name + "." + name + ": " + ex.InnerException.Message, ex.InnerException);
            }
        }

        void SetAttached(object obj, Type owner, string name, object value, XElement e)
        {
            DependencyProperty dp = DependencyProperty.Find(owner, name);
            var binding = value as Binding;
            if (binding != null && dp != null)
            {
                BindingOperations.SetBinding((DependencyObject)obj, dp, binding);
                return;
            }
            MethodInfo set = owner.GetMethod("Set" + name, BindingFlags.Public | BindingFlags.Static);
            if (set != null && set.GetParameters().Length == 2)
            {
                set.Invoke(null, new[] { obj, Coerce(value, set.GetParameters()[1].ParameterType, null, e) });
                return;
            }
            if (dp == null || !(obj is DependencyObject))
                throw Error(e, "no attached property " + owner.Name + "." + name);
            ((DependencyObject)obj).SetValue(dp, Coerce(value, dp.PropertyType, null, e));
        }

        // Handlers are the component's methods of that name, of any accessibility, that fit the event.
        void WireEvent(object obj, EventInfo ev, string handler, XElement e)
        {
            if (_component == null)
                throw Error(e, "the event " + ev.Name + " needs a component with the method " + handler);
            Delegate d = null;
            for (Type t = _component.GetType(); t != null && d == null; t = t.BaseType)
            {
                foreach (MethodInfo m in t.GetMethods(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
                {
                    if (string.Equals(m.Name, handler, StringComparison.OrdinalIgnoreCase))
                        d = Delegate.CreateDelegate(ev.EventHandlerType, _component, m, false);
                    if (d != null)
                        break;
                }
            }
            if (d == null)
                throw Error(e, _component.GetType().Name + " has no method " + handler + " that fits the event " + ev.Name);
            ev.AddEventHandler(obj, d);
        }

        // the most derived public instance property of that name
        static PropertyInfo FindProperty(Type type, string name)
        {
            PropertyInfo found = null;
            foreach (PropertyInfo p in type.GetProperties(BindingFlags.Public | BindingFlags.Instance))
            {
                if (p.Name == name && p.GetIndexParameters().Length == 0
                    && (found == null || found.DeclaringType.IsAssignableFrom(p.DeclaringType)))
                    found = p;
            }
            return found;
        }

        DependencyProperty ResolveProperty(Type target, string name, XElement e)
        {
            int dot = name.IndexOf('.');
            Type owner = dot < 0 ? target : ResolveTypeName(name.Substring(0, dot), e);
            DependencyProperty dp = owner == null ? null : DependencyProperty.Find(owner, name.Substring(dot + 1));
            if (dp == null)
                throw Error(e, "no dependency property " + name + (target == null ? "" : " on " + target.Name));
            return dp;
        }

        #endregion

        #region markup extensions

        static bool IsMarkup(string text)
        {
            return text.StartsWith("{", StringComparison.Ordinal) && !text.StartsWith("{}", StringComparison.Ordinal);
        }

        object ProvideValue(string text, XElement e)
        {
            string body = text.Trim();
            if (!body.EndsWith("}", StringComparison.Ordinal))
                throw Error(e, "unclosed markup extension " + text);
            body = body.Substring(1, body.Length - 2).Trim();
            int space = body.IndexOfAny(new[] { ' ', ',' });
            string name = space < 0 ? body : body.Substring(0, space);
            var positional = new List<string>();
            var named = new List<KeyValuePair<string, string>>();
            foreach (string arg in SplitArguments(space < 0 ? "" : body.Substring(space + 1)))
            {
                int eq = TopLevelIndexOf(arg, '=');
                if (eq < 0)
                    positional.Add(Unquote(arg));
                else
                    named.Add(new KeyValuePair<string, string>(arg.Substring(0, eq).Trim(), Unquote(arg.Substring(eq + 1))));
            }
            int colon = name.IndexOf(':');
            string extension = colon < 0 ? name : name.Substring(colon + 1);
            // Only StaticResource, TemplateBinding and Binding are known, so {x:Null} or any other
            // extension that Silverlight accepts throws here. Apart from StaticResource's
            // ResourceKey, named arguments are parsed and then dropped, so Binding settings such
            // as Mode, Converter or ElementName have no effect.
            switch (extension)
            {
                case "StaticResource":
                    return FindResource(positional.Count > 0 ? positional[0] : named.First(n => n.Key == "ResourceKey").Value, e);
                case "TemplateBinding":
                    // a DataTemplate has no templated parent: the value stays unset
                    return _templatedParent == null ? null : new Binding(positional[0]) { Source = _templatedParent };
                case "Binding":
                    var binding = new Binding();
                    // Path given as a named argument is among the dropped ones, so {Binding
                    // Path=Name} yields a binding with no path here, unlike Silverlight, where it
                    // equals {Binding Name}.
                    if (positional.Count > 0)
                        binding.Path = new PropertyPath(positional[0]);
                    return binding;
            }
            throw Error(e, "unknown markup extension " + name);
        }

        // top-level comma-separated arguments (braces and quotes nest)
        static IEnumerable<string> SplitArguments(string s)
        {
            int depth = 0, start = 0;
            bool quoted = false;
            for (int i = 0; i <= s.Length; i++)
            {
                char c = i < s.Length ? s[i] : ',';
                if (c == '\'')
                    quoted = !quoted;
                else if (!quoted && c == '{')
                    depth++;
                else if (!quoted && c == '}')
                    depth--;
                else if (!quoted && depth == 0 && c == ',')
                {
                    string arg = s.Substring(start, i - start).Trim();
                    if (arg.Length > 0)
                        yield return arg;
                    start = i + 1;
                }
            }
        }

        static int TopLevelIndexOf(string s, char x)
        {
            int depth = 0;
            for (int i = 0; i < s.Length; i++)
            {
                if (s[i] == '{')
                    depth++;
                else if (s[i] == '}')
                    depth--;
                else if (s[i] == x && depth == 0)
                    return i;
            }
            return -1;
        }

        static string Unquote(string s)
        {
            s = s.Trim();
            return s.Length >= 2 && s[0] == '\'' && s[s.Length - 1] == '\'' ? s.Substring(1, s.Length - 2) : s;
        }

        // StaticResource: the resources of the objects being built (innermost first), the application's, the phone theme's
        object FindResource(string key, XElement e)
        {
            for (int i = _scopes.Count - 1; i >= 0; i--)
            {
                ResourceDictionary dictionary = _scopes[i] as ResourceDictionary;
                var element = _scopes[i] as FrameworkElement;
                if (element != null && element.HasResources)
                    dictionary = element.Resources;
                var application = _scopes[i] as Application;
                if (application != null)
                    dictionary = application.Resources;
                if (dictionary != null && dictionary.Contains(key))
                    return dictionary[key];
            }
            Application current = Application.Current;
            if (current != null && current.Resources != null && current.Resources.Contains(key))
                return current.Resources[key];
            if (PhoneTheme.Resources.Contains(key))
                return PhoneTheme.Resources[key];
            throw Error(e, "no resource with the key '" + key + "'");
        }

        #endregion

        #region types and values

        Type ResolveTypeName(string qualifiedName, XElement e)
        {
            int colon = qualifiedName.IndexOf(':');
            XNamespace ns = colon < 0 ? e.GetDefaultNamespace() : e.GetNamespaceOfPrefix(qualifiedName.Substring(0, colon));
            if (ns == null)
                throw Error(e, "unknown prefix in " + qualifiedName);
            return ResolveType(ns + qualifiedName.Substring(colon + 1).Trim(), e);
        }

        // presentation xmlns: the stand-in's System.Windows namespaces; clr-namespace:X;assembly=Y: X in Y, else in
        // the stand-in (which stands in for the phone, toolkit and Coding4Fun assemblies), else anywhere
        Type ResolveType(XName name, XElement e)
        {
            string key = name.NamespaceName + "|" + name.LocalName + "|" + (_local == null ? "" : _local.FullName);
            Type type;
            lock (TypeCache)
            {
                if (TypeCache.TryGetValue(key, out type))
                    return type;
            }
            string ns = name.NamespaceName;
            Assembly standIn = typeof(XamlLoader).Assembly;
            if (ns == PresentationNs)
            {
                type = PresentationClrNs.Select(n => standIn.GetType(n + "." + name.LocalName)).FirstOrDefault(t => t != null);
            }
            else if (ns.StartsWith("clr-namespace:", StringComparison.Ordinal))
            {
                string[] parts = ns.Substring("clr-namespace:".Length).Split(';');
                string fullName = parts[0].Trim() + "." + name.LocalName;
                string assemblyName = parts.Length > 1 && parts[1].Trim().StartsWith("assembly=", StringComparison.Ordinal) ? parts[1].Trim().Substring(9) : null;
                Assembly named = assemblyName == null ? _local : XamlResources.FindAssembly(assemblyName);
                type = named == null ? null : named.GetType(fullName);
                // When the named assembly lacks the type, the stub's own assembly and then every
                // loaded assembly are searched. A mapping that names the wrong assembly therefore
                // still loads here, whereas Silverlight looks only in the assembly given.
                if (type == null)
                    type = standIn.GetType(fullName);
                if (type == null)
                    type = AppDomain.CurrentDomain.GetAssemblies().Select(a => a.GetType(fullName)).FirstOrDefault(t => t != null);
            }
            if (type == null)
                throw Error(e, "unknown type " + name.LocalName + " in " + ns);
            lock (TypeCache)
                TypeCache[key] = type;
            return type;
        }

        object Coerce(object value, Type type, MemberInfo member, XElement e)
        {
            if (value == null || type.IsInstanceOfType(value))
                return value;
            var text = value as string;
            if (text != null)
                return ConvertText(type, member, text, e);
            Type target = Nullable.GetUnderlyingType(type) ?? type;
            if (value is IConvertible && typeof(IConvertible).IsAssignableFrom(target) && !target.IsEnum)
                return Convert.ChangeType(value, target, CultureInfo.InvariantCulture);
            return value;
        }

        object ConvertText(Type type, MemberInfo member, string s, XElement e)
        {
            try
            {
                var memberConverter = member == null ? null : member.GetCustomAttribute<TypeConverterAttribute>();
                if (memberConverter != null)
                    return MakeConverter(memberConverter).ConvertFrom(null, CultureInfo.InvariantCulture, s);
                Type t = Nullable.GetUnderlyingType(type) ?? type;
                if (t == typeof(object) || t == typeof(string))
                    return s;
                if (t.IsEnum)
                    return Enum.Parse(t, s, true);
                if (t == typeof(double))
                    return s == "Auto" ? double.NaN : double.Parse(s, NumberStyles.Float, CultureInfo.InvariantCulture);
                if (t.IsPrimitive || t == typeof(decimal))
                    return Convert.ChangeType(s, t, CultureInfo.InvariantCulture);
                if (t == typeof(Thickness))
                {
                    double[] n = Numbers(s);
                    return n.Length == 1 ? new Thickness(n[0]) : n.Length == 2 ? new Thickness(n[0], n[1], n[0], n[1]) : new Thickness(n[0], n[1], n[2], n[3]);
                }
                if (t == typeof(GridLength))
                {
                    if (string.Equals(s, "Auto", StringComparison.OrdinalIgnoreCase))
                        return GridLength.Auto;
                    if (s.EndsWith("*", StringComparison.Ordinal))
                        return new GridLength(s.Length == 1 ? 1 : Numbers(s.TrimEnd('*'))[0], GridUnitType.Star);
                    return new GridLength(Numbers(s)[0]);
                }
                if (t == typeof(Color))
                    return ParseColor(s);
                if (t.IsAssignableFrom(typeof(SolidColorBrush)))
                    return new SolidColorBrush(ParseColor(s));
                if (t == typeof(Type))
                    return ResolveTypeName(s, e);
                // FontWeight from FontWeights.Bold, FontStyle from FontStyles.Italic, ...
                Type named = t.Assembly.GetType(t.FullName + "s");
                PropertyInfo value = named == null ? null : named.GetProperty(s, BindingFlags.Public | BindingFlags.Static | BindingFlags.IgnoreCase);
                if (value != null && value.PropertyType == t)
                    return value.GetValue(null);
                var typeConverter = t.GetCustomAttribute<TypeConverterAttribute>();
                if (typeConverter != null)
                    return MakeConverter(typeConverter).ConvertFrom(null, CultureInfo.InvariantCulture, s);
                ConstructorInfo ctor = t.GetConstructor(new[] { typeof(string) });
                if (ctor != null)
                    return ctor.Invoke(new object[] { s });
            }
            catch (Exception ex) when (ex is FormatException || ex is ArgumentException || ex is OverflowException || ex is IndexOutOfRangeException)
            {
                throw Error(e, "cannot read '" + s + "' as " + type.Name + ": " + ex.Message, ex);
            }
            throw Error(e, "cannot read '" + s + "' as " + type.Name);
        }

        static TypeConverter MakeConverter(TypeConverterAttribute attribute)
        {
            return (TypeConverter)Activator.CreateInstance(Type.GetType(attribute.ConverterTypeName, true));
        }

        static double[] Numbers(string s)
        {
            return s.Split(new[] { ',', ' ' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(n => double.Parse(n, NumberStyles.Float, CultureInfo.InvariantCulture)).ToArray();
        }

        // #RGB, #ARGB, #RRGGBB, #AARRGGBB or a known colour name
        static Color ParseColor(string s)
        {
            s = s.Trim();
            if (s.StartsWith("#", StringComparison.Ordinal))
            {
                string hex = s.Substring(1);
                if (hex.Length <= 4)
                    hex = string.Concat(hex.Select(c => new string(c, 2)));
                if (hex.Length == 6)
                    hex = "FF" + hex;
                uint argb = uint.Parse(hex, NumberStyles.HexNumber, CultureInfo.InvariantCulture);
                return Color.FromArgb((byte)(argb >> 24), (byte)(argb >> 16), (byte)(argb >> 8), (byte)argb);
            }
            // Colour names go through System.Drawing, which also knows system colours such as
            // ActiveCaption. Silverlight XAML does not accept those, and here they take the host's
            // current system values.
            Drawing.Color known = Drawing.Color.FromName(s);
            if (!known.IsKnownColor)
                throw new FormatException("unknown colour " + s);
            return Color.FromArgb(known.A, known.R, known.G, known.B);
        }

        #endregion

        static string Where(XObject o)
        {
            var line = (IXmlLineInfo)o;
            return line.HasLineInfo() ? "(" + line.LineNumber + "," + line.LinePosition + "): " : ": ";
        }

        /// <summary>
        /// Failures reported through here are InvalidOperationExceptions whose message starts with
        /// the source and, when the XML carries line info, "(line,column)". Silverlight raises
        /// XamlParseException for these instead.
        /// </summary>
        Exception Error(XObject o, string message, Exception inner = null)
        {
            return new InvalidOperationException(_source + Where(o) + message, inner);
        }
    }
}
