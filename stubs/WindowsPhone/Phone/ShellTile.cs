// Stand-in for Microsoft.Phone.Shell.ShellTile: the app's tiles on the start screen, kept in memory.
using System;
using System.Collections.Generic;

namespace Microsoft.Phone.Shell
{
    public partial class ShellTile
    {
        static readonly List<ShellTile> _tiles = new List<ShellTile> { new ShellTile(new Uri("/", UriKind.Relative)) };

        ShellTile(Uri navigationUri) { NavigationUri = navigationUri; }

        /// <summary>The pinned tiles; the first is the app's own tile.</summary>
        public static IEnumerable<ShellTile> ActiveTiles { get { return _tiles; } }

        public Uri NavigationUri { get; private set; }
    }
}
