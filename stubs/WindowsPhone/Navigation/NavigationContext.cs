// Stand-in for Silverlight's System.Windows.Navigation.NavigationContext: the query string of a page's URI.
using System.Collections.Generic;

namespace System.Windows.Navigation
{
    public sealed partial class NavigationContext
    {
        internal NavigationContext(IDictionary<string, string> queryString)
        {
            QueryString = queryString;
        }

        public IDictionary<string, string> QueryString { get; private set; }
    }
}
