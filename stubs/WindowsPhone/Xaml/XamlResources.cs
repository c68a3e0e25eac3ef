// Stand-in for the Silverlight resource lookup: "/Assembly;component/Path" URIs to resources embedded in an assembly.
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;

namespace System.Windows.Markup
{
    internal static class XamlResources
    {
        // default styles of each assembly's Themes/generic.xaml, by target type
        static readonly Dictionary<Assembly, Dictionary<Type, Style>> GenericStyles = new Dictionary<Assembly, Dictionary<Type, Style>>();

        /// <summary>A loaded assembly of that simple name, else one the runtime can load, else null.</summary>
        internal static Assembly FindAssembly(string name)
        {
            Assembly loaded = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(a => string.Equals(a.GetName().Name, name, StringComparison.OrdinalIgnoreCase));
            if (loaded != null)
                return loaded;
            try
            {
                return Assembly.Load(new AssemblyName(name));
            }
            catch (IOException)
            {
                return null;
            }
        }

        /// <summary>The embedded resource at uri ("/Assembly;component/Path" or a path in defaultAssembly), or null.
        /// The resource is the one whose manifest name ends with the path ('/' and '\\' read as '.'), ignoring case.</summary>
        internal static Stream Open(Uri uri, Assembly defaultAssembly)
        {
            string path = uri.OriginalString;
            Assembly assembly = defaultAssembly;
            int component = path.IndexOf(";component/", StringComparison.OrdinalIgnoreCase);
            if (component >= 0)
            {
                assembly = FindAssembly(path.Substring(0, component).TrimStart('/'));
                path = path.Substring(component + ";component/".Length);
            }
            if (assembly == null)
                return null;
            string ending = "." + path.TrimStart('/').Replace('/', '.');
            string name = assembly.GetManifestResourceNames().FirstOrDefault(n => ("." + n.Replace('/', '.').Replace('\\', '.')).EndsWith(ending, StringComparison.OrdinalIgnoreCase));
            return name == null ? null : assembly.GetManifestResourceStream(name);
        }

        /// <summary>The text of the embedded resource at uri, or null.</summary>
        internal static string ReadText(Uri uri, Assembly defaultAssembly)
        {
            using (Stream stream = Open(uri, defaultAssembly))
            {
                if (stream == null)
                    return null;
                using (var reader = new StreamReader(stream))
                    return reader.ReadToEnd();
            }
        }

        /// <summary>The style for key in the Themes/generic.xaml embedded in key's assembly, or null.</summary>
        internal static Style GenericStyle(Type key)
        {
            Dictionary<Type, Style> styles;
            lock (GenericStyles)
            {
                if (!GenericStyles.TryGetValue(key.Assembly, out styles))
                {
                    styles = new Dictionary<Type, Style>();
                    string xaml = ReadText(new Uri("Themes/generic.xaml", UriKind.Relative), key.Assembly);
                    if (xaml != null)
                    {
                        var dictionary = (ResourceDictionary)XamlLoader.Load(xaml, null, key.Assembly, key.Assembly.GetName().Name + "/Themes/generic.xaml");
                        foreach (object value in dictionary.Values)
                        {
                            var style = value as Style;
                            if (style != null && style.TargetType != null)
                                styles[style.TargetType] = style;
                        }
                    }
                    GenericStyles[key.Assembly] = styles;
                }
            }
            Style found;
            return styles.TryGetValue(key, out found) ? found : null;
        }
    }
}
